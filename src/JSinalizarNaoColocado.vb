' Pop-up that sends a candidacy line's not-placed flag to the municipality's central service and,
' once accepted, updates the line and passes it to the caller's save action.
Imports Gizmox.WebGUI.Common
Imports InovarSisoDal.CentralCandidaturas
Imports RestSharp

Public Class JSinalizarNaoColocado
    Private myAct As Action(Of CandidaturaLinha)
    Private myValue As CandidaturaLinha


    ''' <summary>
    ''' Both fields set here are read by the save click, so this must run first.
    ''' </summary>
    Sub Populate(saveAction As Action(Of CandidaturaLinha), value As CandidaturaLinha)

        myAct = saveAction
        myValue = value
        ckbNaoColocado.Checked = value.ConfirmadoComoNaoColocado

    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click

        ' For example, Id 42 left unchecked gives a path ending in UpdateNaoColocacao/42/False.
        Dim url As String = GetUrlCentral() & "/" & String.Format("/api/candidaturas/UpdateNaoColocacao/{0}/{1}", myValue.Id, ckbNaoColocado.Checked)
        Dim client As RestClient = New RestClient(url)
        Dim req As RestRequest = New RestRequest(Method.GET)
        AddCentralHeaders(req)

        ' The line keeps its flag, and the pop-up stays open, until the central accepts.
        If client.Execute(req).StatusCode <> Net.HttpStatusCode.OK Then
            EnsinoBasico.MyMsg.W("Não foi possível comunicar com a central do município")
            Return
        End If
        myValue.ConfirmadoComoNaoColocado = ckbNaoColocado.Checked

        Me.Close()
        Me.Dispose()

        ' Runs after the form is disposed, receiving the line already updated above.
        myAct.Invoke(myValue)
    End Sub
End Class
