' Moves applications from one school of the current agrupamento to another. The constructor loads
' the agrupamento's schools, and SetCandidaturas must supply the applications before any other
' call. GetCandidaturasDaEscola lists the applications that have a line at a chosen school and
' remembers that school. SetEscolaNova then uses the remembered code to find each selected
' application's line and sends it to the central service with the new school code.
Imports InovarServices
Imports InovarSisoDal.CentralCandidaturas

Public Class MudancaDeEscolaController
    Private lEscolas As List(Of GLOBAL_.Escola.Agrupamento.DTO.ConfiguracaoAnoLectivo)
    Private lCandidaturas As List(Of InovarSisoDal.CentralCandidaturas.CandidaturaCab)
    Private codEscolaInicial As Integer
    Public Sub New()
        lEscolas = New GLOBAL_.EscolaService().DaListaEscolaAgrupamento(SessionHelper.IdEscola, True)
    End Sub
    Public Function GetListaEscolas(origem As Boolean) As Dictionary(Of Integer, String)
        If origem Then
            ' With origem True, only schools named on some application line are offered; otherwise
            ' every school is offered. Duplicate school codes would make ToDictionary throw.
            Dim lCodEscolas = (From x In lCandidaturas From y In x.LinhasCandidatura Select y.CodigoEscola).Distinct()
            Return (From x In lEscolas Where lCodEscolas.Contains(x.CodigoEscolaMISI) Select x).ToDictionary(Of Integer, String)(Function(x) CInt(x.CodigoEscolaMISI), Function(f) f.NomeEscola)
        End If
        Return lEscolas.ToDictionary(Of Integer, String)(Function(x) CInt(x.CodigoEscolaMISI), Function(f) f.NomeEscola)
    End Function
    Public Sub SetCandidaturas(candidaturas As List(Of InovarSisoDal.CentralCandidaturas.CandidaturaCab))
        lCandidaturas = candidaturas
    End Sub
    Public Function GetCandidaturasDaEscola(codMisi As Integer) As List(Of CandidaturaCab)
        codEscolaInicial = codMisi
        Dim rtn As New List(Of CandidaturaCab)
        ' The Where already guarantees that Find succeeds, so Preferencia takes that line's order;
        ' the 0 is only a fallback.
        For Each x In lCandidaturas.Where(Function(f) f.LinhasCandidatura.Any(Function(p) p.CodigoEscola = codMisi))
            Dim nuOrdem As Integer = 0
            Dim lin = x.LinhasCandidatura.Find(Function(z) z.CodigoEscola = codMisi)
            If Not lin Is Nothing Then
                nuOrdem = lin.OrdemPreferencia
            End If
            rtn.Add(New CandidaturaCab With {.Id = x.Id, .NumIdent = x.NumeroDeIdentificacao, .Nome = x.NomeAluno, .Preferencia = nuOrdem})
        Next
        Return rtn
    End Function
    Public Sub SetEscolaNova(lista As List(Of CandidaturaCab), codMisi As Integer)
        For Each reg In lista
            Dim numId = reg.NumIdent
            ' Rows are matched back by identification number, using the first application found. A
            ' row is skipped silently when nothing matches or the application has no line at the
            ' remembered school.
            Dim cand = lCandidaturas.Find(Function(x) x.NumeroDeIdentificacao = numId)
            If cand Is Nothing Then Continue For
            Dim linha = cand.LinhasCandidatura.Find(Function(x) x.CodigoEscola = codEscolaInicial)
            If linha Is Nothing Then Continue For
            Dim Dados As New DadosDaLinhaDaCandidatura
            Dados.Fk_CandidaturasCab = cand.Id
            Dados.AnoCurricular = linha.AnoCurricular
            Dados.AnoLetivo = cand.AnoLetivo
            Dados.CodigoCurso = linha.CodigoCurso
            Dados.NomeCurso = linha.NomeCurso
            Dados.CodigoEscola = codMisi
            ' Both the new and the old school codes are sent, and the other line data is copied
            ' unchanged.
            Dados.CodigoEscolaAntiga = linha.CodigoEscola
            Dados.CodigoMunicipio = cand.CodigoMunicipio
            Dados.CodigoAgrupamento = linha.CodigoAgrupamento
            Dados.AnosEscolariedadeDosIrmaos = linha.AnosFreqIrmaos
            Dados.NomeDosIrmaos = linha.NomesIrmaos
            Dados.IPSS = linha.FrequentouIpssDaArea
            Dados.TemIrmaoNaEscola = linha.TemIrmaosNaEscola
            Dados.Disciplinas = linha.DisciplinasDesejadas
            ' One request is sent per selected row, and no result is checked here.
            CentralCandidaturasService.EnviaCandidaturas(Of DadosDaLinhaDaCandidatura)(cand.CodigoMunicipio, cand.AnoLetivo, SharedFunctions.GetCodAgrupamento(), Dados, "/api/candidaturas/AtualizaDadosDaLinhaDaCandidatura", "")
        Next
    End Sub
    ''' <summary>
    ''' Inside the controller this nested type hides the imported CandidaturaCab, which is why the
    ''' fields name the DAL type in full.
    ''' </summary>
    Public Class CandidaturaCab
        Public Property Id As Integer
        Public Property NumIdent As String
        Public Property Nome As String
        Public Property Preferencia As Integer
    End Class
End Class
