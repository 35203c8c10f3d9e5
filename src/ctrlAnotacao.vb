' Edits one annotation: Populate must run first to store the header id, initial text and refresh
' callback that saving later uses.
Imports InovarMais.Core.Web
Imports Gizmox.WebGUI.Forms
Public Class ctrlAnotacao
    Inherits UserControlBase
    Private myRefresh As Action(Of String)
    Private IdCandidaturaCab As Integer

    Public Sub Populate(ByVal idCandidaturaCab As Integer, ByVal anotacao As String, refresh As Action(Of String))
        Me.IdCandidaturaCab = idCandidaturaCab
        Me.myRefresh = refresh
        Me.txtAnotacao.Text = anotacao
    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        CentralCandidaturasService.EnviaAnotacao(IdCandidaturaCab, txtAnotacao.Text.Trim)
        ' The callback gets the same trimmed text that was sent, so the caller's display can match
        ' it.
        myRefresh.Invoke(txtAnotacao.Text.Trim)
        Visible = False
    End Sub
End Class
