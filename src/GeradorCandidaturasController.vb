' Imports one spreadsheet of applications and sends it to the central service for the
' municipality, school year, curricular year and school group given to the constructor.
' ProcessarEEnviarCandidaturasXLSX drives the run: it loads the file, rejects it if any school
' year differs, sends the applications, posts a log entry, sends any queued header updates and
' turns the per-application responses into one summary text. TrataCandidaturasDoPortal and
' TrataCandidaturasDeContinuacao compare the loaded applications with the caller's snapshot of
' applications already in the system. They prune CandidaturasParaImportar and, through
' GeraCabecalho, queue header updates in DadosCandidaturasAAtualizar, the two lists the run
' shares.
Imports CentralMatriculas.CentralCandidaturasService
Imports ManageExcel
Imports InovarMais.Core.Web.UiExtensions
Imports InovarSisoDal.CentralCandidaturas
Imports System.Text
Imports InovarSisoDal
Public Class GeradorCandidaturasController

    Dim AnoCurricular As Integer
    ''' <summary>
    ''' Replaced with the spreadsheet's applications on each run, then pruned by identification
    ''' number or student name.
    ''' </summary>
    Dim CandidaturasParaImportar As List(Of CandidaturaCab)
    ''' <summary>
    ''' Header updates queued by GeraCabecalho; sent one request per item, and only when the list is
    ''' non-empty.
    ''' </summary>
    Dim DadosCandidaturasAAtualizar As List(Of DadosDoCabecalho)
    Dim AnoLetivo As Integer
    Dim CodigoMunicipio As Integer
    Dim CodigoAgrupamento As Integer
    Dim resultadoExportacao As Dictionary(Of String, String) = New Dictionary(Of String, String)
    ''' <summary>
    ''' Snapshot supplied by the caller; the comparison methods only read it.
    ''' </summary>
    Dim CandidaturasNoSistema As List(Of CandidaturaCab)
    Dim UserName As String
    ''' <summary>
    ''' Only stores the run context and starts both work lists empty; nothing is read until the
    ''' processing method runs.
    ''' </summary>
    Public Sub New(_anoLetivo As Integer, codMunicipio As Integer, _codigoAgrupamento As Integer, _anoCurricular As Integer, _username As String, _candidaturasNoSistema As List(Of CandidaturaCab))
        AnoLetivo = _anoLetivo
        CodigoMunicipio = codMunicipio
        CodigoAgrupamento = _codigoAgrupamento
        CandidaturasParaImportar = New List(Of CandidaturaCab)
        DadosCandidaturasAAtualizar = New List(Of DadosDoCabecalho)
        CandidaturasNoSistema = _candidaturasNoSistema
        AnoCurricular = _anoCurricular
        UserName = _username
    End Sub

    Public Function ProcessarEEnviarCandidaturasXLSX(PBar As TaskBar.ProgrBar, caminhos As String) As String
        ' The progress bar is optional; with Nothing the run proceeds without reporting, and the
        ' same bar is passed on to the send call.
        If PBar IsNot Nothing Then
            PBar.SetMinMaxProgressBar(1, 2)
        End If
        If PBar IsNot Nothing Then
            PBar.ReportProgress(1, "", "A ler informação dos ficheiros...")
        End If
        ' Assigning a new list means a second call on the same instance works only on the new
        ' file's applications.
        CandidaturasParaImportar = New ImportadorXLSX().LoadCandidaturas(caminhos, AnoCurricular)
        ' A single application with another school year aborts the whole run before anything is
        ' sent.
        If (CandidaturasParaImportar.Any(Function(x) (x.AnoLetivo <> AnoLetivo))) Then
            Return "Existem candidaturas no ficheiro que não correspondem ao ano letivo ativo."
        End If
        Dim resultadoExportacao = EnviaCandidaturasV2(CodigoMunicipio, CodigoAgrupamento, CandidaturasParaImportar, AnoLetivo, UserName, PBar)
        ' Runs after the send whatever its responses were.
        EnviaLogNovasCandidaturas()
        If DadosCandidaturasAAtualizar.Count > 0 Then
            EnviaDadosCabecalho()
        End If
        Return TrataResultadoExportacao(resultadoExportacao)
    End Function

    ''' <summary>
    ''' Posts each queued header to the update endpoint separately, with an empty user name.
    ''' </summary>
    Private Sub EnviaDadosCabecalho()
        For Each item As DadosDoCabecalho In DadosCandidaturasAAtualizar
            EnviaCandidaturas(CodigoMunicipio, AnoLetivo, CodigoAgrupamento, item, "/api/candidaturas/AtualizaDadosCandidatura", "")
        Next
    End Sub

    ''' <summary>
    ''' An entry counts as exported when its trimmed, lower-cased response contains sucesso or
    ''' gravadas; every other entry adds a 'key - message' line. E.g. {A: 'Gravado com sucesso', B:
    ''' 'Erro'} gives the count line with 1, then the separator block and 'B - Erro'.
    ''' </summary>
    Private Function TrataResultadoExportacao(resultadoExportacao As Dictionary(Of String, String)) As String
        If (resultadoExportacao.Count = 0) Then
            Return "Não existem candidaturas a enviar."
        End If
        Dim erroLeitura As String = ""
        Dim numExportados As Integer = 0
        For Each pair As KeyValuePair(Of String, String) In resultadoExportacao
            If (pair.Value.Trim().ToLower.Contains("sucesso") OrElse pair.Value.Trim().ToLower.Contains("gravadas")) Then
                numExportados = numExportados + 1
            Else
                erroLeitura += pair.Key + " - " + pair.Value + vbNewLine
            End If
        Next
        Dim mensagemResultadoError As String = "Candidaturas enviadas com sucesso : " & numExportados
        Dim sbMsgErro As New StringBuilder

        ' The separator block is added only when some entry failed, so a fully successful run
        ' returns just the count line.
        If (erroLeitura <> "") Then
            sbMsgErro.AppendLine("")
            sbMsgErro.AppendLine("")
            sbMsgErro.AppendLine("##############################")
            sbMsgErro.AppendLine("")
            sbMsgErro.AppendLine("")
            sbMsgErro.AppendLine("")
            sbMsgErro.AppendLine("")
            sbMsgErro.AppendLine(erroLeitura)
        End If

        mensagemResultadoError += sbMsgErro.ToString

        Return mensagemResultadoError
    End Function

    Private Sub EnviaLogNovasCandidaturas()
        Dim msgLog As String = ""
        ' Each origin adds its own sentence, so a mixed file logs both. An empty list adds
        ' neither, and the log goes out with an empty description.
        If (CandidaturasParaImportar.Any(Function(c) c.ImportadaDoPortal)) Then
            msgLog = "Foram importadas candidaturas provenientes do portal da escola"
        End If
        If (CandidaturasParaImportar.Any(Function(c) c.ImportadaDoPortal = False)) Then
            msgLog += Environment.NewLine + "Foram importadas candidaturas provenientes das matriculas da escola"
        End If
        ' First throws if AnoCurricular is not one of the codes in Listas.AnosCurricularesV2, so
        ' the constructor's curricular year must come from that list.
        Dim AnoCurricularNome = Listas.AnosCurricularesV2().Where(Function(x) x.Item1 = AnoCurricular).First().Item2
        EnviaLog(msgLog, AnoCurricular, AnoCurricularNome)

    End Sub

    ''' <summary>
    ''' Wraps the message in a Tipo 1 LogCandidaturas record carrying the run context and posts it
    ''' to the log endpoint with the user name.
    ''' </summary>
    Private Sub EnviaLog(msgLog As String, codAnoCurricular As Integer, anoCurricular As String)
        'Enviar log com obervações para adição de linhas
        Dim log As New LogCandidaturas()
        log.CodigoAgrupamento = CodigoAgrupamento
        log.CodigoMunicipio = CodigoMunicipio
        log.DescricaoDoLog = msgLog
        log.LoginInovar = UserName
        log.AnoLetivo = AnoLetivo
        log.Tipo = 1
        log.AnoCurricular = anoCurricular
        log.CodAnoCurricular = codAnoCurricular
        EnviaCandidaturas(CodigoMunicipio, AnoLetivo, CodigoAgrupamento, log, "/api/candidaturas/RecebeLog", UserName)
    End Sub

    ''' <summary>
    ''' Only file applications whose identification number matches a portal-imported system
    ''' application are compared. Those that ComparaLinhas marks as unchanged are dropped from the
    ''' import list.
    ''' </summary>
    Private Sub TrataCandidaturasDoPortal()
        Dim obs As New List(Of String)
        Dim candidaturasDoPortal = CandidaturasNoSistema.Where(Function(x) x.ImportadaDoPortal).ToList()
        Dim NumerosDeIdentificacao = candidaturasDoPortal.Select(Function(x) x.NumeroDeIdentificacao).Distinct.ToArray()
        Dim candidaturasPortal = CandidaturasParaImportar.Where(Function(x) (x.NumeroDeIdentificacao.IsIn(NumerosDeIdentificacao))).ToList()
        For Each candidaturaDoFicheiro In candidaturasPortal
            'Procurar candidatura nas candidaturas do sistema
            Dim candidaturaDoSistema As CandidaturaCab = candidaturasDoPortal.Find(Function(c) c.NumeroDeIdentificacao = candidaturaDoFicheiro.NumeroDeIdentificacao)
            'Se nao exisitir candidatura do sistema com o mesmo numero de alunno ignorar candidatura
            If (candidaturaDoSistema Is Nothing) Then
                Continue For
            End If
            'Comparamos as linhas da candidatura, se elas forem iguais a candidatura é ignorada
            ComparaLinhas(candidaturaDoFicheiro.LinhasCandidatura, candidaturaDoSistema.LinhasCandidatura, obs)
        Next
        'Remove candidaturas do portal das candidaturas a importar.
        CandidaturasParaImportar.RemoveAll(Function(x) obs.Contains(x.NumeroDeIdentificacao))
    End Sub

    Private Sub GeraAtualizacaoCabecalhoDaEscola(novaCandidatura As CandidaturaCab, candidaturaNoSistema As CandidaturaCab)
        GeraCabecalho(novaCandidatura, candidaturaNoSistema)
    End Sub

    ''' <summary>
    ''' Mixes sources. Year, municipality, number and seriation flags come from the system record;
    ''' school, birth date, origin, previous group and the three addresses come from the file. The
    ''' MISI send group is this run's group.
    ''' </summary>
    Private Sub GeraCabecalho(novaCandidatura As CandidaturaCab, candidaturaNoSistema As CandidaturaCab)
        Dim dadosDoCabecalho = New DadosDoCabecalho()
        dadosDoCabecalho.AnoLetivo = candidaturaNoSistema.AnoLetivo
        dadosDoCabecalho.CodigoEscola = novaCandidatura.CodigoEscolaAnoAnterior
        dadosDoCabecalho.CodigoMunicipio = candidaturaNoSistema.CodigoMunicipio
        ' Max throws on an empty line list, so the new application needs at least one line.
        dadosDoCabecalho.AnoCurricular = novaCandidatura.LinhasCandidatura.Select(Function(x) x.AnoCurricular).Max()
        dadosDoCabecalho.NumeroDeIdentificacao = candidaturaNoSistema.NumeroDeIdentificacao
        dadosDoCabecalho.DataNascimento = novaCandidatura.DataNascimento
        dadosDoCabecalho.NEECEI = candidaturaNoSistema.NeeCei
        dadosDoCabecalho.ReduzTurma = candidaturaNoSistema.NeeReduzTurma
        dadosDoCabecalho.PaisMenoresEEstudantes = candidaturaNoSistema.PaisEstudantesMenores
        dadosDoCabecalho.Repetente = candidaturaNoSistema.Repetente
        dadosDoCabecalho.ExcluidaDaSeriacao = candidaturaNoSistema.ExcluidaDaSeriacao
        dadosDoCabecalho.JustificacaoDaExclusao = candidaturaNoSistema.JustificacaoDaExclusao
        dadosDoCabecalho.Proveniencia = novaCandidatura.Proveniencia
        dadosDoCabecalho.CodigoAgrupamento = novaCandidatura.CodigoAgrupamentoAnoAnterior
        dadosDoCabecalho.CodigoAgrupamentoMISIEnvio = Me.CodigoAgrupamento

        dadosDoCabecalho.MoradaAlunos = novaCandidatura.MoaradaAluno
        dadosDoCabecalho.codPostalAluno = novaCandidatura.CodigoPostalAluno
        dadosDoCabecalho.LocalidadeAluno = novaCandidatura.LocalidadeAluno

        dadosDoCabecalho.MoradaTrabalhoEncEdu = novaCandidatura.MoaradaTrabalhoEncEduc
        dadosDoCabecalho.codPostalTrabalhoEncEdu = novaCandidatura.CodigoPostalTrabalhoEncEduc
        dadosDoCabecalho.LocalidadeTrabalhoEncEdu = novaCandidatura.LocalidadeTrabalhoEncEduc

        dadosDoCabecalho.MoradaEncEdu = novaCandidatura.MoaradaResidenciaEncEduc
        dadosDoCabecalho.codPostalMoradaEncEdu = novaCandidatura.CodigoPostalResidenciaEncEduc
        dadosDoCabecalho.LocalidadeMoradaEncEdu = novaCandidatura.LocalidadeResidenciaEncEduc

        DadosCandidaturasAAtualizar.Add(dadosDoCabecalho)
    End Sub

    ''' <summary>
    ''' Matches by student name against non-portal system applications sent by this group. When
    ''' every system line has a file line with the same group, school, course and preference order,
    ''' a header update is queued and all file applications with that name are removed. The list
    ''' passed in is changed and returned.
    ''' </summary>
    Private Function TrataCandidaturasDeContinuacao(candidaturasContinuacao As List(Of CandidaturaCab)) As List(Of CandidaturaCab)
        Dim candidaturasComMesmoNome = CandidaturasNoSistema.Where(Function(c) (c.ImportadaDoPortal = False AndAlso c.CodigoAgrupamentoMISIEnvio = Me.CodigoAgrupamento)).ToList()
        Dim nomesDeAlunos = candidaturasComMesmoNome.Select(Function(x) x.NomeAluno).Distinct.ToArray()
        Dim candidaturasPotenciaisContinuacao = candidaturasContinuacao.Where(Function(x) (x.NomeAluno.IsIn(nomesDeAlunos))).ToList()

        For Each candidaturaEnviada In candidaturasPotenciaisContinuacao
            'Procurar candidatura nas candidaturas do sistema
            Dim candidaturaDoSistema As CandidaturaCab = candidaturasComMesmoNome.Find(Function(c) (c.NomeAluno = candidaturaEnviada.NomeAluno))
            If (candidaturaDoSistema Is Nothing) Then
                Continue For
            End If
            'Comparamos as linhas da candidatura, se elas forem iguais a candidatura é removida
            Dim todasLinhasComMesmaOrdemPreferencia = True
            For Each linhaDoSistema In candidaturaDoSistema.LinhasCandidatura
                Dim linhaDoFicheiro As CandidaturaLinha = candidaturaEnviada.LinhasCandidatura.Find(
                                            Function(l) (l.CodigoAgrupamento = linhaDoSistema.CodigoAgrupamento AndAlso
                                                            l.CodigoEscola = linhaDoSistema.CodigoEscola AndAlso
                                                            l.CodigoCurso = linhaDoSistema.CodigoCurso))
                If (linhaDoFicheiro Is Nothing) Then
                    todasLinhasComMesmaOrdemPreferencia = False
                    Exit For
                ElseIf (linhaDoFicheiro.OrdemPreferencia <> linhaDoSistema.OrdemPreferencia OrElse linhaDoFicheiro.CodigoCurso <> linhaDoSistema.CodigoCurso) Then
                    todasLinhasComMesmaOrdemPreferencia = False
                    Exit For
                End If
            Next

            If (todasLinhasComMesmaOrdemPreferencia = True) Then
                GeraAtualizacaoCabecalhoDaEscola(candidaturaEnviada, candidaturaDoSistema)
                ' Removes from candidaturasContinuacao, not from the list being iterated, so the
                ' For Each stays valid.
                candidaturasContinuacao.RemoveAll(Function(c) (c.NomeAluno = candidaturaEnviada.NomeAluno))
            End If
        Next
        Return candidaturasContinuacao
    End Function

    ''' <summary>
    ''' Marks the number for removal only when each system line has a matching file line with the
    ''' same preference order and the file has no more lines than the system. E.g. system A(1),B(2)
    ''' with file A(1),B(2) is marked; file A(2),B(1) is not marked, and both file lines receive the
    ''' system's line data.
    ''' </summary>
    Private Sub ComparaLinhas(ByRef linhasDoFicheiro As List(Of CandidaturaLinha), linhasDoSistema As List(Of CandidaturaLinha), ByRef candidaturasARemover As List(Of String))
        Dim atualizaCabecalho = True
        For Each linhaDoSistema In linhasDoSistema
            Dim linhaDoFicheiro As CandidaturaLinha = linhasDoFicheiro.Find(Function(l) (l.CodigoAgrupamento = linhaDoSistema.CodigoAgrupamento AndAlso l.CodigoEscola = linhaDoSistema.CodigoEscola AndAlso l.CodigoCurso = linhaDoSistema.CodigoCurso))
            If (linhaDoFicheiro Is Nothing) Then
                atualizaCabecalho = False
            ElseIf (linhaDoFicheiro.OrdemPreferencia <> linhaDoSistema.OrdemPreferencia) Then
                atualizaCabecalho = False
                ' Keeps the file's new preference order but restores the data already recorded in
                ' the system for that line.
                CopiarInformacaoLinha(linhaDoFicheiro, linhaDoSistema)
            End If
        Next
        If (linhasDoFicheiro.Count > linhasDoSistema.Count) Then
            ' An extra line in the file means the application changed, so it is kept for import.
            atualizaCabecalho = False
        End If
        If (atualizaCabecalho = True) Then
            ' Keyed on the first file line's number. With both lists empty the flag stays True and
            ' First throws here.
            candidaturasARemover.Add(linhasDoFicheiro.First().NumeroDeIdentificacao)
        End If

    End Sub

    ''' <summary>
    ''' Copies the influence-area, sibling and validation fields onto the file line, leaving its
    ''' keys and preference order untouched.
    ''' </summary>
    Private Sub CopiarInformacaoLinha(ByRef linhaDoFicheiro As CandidaturaLinha, linhaDoSistema As CandidaturaLinha)
        linhaDoFicheiro.SitInfluenciaMoradaTrabalhoEncEduc = linhaDoSistema.SitInfluenciaMoradaTrabalhoEncEduc
        linhaDoFicheiro.SitInfluenciaMoradaResidenciaEncEduc = linhaDoSistema.SitInfluenciaMoradaResidenciaEncEduc
        linhaDoFicheiro.SitInfluenciaMoradaAluno = linhaDoSistema.SitInfluenciaMoradaAluno
        linhaDoFicheiro.AreaInfluenciaCasaEncEdu = linhaDoSistema.AreaInfluenciaCasaEncEdu
        linhaDoFicheiro.AreaInfluenciaCasaAluno = linhaDoSistema.AreaInfluenciaCasaAluno
        linhaDoFicheiro.AreaInfluenciaTrabalhoAluno = linhaDoSistema.AreaInfluenciaTrabalhoAluno
        linhaDoFicheiro.AreaInfluenciaTrabalhoEncEdu = linhaDoSistema.AreaInfluenciaTrabalhoEncEdu
        linhaDoFicheiro.FrequentouIpssDaArea = linhaDoSistema.FrequentouIpssDaArea
        linhaDoFicheiro.NomesIrmaos = linhaDoSistema.NomesIrmaos
        linhaDoFicheiro.AnosFreqIrmaos = linhaDoSistema.AnosFreqIrmaos
        linhaDoFicheiro.TemIrmaosNaEscola = linhaDoSistema.TemIrmaosNaEscola
        linhaDoFicheiro.Validada = linhaDoSistema.Validada
    End Sub

End Class
