''' <summary>The start: Form1 opens MenuCM with the seeded data.</summary>
Public Class ArranqueTests
    ''' <summary>Each tab's control (count, buttons, the grid's header and rows) lies inside its tab page.</summary>
    <Fact>
    Public Sub Form1AbreOMenuComOsAnosEAsListasDeColocacao()
        Dim menu = Ambiente.AbreMenu()
        Assert.Equal(14, menu.cmbAno.Items.Count)
        Assert.Equal(0, menu.cmbAno.SelectedIndex)
        Assert.False(menu.PAFuncionalidades.Enabled)
        Assert.True(menu.lblDocs.Visible)
        Assert.Equal(3, menu.TabControl1.TabPages.Cast(Of TabPage)().Count(Function(t) t.Controls.Count = 1))
        For Each t As TabPage In menu.TabControl1.TabPages
            Assert.True(t.ClientRectangle.Contains(t.Controls(0).Bounds), t.Name)
        Next
    End Sub

    ''' <summary>A dialog gives its controls the room its designer laid them out in (the import's button at its bottom).</summary>
    <Fact>
    Public Sub DialogoMostraTodosOsControlos()
        Dim menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, 9)
        menu.cmbOpcoes.SelectedIndex = 1
        Dim f = Ambiente.Aberto(Of frmImportarCandidaturasPortalEscolas)()
        For Each c As Control In f.Controls
            Assert.True(f.ClientRectangle.Contains(c.Bounds), c.Name)
        Next
        Ambiente.FechaTudo()
    End Sub
End Class
