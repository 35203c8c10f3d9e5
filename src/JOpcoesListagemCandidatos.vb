''' <summary>
''' Dialog that stores a five-flag callback through Populate, which must be called first, and, when
''' the print button is clicked, closes itself and passes the five checkbox states to that callback.
''' </summary>
Public Class JOpcoesListagemCandidatos

    Private _runAfter As Action(Of Boolean, Boolean, Boolean, Boolean, Boolean)

    Public Sub Populate(ByVal runAfter As Action(Of Boolean, Boolean, Boolean, Boolean, Boolean))
        _runAfter = runAfter

    End Sub

    Private Sub btImprimir_Click(sender As Object, e As EventArgs) Handles btImprimir.Click
        Me.Close()
        Me.Dispose()
        _runAfter(ckbPortal.Checked, ckbContinuacao.Checked, ckb1Pref.Checked, ckbExTardias.Checked, ckbTardio.Checked)
    End Sub

    ''' <summary>
    ''' Focus starts on the print button, so pressing Enter runs it.
    ''' </summary>
    Private Sub JOpcoesListagemCandidatos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        btImprimir.Focus()
    End Sub
End Class
