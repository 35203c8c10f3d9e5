' Talks to the central applications service over REST to read applications, offers and import
' logs, and to send corrections, validations, placements and catchment-area changes.
' getCandidaturas is the main path. It fetches a school year's applications and fills display
' names. It then looks each applicant up in last year's local enrolments and pushes back any
' process number, school, repeater, special-needs or family-allowance data that differs. The
' catchment-area methods send a request first and change the in-memory CandidaturaLinha status
' fields only when the central accepts it. CodigoAnoCurricular is instance state read by the two
' URL properties, so it must be set before they are used.
Imports InovarSisoDal.CentralCandidaturas
Imports InovarSisoDal
Imports ServiceStack.Text
Imports InovarDal
Imports InovarDal.DALMISI
Imports InovarDal.DALENSINOBASICO
Imports InovarMais.Core.Extensions.Data
Imports InovarDal.DALIDENT
Imports InovarMais.Core
Imports RestSharp
Imports InovarServices.CentralCandidaturasService
Imports InovarMais.Core.Extensions

Public Class CandidaturasController

    ''' <summary>
    ''' Backs CodigoAnoCurricular. Both URL properties read it, so getCandidaturas and
    ''' getOfertasComparador assign it before building their clients.
    ''' </summary>
    Private mCodigoAnoCurricular As Integer
    Private _numerosDeIdentificacao As List(Of String)

    Public Property CodigoAnoCurricular As Integer
        Get
            Return mCodigoAnoCurricular
        End Get
        Set(value As Integer)
            mCodigoAnoCurricular = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the applications URL from the central base address, the school group code, the
    ''' central school year and CodigoAnoCurricular, each as a path segment. If CodigoAnoCurricular
    ''' is still 0, the path ends in /0.
    ''' </summary>
    Private ReadOnly Property URLCompleto As String
        Get
            Return $"{GetUrlCentral()}/api/candidaturas/GetForAnoLetivo/{GetCodAgrupamento()}/{GetAnoLetivoCentral()}/{CodigoAnoCurricular}"
        End Get
    End Property

    ''' <summary>
    ''' Uses the same segments as URLCompleto but targets the comparison offers endpoint, so it also
    ''' depends on CodigoAnoCurricular having been set first.
    ''' </summary>
    Private ReadOnly Property URLOfertasComparador As String
        Get
            Return $"{GetUrlCentral()}/api/Comparador/DaOfertas/{GetCodAgrupamento()}/{GetAnoLetivoCentral()}/{CodigoAnoCurricular}"
        End Get
    End Property

    Public Property numerosDeIdentificacao() As List(Of String)
        Get
            Return Me._numerosDeIdentificacao
        End Get
        Set(ByVal value As List(Of String))
            Me._numerosDeIdentificacao = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the year in CodigoAnoCurricular before the configuration check so that
    ''' URLOfertasComparador picks it up. An unconfigured central and a response with no
    ''' deserialized data both yield an empty list, so callers cannot tell them apart.
    ''' </summary>
    Public Function getOfertasComparador(_codigoAnoCurricular As Integer) As List(Of OfertasCentral)

        CodigoAnoCurricular = _codigoAnoCurricular

        If CentralNaoConfigurada() Then Return New List(Of OfertasCentral)

        Dim client = New RestClient(URLOfertasComparador)

        Dim request = New RestRequest(Method.GET)
        ' AddCentralHeaders is applied to every RestRequest built in this class before any
        ' call-specific headers are added.
        request.AddCentralHeaders()

        Dim result = client.Execute(Of List(Of OfertasCentral))(request).Data
        If result Is Nothing Then Return New List(Of OfertasCentral)
        Return result

    End Function

    ''' <summary>
    ''' Unlike getOfertasComparador, this leaves CodigoAnoCurricular untouched and puts the codes
    ''' straight into the path. For curricular year 5, school 400 and course 7, the path ends in
    ''' /{group}/{school year}/5/400/7.
    ''' </summary>
    Public Function getCandidaturasComparador(_codigoAnoCurricular As Integer, _codigoEscola As Integer, _codigoCurso As Integer) As List(Of CandidaturaLinha)

        If CentralNaoConfigurada() Then Return New List(Of CandidaturaLinha)

        Dim client = New RestClient($"{GetUrlCentral()}/{String.Format("api/Comparador/DaCandidaturas/{0}/{1}/{2}/{3}/{4}", GetCodAgrupamento().ToString(), GetAnoLetivoCentral().ToString(), _codigoAnoCurricular, _codigoEscola, _codigoCurso)}")
        Dim request = New RestRequest(Method.GET)
        request.AddCentralHeaders()


        Dim result = client.Execute(Of List(Of CandidaturaLinha))(request).Data
        If result Is Nothing Then Return New List(Of CandidaturaLinha)
        Return result

    End Function

    ''' <summary>
    ''' A curricular year of 0 and an unconfigured central both return an empty string. Otherwise
    ''' the result is one of the three Portuguese messages below, never the raw body.
    ''' </summary>
    Public Function getLastImportDate(codigoAnoCurricular As Integer) As String

        If codigoAnoCurricular = 0 Then Return ""

        If CentralNaoConfigurada() Then Return ""

        Dim client = New RestClient(GetUrlCentral())

        ' Unlike the other reads, the path here is relative to a client built on the bare base
        ' URL, with the curricular year and the central school year as segments.
        Dim request As New RestRequest("/api/candidaturas/GetLogImportacao/{0}/{1}".FormatWith(
                                       codigoAnoCurricular, GetAnoLetivoCentral()), Method.GET)

        request.AddCentralHeaders()

        ' The body may be a JSON string in quotes. Once the quotes are stripped, an empty value
        ' means no import has been done. A failed request is reported as such.
        Dim resposta = client.Execute(request)
        If Not resposta.IsSuccessful Then Return "Não foi possível obter a data da última importação"
        Dim result As String = resposta.Content
        If String.IsNullOrEmpty(result) Then Return "Importação não realizada"
        If String.IsNullOrEmpty(result.Replace("""", "")) Then Return "Importação não realizada"
        Return "Última importação a " & result.Replace("""", "")

    End Function

    ''' <summary>
    ''' Returns the central applications for one curricular year, reconciled against local records.
    ''' After fetching, it fills names and collects the identification numbers into two SQL IN
    ''' lists. It then runs one query for last year's enrolments. For each applicant it copies the
    ''' previous process number, and when school, process, special-needs flags, allowance or
    ''' repeater status differ, it updates the object and sends a correction. The returned list
    ''' holds the same objects, modified in place.
    ''' </summary>
    Public Function getCandidaturas(_codigoAnoCurricular As Integer) As List(Of CandidaturaCab)

        ' This check runs before CodigoAnoCurricular is assigned, so a 0 leaves the previous value
        ' in place.
        If _codigoAnoCurricular = 0 Then Return New List(Of CandidaturaCab)

        CodigoAnoCurricular = _codigoAnoCurricular

        If CentralNaoConfigurada() Then Return New List(Of CandidaturaCab)

        Dim client = New RestClient(URLCompleto)

        Dim request = New RestRequest(Method.GET)
        request.AddCentralHeaders()

        Dim result = client.Execute(Of List(Of CandidaturaCab))(request).Data
        If result Is Nothing Then Return New List(Of CandidaturaCab)

        ' All three name fills run on the whole list before any applicant is skipped below, so
        ' even applicants with no local match come back with display names.
        PreencherNomeEscola(result)
        PreencherNomeAnoCurricular(result)
        PreencherNomeCurso(result)

        Dim ListaCCeBI As List(Of String) = New List(Of String)
        Dim ListaOutrosDocumentos As List(Of String) = New List(Of String)

        ' Identification numbers are space-separated, with the type first. For CC and BI, only the
        ' first eight characters of the second token are kept, to match the eight-character prefix
        ' compared in the query. For example, "CC 123456789 ZZ4" gives '12345678'. Other types use
        ' the whole second token. Single quotes are doubled so each value is a valid SQL literal.
        ' Numbers with fewer than two tokens add no key.
        For Each item As CandidaturaCab In result
            Dim splitted = item.NumeroDeIdentificacao.Split(New [Char]() {" "c})
            If splitted.Length >= 2 Then
                If item.NumeroDeIdentificacao.StartsWith("CC") OrElse item.NumeroDeIdentificacao.StartsWith("BI") Then
                    Dim valor As String = splitted(1).Substring(0, Math.Min(splitted(1).Length, 8))
                    ListaCCeBI.Add("'" & valor.Replace("'", "''") & "'")
                Else
                    ListaOutrosDocumentos.Add("'" & splitted(1).Trim.Replace("'", "''") & "'")
                End If
            End If
        Next

        ' An IN () clause with no values is invalid SQL, so each of the two lists gets the 'TESTE'
        ' literal when empty to keep the query well-formed.
        ListaCCeBI.RemoveAll(Function(x) String.IsNullOrEmpty(x))
        If Not ListaCCeBI.Any Then ListaCCeBI.Add("'TESTE'")

        ListaOutrosDocumentos.RemoveAll(Function(x) String.IsNullOrEmpty(x))
        If Not ListaOutrosDocumentos.Any Then ListaOutrosDocumentos.Add("'TESTE'")

        ' Selects enrolments from the previous school year (central school year minus one) whose
        ' document number matches either list. The first eight characters, aliased OutroDocIdent,
        ' are compared against the CC/BI keys; the whole value, aliased OutroDocIdentX, against
        ' the others. Identity and school tables come from the MCI database by qualified name. The
        ' evaluation join is a left join, so enrolments without an evaluation stay in. Only
        ' situations 1, 6 and 8 are kept, newest enrolment first.
        Dim Dtb As DataTable = Q(BdItem.ENSINOBASICO,
                "select substring(isnull(" & IdentAluno.Columns.OutroDocIdent & ", ''), 1, 8) OutroDocIdent, isnull(" & IdentAluno.Columns.OutroDocIdent & ", '') OutroDocIdentX, " &
                IdentAluno.Columns.NumeroProcesso & ", " &
                EscolasAgrupamento.Columns.CodigoEscolaMISI & ", " &
                Matricula.Columns.CEI & ", " &
                Matricula.Columns.ReduzTurma & ", " &
                Matricula.Columns.EscalaoAbonoFamilia & ", " &
                Matricula.Columns.TransitaExtenso & ", " &
                Matricula.Columns.Fk_Nivel & ", " &
                AvaliacaoMatriculaTurma.Columns.Fk_AvaliacaoMatricula &
                " from " & Tables.Turma & " join " & Tables.Matricula &
                " on " & Turma.Columns.Pk_Turma & " = " & Matricula.Columns.Fk_Turma &
                " left join " & Tables.AvaliacaoMatriculaTurma & " on " & Turma.Columns.Pk_Turma & " = " &
                        AvaliacaoMatriculaTurma.Fk_TurmaColumn.QualifiedName & " and " & AvaliacaoMatriculaTurma.Columns.Fk_Matricula & " = " &
                        Matricula.Columns.Pk_Matricula &
                " join " & BdItem.MCI.GetBdName & ".dbo." & Tables.IdentAluno & " on " & Matricula.Columns.Fk_Aluno & " = " &
                IdentAluno.Columns.Pk_IdentAluno &
                " join " & BdItem.MCI.GetBdName & ".dbo." & Tables.EscolasAgrupamento & " on " & Tables.Turma & "." & Turma.Columns.Fk_Escola & " = " &
                EscolasAgrupamento.Columns.Pk_EscolaAgrupamento &
                " where ((substring(isnull(" & IdentAluno.Columns.OutroDocIdent &
                ", ''), 1, 8) in (" & ListaCCeBI.ToCsv & ")) or (isnull(" & IdentAluno.Columns.OutroDocIdent &
                ", '') in (" & ListaOutrosDocumentos.ToCsv & "))) and " & Turma.Columns.AnoLectivo & " = " & GetAnoLetivoCentral() - 1 & "  and " & Matricula.Columns.Fk_SituacaoDaMatricula &
                " IN (1, 6, 8) order by " & Matricula.Columns.DataMatricula & " desc")


        For Each candidatura In result

            ' Copied before Processo is overwritten with last year's number, because the
            ' comparison further down needs the value the central sent.
            Dim processo As Integer = candidatura.Processo

            ' This is a case-insensitive substring test, so any number containing "ci" anywhere,
            ' not only as a type prefix, skips the lookup entirely.
            If candidatura.NumeroDeIdentificacao.ToLower.Contains("ci") Then

                OcultarProcessoAoNIF(candidatura.NumeroDeIdentificacao)

                Continue For

            End If

            ' When the number has fewer than two tokens, rows stays Nothing and the applicant goes
            ' to the no-match branch below.
            Dim rows As DataRow() = Nothing

            Dim NifSinis As String = ""
            Dim Splitted = candidatura.NumeroDeIdentificacao.Split(New [Char]() {" "c})
            ' As in the key lists above, numbers of two or more tokens are looked up by the second.
            If Splitted.Length >= 2 Then

                If candidatura.NumeroDeIdentificacao.StartsWith("CC") OrElse candidatura.NumeroDeIdentificacao.StartsWith("BI") Then
                    NifSinis = Splitted(1).Substring(0, Math.Min(Splitted(1).Length, 8))
                    ' DataTable.Select takes a filter expression, so the value is quoted with its
                    ' single quotes doubled, as in the SQL. This match is against the truncated
                    ' eight-character column.
                    rows = Dtb.Select(IdentAluno.Columns.OutroDocIdent & " = '" & NifSinis.Replace("'", "''") & "'")
                Else
                    NifSinis = Splitted(1)
                    ' This match is against the full document column selected by the query.
                    rows = Dtb.Select(IdentAluno.Columns.OutroDocIdent & "X = '" & NifSinis.Replace("'", "''") & "'")
                End If

            End If

            ' Applicants with no enrolment found last year go to OcultarProcessoAoNIF and get
            ' neither the automatic validation nor a correction.
            If rows Is Nothing OrElse rows.Length = 0 Then
                OcultarProcessoAoNIF(candidatura.NumeroDeIdentificacao)
                Continue For
            End If

            ' An applicant with a single first-year line at last year's school is validated
            ' automatically on the central service, and locally once the central accepts it. Lines
            ' that are already validated are not sent again.
            If candidatura.LinhasCandidatura.Count = 1 AndAlso candidatura.LinhasCandidatura.FirstOrDefault.AnoCurricular = 1 AndAlso candidatura.CodigoEscolaAnoAnterior = candidatura.LinhasCandidatura.FirstOrDefault.CodigoEscola AndAlso Not candidatura.LinhasCandidatura.FirstOrDefault.Validada Then
                If MarcaCandidatura(candidatura.Id, True) Then candidatura.LinhasCandidatura.ForEach(Sub(x) x.Validada = True)
            End If

            ' Rows are ordered newest enrolment first, so rows.First is the most recent matching
            ' enrolment.
            Dim ProcessoAnoAnterior As Integer = DataRows.Try(rows.First, IdentAluno.Columns.NumeroProcesso)

            candidatura.Processo = ProcessoAnoAnterior

            ' Applicants already corrected keep the copied process number but are not compared or
            ' resent.
            If candidatura.CorrigidaPeloInovarAlunos Then Continue For

            Dim EscolaAnoAnterior As Integer = DataRows.Try(rows.First, EscolasAgrupamento.Columns.CodigoEscolaMISI)
            Dim Nivel As Integer = DataRows.Try(rows.First, Matricula.Columns.Fk_Nivel)
            Dim CEI As Boolean = DataRows.Try(Of Boolean)(rows.First, Matricula.Columns.CEI)
            ' The column is compared with 1, so any other stored value means the class is not
            ' reduced.
            Dim ReduzTurma As Boolean = DataRows.Try(rows.First, Matricula.Columns.ReduzTurma) = 1
            Dim EscalaoAbonoFamilia As Integer = DataRows.Try(rows.First, Matricula.Columns.EscalaoAbonoFamilia)
            ' If this yields 0, as passed in the third argument for the left-joined evaluation,
            ' that value is neither 1 nor 3, so for levels 14 to 16 the student counts as
            ' repeating.
            Dim AvaliacaoMatricula As Integer = DataRows.Try(rows.First, AvaliacaoMatriculaTurma.Columns.Fk_AvaliacaoMatricula, 0)

            Dim Repetente As Boolean = False

            ' For levels 9 to 13, the outcome text decides. After uppercasing, "TRANSITA",
            ' "APROVADO" or "PROGRIDE" means passed; anything else, such as "NÃO TRANSITA", means
            ' repeating. Levels 14 to 16 use the evaluation code, and any other level leaves
            ' Repetente False.
            If Nivel.IsBetween(9, 13) Then
                Repetente = Not DataRows.Try(rows.First, Matricula.Columns.TransitaExtenso).ToUpper.IsIn("TRANSITA", "APROVADO", "PROGRIDE")
            ElseIf Nivel.IsBetween(14, 16) Then
                Repetente = Not AvaliacaoMatricula.IsIn(1, 3)
            End If

            ' Nothing is sent only when school and the original process number both match and CEI,
            ' reduced class, allowance and repeater status all agree. The empty branches fall
            ' through to the correction: a central CEI of False against a local True reaches the
            ' update, while passing every check hits Continue For. A central allowance of 0
            ' against a local 3 counts as a difference, but a non-zero central allowance is never
            ' treated as one.
            If candidatura.CodigoEscolaAnoAnterior = EscolaAnoAnterior AndAlso processo = ProcessoAnoAnterior Then
                If candidatura.NeeCei <> CEI Then
                ElseIf candidatura.EscalaoAbonoFamilia = 0 AndAlso EscalaoAbonoFamilia <> 0 Then
                ElseIf candidatura.NeeReduzTurma <> ReduzTurma Then
                ElseIf Repetente = candidatura.Repetente Then
                    Continue For
                End If
            End If

            candidatura.Processo = ProcessoAnoAnterior
            candidatura.CodigoEscolaAnoAnterior = EscolaAnoAnterior
            ' Set from GetCodAgrupamento() because the matching enrolment came from the local
            ' query.
            candidatura.CodigoAgrupamentoAnoAnterior = GetCodAgrupamento()
            candidatura.Repetente = Repetente
            candidatura.NeeCei = CEI
            candidatura.NeeReduzTurma = ReduzTurma
            ' A local allowance of 0 never clears a value the central already holds.
            If EscalaoAbonoFamilia <> 0 Then candidatura.EscalaoAbonoFamilia = EscalaoAbonoFamilia

            EnviaCorrecaoParaACentral(candidatura)

        Next

        Return result

    End Function

    ''' <summary>
    ''' Copies the reconciled applicant's header fields into a DadosDoCabecalho and sends it to the
    ''' correction endpoint through EnviaCandidaturas. The curricular year sent is the highest among
    ''' the lines; for example, lines for years 5 and 7 send 7. Enumerable.Max throws on an empty
    ''' sequence, so the applicant must have at least one line.
    ''' </summary>
    Private Sub EnviaCorrecaoParaACentral(candidatura As CandidaturaCab)

        Dim model As New DadosDoCabecalho
        model.NumeroDeIdentificacao = candidatura.NumeroDeIdentificacao
        model.AnoLetivo = candidatura.AnoLetivo
        model.CodigoAgrupamento = candidatura.CodigoAgrupamentoAnoAnterior
        model.AnoCurricular = candidatura.LinhasCandidatura.Select(Function(x) x.AnoCurricular).Max
        model.CodigoEscola = candidatura.CodigoEscolaAnoAnterior
        model.CodigoMunicipio = candidatura.CodigoMunicipio
        model.NEECEI = candidatura.NeeCei
        model.ReduzTurma = candidatura.NeeReduzTurma
        model.PaisMenoresEEstudantes = candidatura.PaisEstudantesMenores
        model.Repetente = candidatura.Repetente
        model.Processo = candidatura.Processo
        model.ExcluidaDaSeriacao = candidatura.ExcluidaDaSeriacao
        model.JustificacaoDaExclusao = candidatura.JustificacaoDaExclusao
        model.EscalaoAbonoFamilia = candidatura.EscalaoAbonoFamilia
        model.CodigoAgrupamentoMISIEnvio = GetCodAgrupamento()
        model.EEDelegadoNaoResidente = candidatura.EncarregadoDelegadoNaoResidente
        model.CandidaturaTardia = candidatura.CandidaturaTardia

        EnviaCandidaturas(candidatura.CodigoMunicipio, candidatura.AnoLetivo, candidatura.CodigoAgrupamentoMISIEnvio, model,
                          "/api/candidaturas/CorrigeDadosCandidaturaInovarAlunos", "")

    End Sub

    ''' <summary>
    ''' Fetches one application by id, which is passed as a header rather than in the path. An
    ''' unconfigured central or an empty response yields a new, empty CandidaturaCab instead of
    ''' Nothing. School and year names are filled but course names are not. The one-item array lets
    ''' the list overloads be reused.
    ''' </summary>
    Public Function getCandidaturaByID(id As Integer) As CandidaturaCab
        If CentralNaoConfigurada() Then Return New CandidaturaCab

        Dim client = New RestClient($"{GetUrlCentral()}/api/candidaturas/GetByID")
        Dim request = New RestRequest(Method.GET)
        request.AddCentralHeaders()
        request.AddHeader("id", id)

        Dim result = client.Execute(Of CandidaturaCab)(request).Data
        If result Is Nothing Then Return New CandidaturaCab

        PreencherNomeEscola(New CandidaturaCab() {result}.ToList)
        PreencherNomeAnoCurricular(New CandidaturaCab() {result}.ToList)

        Return result
    End Function
    'Remoção das novas areas de influencia

    Public Function SetAreaDeInfluenciaResidenciaEERemoveInfluenciaDoAgrupamento(codigoEscolaParaArea As Integer, idAno As Integer, codigoAgrupamento As Integer, ByRef candidatura As CandidaturaCab) As Boolean
        ' Moves the guardian-residence catchment area within one school group. Every other school
        ' of that group and year marked 1 is cleared on the central first, and
        ' codigoEscolaParaArea is set only if all removals succeed. Removals continue after a
        ' failure, so some may already be cleared when False is returned.
        Dim candidaturas As List(Of Integer) = candidatura.LinhasCandidatura.Where(Function(x) x.CodigoAgrupamento = codigoAgrupamento AndAlso x.CodigoEscola <> codigoEscolaParaArea AndAlso x.AnoCurricular = idAno AndAlso x.SitInfluenciaMoradaResidenciaEncEduc = 1).Select(Function(c) c.CodigoEscola).ToList
        Dim result As Boolean = True
        For Each candi As Integer In candidaturas
            If Not RemoveAreaInfluenciaEReclamacaoResidenciaEE(candi, idAno, candidatura) Then
                result = False
            End If
        Next
        If result = False Then
            Return False
        End If
        Return SetAreaInfluenciaResidenciaEE(codigoEscolaParaArea, idAno, candidatura)
    End Function

    Public Function SetAreaDeInfluenciaTrabalhoEERemoveInfluenciaDoAgrupamento(codigoEscolaParaArea As Integer, idAno As Integer, codigoAgrupamento As Integer, ByRef candidatura As CandidaturaCab) As Boolean
        ' Follows the same pattern for the guardian's workplace area, using the workplace status
        ' field and its removal endpoint.
        Dim candidaturas As List(Of Integer) = candidatura.LinhasCandidatura.Where(Function(x) x.CodigoAgrupamento = codigoAgrupamento AndAlso x.CodigoEscola <> codigoEscolaParaArea AndAlso x.AnoCurricular = idAno AndAlso x.SitInfluenciaMoradaTrabalhoEncEduc = 1).Select(Function(c) c.CodigoEscola).ToList
        Dim result As Boolean = True
        For Each candi As Integer In candidaturas
            If Not RemoveAreaInfluenciaResidenciaEReclamacaoTrabalhoEE(candi, idAno, candidatura) Then
                result = False
            End If
        Next
        If result = False Then
            Return False
        End If
        Return SetAreaInfluenciaTrabalhoEE(codigoEscolaParaArea, idAno, candidatura)
    End Function

    Public Function SetAreaDeInfluenciaResidenciaAlunoRemoveInfluenciaDoAgrupamento(codigoEscolaParaArea As Integer, idAno As Integer, codigoAgrupamento As Integer, ByRef candidatura As CandidaturaCab) As Boolean
        ' Follows the same pattern for the student's residence. After successful removals, it also
        ' resets, only in memory, the student-residence status of every other line of the group
        ' still at 1, whatever its year, because the removal loop only covers idAno.
        Dim candidaturas As List(Of Integer) = candidatura.LinhasCandidatura.Where(Function(x) x.CodigoAgrupamento = codigoAgrupamento AndAlso x.CodigoEscola <> codigoEscolaParaArea AndAlso x.AnoCurricular = idAno AndAlso x.SitInfluenciaMoradaAluno = 1).Select(Function(c) c.CodigoEscola).ToList
        Dim result As Boolean = True
        Dim linhasComInfluencia As List(Of CandidaturaLinha)


        For Each candi As Integer In candidaturas
            If Not RemoveAreaInfluenciaResidenciaEReclamacaoAluno(candi, idAno, candidatura) Then
                result = False
            End If
        Next
        If result = False Then
            Return False
        End If
        linhasComInfluencia = candidatura.LinhasCandidatura.Where(Function(x) x.CodigoAgrupamento = codigoAgrupamento AndAlso x.CodigoEscola <> codigoEscolaParaArea AndAlso x.SitInfluenciaMoradaAluno = 1).ToList
        For Each linha As CandidaturaLinha In linhasComInfluencia
            linha.SitInfluenciaMoradaAluno = 0
        Next
        Return SetAreaInfluenciaResidenciaAluno(codigoEscolaParaArea, idAno, candidatura)
    End Function


    'Novas areas de influencia 
    Public Function SetAreaInfluenciaResidenciaEE(codigoEscola As Integer, idAno As Integer, candidatura As CandidaturaCab) As Boolean
        ' The level comes from idAno through ConverteAnosEmNivel. On success, every line for that
        ' school is marked 1 in memory, so the object changes only when the central accepts the
        ' request.
        Dim NivelAno As Integer = ConverteAnosEmNivel(idAno)
        Dim url As String = $"/api/areasinfluencia/SetAreaInfluenciaResidenciaEE"
        Dim result As Boolean = EnviaPedidoAreaInfluencia(url, codigoEscola, candidatura.NumeroDeIdentificacao, candidatura.AnoLetivo, idAno, NivelAno)
        If result Then
            candidatura.LinhasCandidatura.ForEach(Sub(x) If x.CodigoEscola = codigoEscola Then x.SitInfluenciaMoradaResidenciaEncEduc = 1)
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SetAreaInfluenciaTrabalhoEE(codigoEscola As Integer, idAno As Integer, ByRef candidatura As CandidaturaCab) As Boolean
        ' Unlike the residence setters, the year and level come from the first line for
        ' codigoEscola, not from idAno. FirstOrDefault returns Nothing when no line has that
        ' school, so such a line must exist or this throws.
        Dim anoCurricular As Integer = candidatura.LinhasCandidatura.FirstOrDefault(Function(x) x.CodigoEscola = codigoEscola).AnoCurricular
        Dim NivelAno As Integer = ConverteAnosEmNivel(anoCurricular)
        Dim url As String = $"/api/areasinfluencia/SetAreaInfluenciaTrabalhoEE"
        Dim result As Boolean = EnviaPedidoAreaInfluencia(url, codigoEscola, candidatura.NumeroDeIdentificacao, candidatura.AnoLetivo, anoCurricular, NivelAno)
        If result Then
            candidatura.LinhasCandidatura.ForEach(Sub(x) If x.CodigoEscola = codigoEscola Then x.SitInfluenciaMoradaTrabalhoEncEduc = 1)
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SetAreaInfluenciaResidenciaAluno(codigoEscola As Integer, idAno As Integer, ByRef candidatura As CandidaturaCab) As Boolean
        ' Works like the guardian-residence setter, but updates the student's residence status.
        Dim NivelAno As Integer = ConverteAnosEmNivel(idAno)
        Dim url As String = $"/api/areasinfluencia/SetAreaInfluenciaResidenciaAluno"
        Dim result As Boolean = EnviaPedidoAreaInfluencia(url, codigoEscola, candidatura.NumeroDeIdentificacao, candidatura.AnoLetivo, idAno, NivelAno)
        If result Then
            candidatura.LinhasCandidatura.ForEach(Sub(x) If x.CodigoEscola = codigoEscola Then x.SitInfluenciaMoradaAluno = 1)
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ReclamaAreaInfluenciaResidenciaEE(codigoEscola As Integer, idAno As Integer, ByRef candidatura As CandidaturaCab) As Boolean
        ' Claims send no level, so EnviaPedidoAreaInfluencia's default of 0 goes in the nivel
        ' header. On success, the school's lines get status 2, the value this class uses for a
        ' claim.
        Dim url As String = $"/api/areasinfluencia/SetReclamacaoResidenciaEE"
        Dim result As Boolean = EnviaPedidoAreaInfluencia(url, codigoEscola, candidatura.NumeroDeIdentificacao, candidatura.AnoLetivo, idAno)
        If result Then
            candidatura.LinhasCandidatura.ForEach(Sub(x) If x.CodigoEscola = codigoEscola Then x.SitInfluenciaMoradaResidenciaEncEduc = 2)
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ReclamaAreaInfluenciaTrabalhoEE(codigoEscola As Integer, idAno As Integer, ByRef candidatura As CandidaturaCab) As Boolean
        ' Same claim flow as above, applied to the guardian's workplace status.
        Dim url As String = $"/api/areasinfluencia/SetReclamacaoTrabalhoEE"
        Dim result As Boolean = EnviaPedidoAreaInfluencia(url, codigoEscola, candidatura.NumeroDeIdentificacao, candidatura.AnoLetivo, idAno)
        If result Then
            candidatura.LinhasCandidatura.ForEach(Sub(x) If x.CodigoEscola = codigoEscola Then x.SitInfluenciaMoradaTrabalhoEncEduc = 2)
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ReclamaAreaInfluenciaResidenciaAluno(codigoEscola As Integer, idAno As Integer, ByRef candidatura As CandidaturaCab) As Boolean
        ' Same claim flow as above, applied to the student's residence status.
        Dim url As String = $"/api/areasinfluencia/SetReclamacaoResidenciaAluno"
        Dim result As Boolean = EnviaPedidoAreaInfluencia(url, codigoEscola, candidatura.NumeroDeIdentificacao, candidatura.AnoLetivo, idAno)
        If result Then
            candidatura.LinhasCandidatura.ForEach(Sub(x) If x.CodigoEscola = codigoEscola Then x.SitInfluenciaMoradaAluno = 2)
            Return True
        Else
            Return False
        End If
    End Function

    Public Function RemoveAreaInfluenciaResidenciaEReclamacaoAluno(codigoEscola As Integer, idAno As Integer, ByRef candidatura As CandidaturaCab) As Boolean
        ' Removal endpoints live under /api/reclamacao and, on success, reset the status to 0 on
        ' the school's lines. The group-level setters rely on this to clear other schools before
        ' setting one.
        Dim url As String = $"/api/reclamacao/RemoveAreaInfluenciaEReclamacaoResidenciaAluno"
        Dim result As Boolean = EnviaPedidoAreaInfluencia(url, codigoEscola, candidatura.NumeroDeIdentificacao, candidatura.AnoLetivo, idAno)
        If result Then
            candidatura.LinhasCandidatura.ForEach(Sub(x) If x.CodigoEscola = codigoEscola Then x.SitInfluenciaMoradaAluno = 0)
            Return True
        Else
            Return False
        End If
    End Function

    Public Function RemoveAreaInfluenciaEReclamacaoResidenciaEE(codigoEscola As Integer, idAno As Integer, ByRef candidatura As CandidaturaCab) As Boolean
        ' Guardian-residence counterpart of the removal above. It is used by the
        ' guardian-residence group setter.
        Dim url As String = $"/api/reclamacao/RemoveAreaInfluenciaEReclamacaoResidenciaEE"
        Dim result As Boolean = EnviaPedidoAreaInfluencia(url, codigoEscola, candidatura.NumeroDeIdentificacao, candidatura.AnoLetivo, idAno)
        If result Then
            candidatura.LinhasCandidatura.ForEach(Sub(x) If x.CodigoEscola = codigoEscola Then x.SitInfluenciaMoradaResidenciaEncEduc = 0)
            Return True
        Else
            Return False
        End If
    End Function

    Public Function RemoveAreaInfluenciaResidenciaEReclamacaoTrabalhoEE(codigoEscola As Integer, idAno As Integer, ByRef candidatura As CandidaturaCab) As Boolean
        ' Clears the workplace status field despite its name. It is used by the workplace group
        ' setter.
        Dim url As String = $"/api/reclamacao/RemoveAreaInfluenciaEReclamacaoTrabalhoEE"
        Dim result As Boolean = EnviaPedidoAreaInfluencia(url, codigoEscola, candidatura.NumeroDeIdentificacao, candidatura.AnoLetivo, idAno)
        If result Then
            candidatura.LinhasCandidatura.ForEach(Sub(x) If x.CodigoEscola = codigoEscola Then x.SitInfluenciaMoradaTrabalhoEncEduc = 0)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Ids below 1 are rejected locally without any request. Id and state go as headers on a POST.
    ''' getCandidaturas calls this with True and marks lines validated only when it returns True.
    ''' </summary>
    Public Function MarcaCandidatura(ByVal id As Integer, ByVal estado As Boolean) As Boolean
        If id < 1 Then Return False

        Dim request As New RestRequest(Method.POST)
        request.AddCentralHeaders()
        request.AddHeader("id", id.ToString)
        request.AddHeader("estado", estado.ToString)

        Return ComunicaComCentral(request, "/api/candidaturas/ValidaCandidatura")

    End Function

    ''' <summary>
    ''' Uses the same header scheme as MarcaCandidatura but is sent as GET, with the placed flag as
    ''' text.
    ''' </summary>
    Public Function MarcaColocacao(ByVal id As Integer, ByVal colocado As Boolean) As Boolean
        If id < 1 Then Return False

        Dim request As New RestRequest(Method.GET)
        request.AddCentralHeaders()
        request.AddHeader("id", id.ToString)
        request.AddHeader("colocado", colocado.ToString)

        Return ComunicaComCentral(request, "/api/candidaturas/MarcaColucacaoNaLinha")

    End Function

    ''' <summary>
    ''' Looks up the course tuple whose Item1 equals the code and returns its Item2, or an empty
    ''' string when no code matches.
    ''' </summary>
    Private Function GetNomeCurso(codigoCurso As Integer)
        Dim c = InovarSisoDal.CentralCandidaturas.Listas.Cursos().Where(Function(t) t.Item1 = codigoCurso)
        If c IsNot Nothing AndAlso c.Count > 0 Then
            Return c.First().Item2
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Does the same lookup as GetNomeCurso, over the curricular-year tuple list.
    ''' </summary>
    Private Function GetNomeAnoCurricular(codigoAno As Integer)
        Dim c = InovarSisoDal.CentralCandidaturas.Listas.AnosCurricularesV2().Where(Function(t) t.Item1 = codigoAno)
        If c IsNot Nothing AndAlso c.Count > 0 Then
            Return c.First().Item2
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' One DaEscolas call covers the distinct school codes of all lines. A code with no match gets
    ''' "Escola " followed by the code, for example "Escola 400".
    ''' </summary>
    Private Sub PreencherNomeEscola(ByRef candidaturas As List(Of CandidaturaCab))

        Dim codigosEscola As List(Of Int32) = candidaturas.SelectMany(Function(x) x.LinhasCandidatura).Select(Function(x) x.CodigoEscola).Distinct.ToList
        Dim escolas As List(Of DALMISI.Escolas_Misi) = DaEscolas(codigosEscola)

        For Each cand As CandidaturaCab In candidaturas
            For Each linha As CandidaturaLinha In cand.LinhasCandidatura
                linha.NomeEscola = escolas.Where(Function(x) x.Cod_Escola = linha.CodigoEscola).DefaultIfEmpty(New Escolas_Misi With {.Cod_Escola = linha.CodigoEscola, .Nome = "Escola " & linha.CodigoEscola}).FirstOrDefault.Nome
            Next
        Next

    End Sub

    ''' <summary>
    ''' In this single-applicant variant, codes are not deduplicated, and an unmatched code takes
    ''' the Nome of a new Escolas_Misi instead of the "Escola n" text.
    ''' </summary>
    Private Sub PreencherNomeEscola(ByRef candidatura As CandidaturaCab)

        Dim codigosEscola As List(Of Int32) = candidatura.LinhasCandidatura.Select(Function(x) x.CodigoEscola).ToList
        Dim escolas As List(Of DALMISI.Escolas_Misi) = DaEscolas(codigosEscola)

        For Each linha As CandidaturaLinha In candidatura.LinhasCandidatura
            linha.NomeEscola = escolas.Where(Function(x) x.Cod_Escola = linha.CodigoEscola).DefaultIfEmpty(New Escolas_Misi).FirstOrDefault.Nome
        Next

    End Sub

    ''' <summary>
    ''' Only blank course names are filled, so names that arrive already set are kept.
    ''' </summary>
    Private Sub PreencherNomeCurso(ByRef candidaturas As List(Of CandidaturaCab))
        For Each cand In candidaturas
            For Each linha In cand.LinhasCandidatura
                If Not String.IsNullOrEmpty(linha.NomeCurso) Then
                    Continue For
                Else
                    With linha
                        .NomeCurso = GetNomeCurso(.CodigoCurso)
                    End With
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Always overwrites the year description with the looked-up name, or with an empty string when
    ''' the code is unknown.
    ''' </summary>
    Private Sub PreencherNomeAnoCurricular(ByRef candidaturas As List(Of CandidaturaCab))
        For Each cand In candidaturas
            For Each linha In cand.LinhasCandidatura
                linha.AnoDescricao = GetNomeAnoCurricular(linha.AnoCurricular)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Every catchment-area and claim call goes through here. All parameters travel as request
    ''' headers, together with the session user name. The result is whatever ComunicaComCentral
    ''' reports for the given path.
    ''' </summary>
    Private Function EnviaPedidoAreaInfluencia(URl As String, codigoEscola As Integer, NumeroDeIdentificacao As String, AnoLetivo As Integer, anoCurricular As Integer, Optional nivel As Integer = 0) As Boolean
        Dim request As New RestRequest(Method.GET)
        request.AddCentralHeaders()
        request.AddHeader("CodigoEscola", codigoEscola.ToString())
        request.AddHeader("NumeroDeIdentificacao", NumeroDeIdentificacao.ToString())
        request.AddHeader("AnoLetivo", AnoLetivo.ToString())
        request.AddHeader("AnoCurricular", anoCurricular.ToString())
        request.AddHeader("nivel", nivel.ToString())
        request.AddHeader("loginInovar", SessionHelper.Username)
        Return ComunicaComCentral(request, URl)

    End Function

    ''' <summary>
    ''' Maps a curricular year to a level band: 1–4 gives 1, 5–8 gives 2, 9–10 gives 3, 11–13 gives
    ''' 4 and 14–16 gives 5; for example, year 6 gives 2. Anything else, including 0, gives 0, the
    ''' same value claims send by default.
    ''' </summary>
    Private Function ConverteAnosEmNivel(ano As Integer) As Integer
        If ano.IsBetween(1, 4) Then
            Return 1
        ElseIf ano.IsBetween(5, 8) Then
            Return 2
        ElseIf ano.IsBetween(9, 10) Then
            Return 3
        ElseIf ano.IsBetween(11, 13) Then
            Return 4
        ElseIf ano.IsBetween(14, 16) Then
            Return 5
        Else
            Return 0
        End If
    End Function

    Private Sub AtribuirNumeroProcesso(ByRef candidaturasDaCentral As List(Of CandidaturaCab))
        Dim identificadores As List(Of String) = candidaturasDaCentral.Where(Function(x) x.ImportadaDoPortal AndAlso x.CodigoAgrupamentoMISIEnvio <> GetCodAgrupamento()).Select(Function(v) v.NumeroDeIdentificacao).ToList
    End Sub

    ''' <summary>
    ''' Builds the exclusion-reason choices: a "&lt;Justificação&gt;" prompt first, then three
    ''' reasons that depend on continuacao, then two shared ones, so six entries either way. The
    ''' duplicate-application text appears in both branches.
    ''' </summary>
    Public Shared Function GetListaDeJustificacoesExclusao(continuacao As Boolean) As List(Of String)
        Dim lista As New List(Of String)
        lista.Add("<Justificação>")
        If continuacao Then
            lista.Add("Candidatura duplicada (várias para o mesmo candidato/aluno)")
            lista.Add("Impossibilidade de confirmar o pedido de matrícula/renovação")
            lista.Add("Aluno aceite em escola fora do município")
        Else
            lista.Add("Candidatura a ano de escolaridade inválido (por reprovação ou outro motivo)")
            lista.Add("Candidatura criada por engano")
            lista.Add("Candidatura duplicada (várias para o mesmo candidato/aluno)")
        End If
        lista.Add("Aluno aceite em escola do ensino particular ou cooperativo do município")
        lista.Add("Aluno excluído do acesso ao ensino regular por maioridade")
        Return lista
    End Function

    Public Shared Function GetTextoAdiamento() As String
        Return "Adiamento de ingresso aceite."
    End Function

    ''' <summary>
    ''' The comparison is exact and case-sensitive, so a justification counts as a postponement only
    ''' if it is stored with exactly GetTextoAdiamento's text, final full stop included.
    ''' </summary>
    Public Shared Function VerificaSeAdiamento(justificacao As String) As Boolean
        Return justificacao = GetTextoAdiamento()
    End Function

    ''' <summary>
    ''' Sends the allowance level for a portal id as path segments. There is no configuration check
    ''' and the response is not inspected, so the caller gets no indication of the result.
    ''' </summary>
    Public Shared Sub UpdateAbono(idPortal As String, abono As Integer)
        Dim url As String = GetUrlCentral() & String.Format("/api/candidaturas/UpdateEscalao/{0}/{1}", idPortal, abono)

        Dim client As New RestClient(url)
        Dim request = New RestRequest(Method.GET)
        request.AddCentralHeaders()

        client.Execute(request)
    End Sub

End Class
