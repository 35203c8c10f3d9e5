''' <summary>The start: Form1 opens MenuCM with the seeded data.</summary>
Public Class ArranqueTests
    <Fact>
    Public Sub Form1AbreOMenuComOsAnosEAsListasDeColocacao()
        Dim menu = Ambiente.AbreMenu()
        Assert.Equal(14, menu.cmbAno.Items.Count)
        Assert.Equal(0, menu.cmbAno.SelectedIndex)
        Assert.False(menu.PAFuncionalidades.Enabled)
        Assert.True(menu.lblDocs.Visible)
        Assert.Equal(3, menu.TabControl1.TabPages.Cast(Of TabPage)().Count(Function(t) t.Controls.Count = 1))
    End Sub
End Class
