' Looks up a portal application by its number on the central service and checks that it shares a
' curricular year with the application given to Populate. If it does, saving marks that given
' application as excluded from seriation as a duplicate. Populate must run first, because both
' click handlers read myCandidatura and saving calls refreshAction. Only a successful lookup
' enables saving. Saving copies myCandidatura's fields into a header, sends it to the update
' endpoint, closes the form and passes the changed application to the callback.
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Common.Dialogs
Imports System.Linq
Imports InovarDal.UiExtensions
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Web.FormBase

Imports InovarSisoDal.EF
Imports InovarSisoDal.CentralCandidaturas
Imports RestSharp
Imports CentralMatriculas.SharedFunctions
Imports EnsinoBasico

Public Class JPesquisaCandidaturaPortal

    Private myCandidatura As CandidaturaCab
    ''' <summary>
    ''' Set only when a lookup passes every check.
    ''' </summary>
    Private findedCandidatura As CandidaturaCab
    ''' <summary>
    ''' Receives myCandidatura once its exclusion has been sent.
    ''' </summary>
    Private refreshAction As Action(Of CandidaturaCab)


    Sub Populate(candidatura As CandidaturaCab, refresh As Action(Of CandidaturaCab))
        myCandidatura = candidatura
        refreshAction = refresh

    End Sub


    Private Sub btnFiltro_Click(sender As Object, e As EventArgs) Handles btnFiltro.Click
        ' A failed lookup leaves nothing of an earlier one to save.
        btnGuardar.Enabled = False
        lblNome.Text = ""

        ' Non-numeric input is rejected before it is put into the request path.
        If Not IsNumeric(txtNumCand.Text) Then
            txtNumCand.Text = ""
            MyMsg.W("N.º candidatura do portal inválido.")
            Exit Sub

        End If


        Dim client As New RestClient(GetUrlCentral() & "/api/candidaturas/GetCandidaturaByIdPortal/{0}".FormatWith(txtNumCand.Text))

        Dim request As New RestRequest(Method.GET)
        request.AddCentralHeaders()

        ' An empty or unreadable response leaves Data as Nothing, which is reported the same way
        ' as an unknown number.
        Dim res = client.Execute(Of CandidaturaCab)(request).Data

        If res Is Nothing Then
            txtNumCand.Text = ""
            MyMsg.W("N.º candidatura do portal inválido.")
            Exit Sub
        End If

        ' Passes if any year in the found lines appears among our own lines' years: found {5}
        ' against own {5, 6} passes, while {7} fails.
        If Not res.LinhasCandidatura.Any(Function(x) x.AnoCurricular.IsIn(myCandidatura.LinhasCandidatura.Select(Function(cl) cl.AnoCurricular).ToArray)) Then
            txtNumCand.Text = ""
            MyMsg.W("O ano curricular da candidatura não corresponde.")
            Exit Sub
        End If

        findedCandidatura = res
        btnGuardar.Enabled = True
        lblNome.Text = res.NomeAluno
    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        Dim newHeader As New DadosDoCabecalho

        newHeader.NumeroDeIdentificacao = myCandidatura.NumeroDeIdentificacao
        newHeader.AnoLetivo = myCandidatura.AnoLetivo
        newHeader.CodigoAgrupamento = myCandidatura.CodigoAgrupamentoAnoAnterior
        ' Uses the highest year across the lines, so lines for 5 and 6 give 6.
        newHeader.AnoCurricular = myCandidatura.LinhasCandidatura.Select(Function(cm) cm.AnoCurricular).Max
        newHeader.CodigoEscola = myCandidatura.CodigoEscolaAnoAnterior
        newHeader.CodigoMunicipio = myCandidatura.CodigoMunicipio
        newHeader.NEECEI = myCandidatura.NeeCei
        newHeader.ReduzTurma = myCandidatura.NeeReduzTurma
        newHeader.PaisMenoresEEstudantes = myCandidatura.PaisEstudantesMenores
        newHeader.Repetente = myCandidatura.Repetente
        newHeader.Proveniencia = myCandidatura.Proveniencia
        newHeader.CodigoAgrupamentoMISIEnvio = GetCodAgrupamento()
        newHeader.ExcluidaDaSeriacao = True
        newHeader.JustificacaoDaExclusao = "Candidatura duplicada (várias para o mesmo candidato/aluno)"
        newHeader.EscalaoAbonoFamilia = myCandidatura.EscalaoAbonoFamilia
        newHeader.CandidaturaTardia = myCandidatura.CandidaturaTardia
        newHeader.EEDelegadoNaoResidente = myCandidatura.EncarregadoDelegadoNaoResidente

        ' Sets the same exclusion locally as in the header, so the callback receives state that
        ' matches what was sent.
        myCandidatura.ExcluidaDaSeriacao = True
        myCandidatura.JustificacaoDaExclusao = "Candidatura duplicada (várias para o mesmo candidato/aluno)"

        Dim res = CentralCandidaturasService.EnviaCandidaturas(Of DadosDoCabecalho)(myCandidatura.CodigoMunicipio, myCandidatura.AnoLetivo, myCandidatura.CodigoAgrupamentoMISIEnvio, newHeader, "/api/candidaturas/AtualizaDadosCandidatura", "")

        ' The form is closed and disposed before the callback runs.
        Me.Close()
        Me.Dispose()

        refreshAction.Invoke(myCandidatura)
              

    End Sub


End Class
