Imports System.IO
Imports System.Reflection
Imports InovarSisoDal.CentralCandidaturas

Public Class ImportacaoTests
    Private Shared Function Folha() As String
        Return Path.Combine(Ambiente.Raiz, "tests", "PortalEscolas.xlsx")
    End Function

    Private Shared Sub Clica(lnk As LinkLabel)
        Dim m = GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance)
        m.Invoke(lnk, {New LinkLabelLinkClickedEventArgs(New LinkLabel.Link(0, 1))})
    End Sub

    <Fact>
    Public Sub Explora()
        Dim menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, 5)
        Console.WriteLine("open: " & String.Join(",", Application.OpenForms.Cast(Of Form).Select(Function(x) x.GetType.Name)))
        Dim anulada As New CandidaturaCab With {.IdMatriculaDoPortal = "P2021199", .AnoLetivo = 2021, .NomeAluno = "Vasco Anulado Reis", .ImportadaDoPortal = True,
            .NumeroDeIdentificacao = "CC 39000099 9 ZZ9"}
        anulada.LinhasCandidatura.Add(New CandidaturaLinha With {.AnoCurricular = 5, .CodigoEscola = 343902, .CodigoAgrupamento = 172376, .OrdemPreferencia = 1, .CodigoCurso = 521})
        Dim r = CentralCandidaturasService.EnviaCandidaturasV2(1110, 172376, {anulada}.ToList, 2021, "teste", Nothing)
        Console.WriteLine("setup: " & String.Join(";", r.Select(Function(x) x.Key & "=" & x.Value)))
        Gizmox.WebGUI.Forms.OpenFileDialog.Escolher = Function() Folha()
        menu.cmbOpcoes.SelectedIndex = 1
        Dim f = Ambiente.Aberto(Of frmImportarCandidaturasPortalEscolas)()
        Console.WriteLine("form: " & (f IsNot Nothing))
        Clica(f.lnkXml)
        Dim res = Ambiente.Aberto(Of EnsinoBasico.JErrosProgressBar)()
        Ambiente.Espera(Function() res IsNot Nothing AndAlso False, 5)
        Console.WriteLine("res: " & (res IsNot Nothing))
        If res IsNot Nothing Then Console.WriteLine(res.Controls.Find("txtErro", True)(0).Text)
        Console.WriteLine("open: " & String.Join(",", Application.OpenForms.Cast(Of Form).Select(Function(x) x.GetType.Name & ":" & x.Visible)))
        Console.WriteLine("msgs: " & String.Join(" | ", EnsinoBasico.MyMsg.Mostradas))
        For Each c In New CandidaturasController().getCandidaturas(5)
            Console.WriteLine($"{c.Id} {c.IdMatriculaDoPortal} {c.NomeAluno} {c.NumeroDeIdentificacao} proc={c.Processo} pk={c.PkAluno} esc={c.EscalaoAbonoFamilia} ant={c.CodigoEscolaAnoAnterior}/{c.CodigoAgrupamentoAnoAnterior} tard={c.CandidaturaTardia} nee={c.NEEDeclarado} eedel={c.EncarregadoDelegadoNaoResidente} " &
                              String.Join(",", c.LinhasCandidatura.Select(Function(l) $"{l.OrdemPreferencia}:{l.AnoCurricular}:{l.CodigoEscola}/{l.CodigoAgrupamento}/{l.CodigoMunicipio}/{l.CodigoCurso}")))
        Next
        Console.WriteLine(CType(menu.TabCandidatos.Controls(0), MunicipiosCentralMatriculas).lblAviso.Text)
    End Sub
End Class
