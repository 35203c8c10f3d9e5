' Stand-in for the maker's EnsinoBasico JErrosProgressBar: a small dialog that shows, under a title, the
' result or error text of a finished task.
Namespace EnsinoBasico

    Public Class JErrosProgressBar
        Inherits Gizmox.WebGUI.Forms.Form

        Private ReadOnly lblTitulo As New Gizmox.WebGUI.Forms.Label
        Private ReadOnly txtErro As New Gizmox.WebGUI.Forms.TextBox
        Private WithEvents btnFechar As New Gizmox.WebGUI.Forms.Button

        ''' <summary>The text to show; PopulateForm puts it on the form.</summary>
        Public Property Erro As String

        Public Sub New()
            ClientSize = New Size(520, 340)
            lblTitulo.Name = "lblTitulo"
            lblTitulo.Location = New Point(12, 12)
            lblTitulo.Size = New Size(496, 20)
            txtErro.Name = "txtErro"
            txtErro.Multiline = True
            txtErro.ReadOnly = True
            txtErro.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            txtErro.Location = New Point(12, 38)
            txtErro.Size = New Size(496, 254)
            btnFechar.Name = "btnFechar"
            btnFechar.Text = "Fechar"
            btnFechar.Location = New Point(423, 302)
            btnFechar.Size = New Size(85, 27)
            Controls.Add(lblTitulo)
            Controls.Add(txtErro)
            Controls.Add(btnFechar)
        End Sub

        Public Sub SetTitulo(titulo As String)
            Text = titulo
            lblTitulo.Text = titulo
        End Sub

        ''' <summary>Shows Erro in the text box (line breaks kept).</summary>
        Public Sub PopulateForm()
            txtErro.Text = If(Erro, "").Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        End Sub

        Private Sub btnFechar_Click(sender As Object, e As EventArgs) Handles btnFechar.Click
            Close()
        End Sub
    End Class

End Namespace
