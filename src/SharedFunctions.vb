' Holds process-wide shared state for talking to a central enrolment service. The service URL,
' key, municipality, grouping and school year are read lazily from the school record. They are
' cached after the first full read, and ForceRefresh reloads them. A request helper sends calls to
' that service and turns the HTTP status into a yes/no answer. Separately, it builds lists of
' students enrolled in the previous school year, chosen by level.
Imports InovarDal.DALENSINOBASICO
Imports System.Configuration
Imports System.Net
Imports RestSharp

Public Class SharedFunctions
    ''' <summary>
    ''' Filled only by TryFillSharedInfo. Every getter below checks JaPreencheuDados and loads these
    ''' values first when they are not yet cached.
    ''' </summary>
    Private Shared UrlCentral, ApiKeyCentral As String, CodMunicipio, CodAgrupamento, AnoLetivoCentral As Integer, NomeMunicipio As String
    Private Shared JaPreencheuDados As Boolean

    ''' <summary>
    ''' One list shared by every caller for the life of the process. OcultarProcessoAoNIF keeps it
    ''' free of duplicates.
    ''' </summary>
    Private Shared NIFsAOcultarProcesso As New List(Of String)

    Public Shared Function ListaAgrupamentos() As List(Of Integer)
        ' A new list is built on each call, so a caller that changes the result does not affect
        ' later calls.
        Return (New Integer() {121617, 170161, 170264, 170677, 170689, 170690, 170707, 170719, 170732, 170744, 170756, 170768,
                               171232, 171244, 171451, 171463, 171475, 171487, 171669, 171803, 171815, 171827, 171979, 171980,
                               172110, 172182, 172250, 172261, 172273, 172303, 172376, 172431, 172443, 402606, 1105158, 170173,
                               170215, 170227, 170926, 170938, 170940, 170951, 171839, 172194, 172200, 172212, 172327, 172406,
                               401602, 401729}).ToList()
    End Function

    Public Shared Sub OcultarProcessoAoNIF(nif As String)
        If Not NIFsAOcultarProcesso.Contains(nif) Then
            NIFsAOcultarProcesso.Add(nif)
        End If
    End Sub

    Public Shared Function ProcessoOculto(nif As String) As Boolean
        Return NIFsAOcultarProcesso.Contains(nif)
    End Function

    Public Shared Function CentralNaoConfigurada() As Boolean
        ' When the school has no central endpoint, the flag stays False, so each call reads the
        ' school record again.
        If JaPreencheuDados Then
            Return String.IsNullOrWhiteSpace(UrlCentral)
        Else
            TryFillSharedInfo()
            Return String.IsNullOrWhiteSpace(UrlCentral)
        End If
    End Function

    Public Shared Function GetUrlCentral() As String
        If JaPreencheuDados Then
            Return UrlCentral
        Else
            TryFillSharedInfo()
            Return UrlCentral
        End If
    End Function

    Public Shared Function GetApiKeyCentral() As String
        If JaPreencheuDados Then
            Return ApiKeyCentral
        Else
            TryFillSharedInfo()
            Return ApiKeyCentral
        End If
    End Function

    Public Shared Function GetCodMunicipio() As Integer
        If JaPreencheuDados Then
            Return CodMunicipio
        Else
            TryFillSharedInfo()
            Return CodMunicipio
        End If
    End Function

    Public Shared Function GetNomeMunicipio() As String
        If JaPreencheuDados Then
            Return NomeMunicipio
        Else
            TryFillSharedInfo()
            Return NomeMunicipio
        End If
    End Function

    Public Shared Function GetCodAgrupamento() As Integer
        If JaPreencheuDados Then
            Return CodAgrupamento
        Else
            TryFillSharedInfo()
            Return CodAgrupamento
        End If
    End Function

    Public Shared Function GetAnoLetivoCentral() As Integer
        If JaPreencheuDados Then
            Return AnoLetivoCentral
        Else
            TryFillSharedInfo()
            Return AnoLetivoCentral
        End If
    End Function

    Public Shared Sub ForceRefresh()
        TryFillSharedInfo()
    End Sub

    Private Shared Sub TryFillSharedInfo()
        ' Clearing the flag first means that an early exit leaves the cache marked as not loaded,
        ' so the next getter tries again.
        JaPreencheuDados = False

        Dim escola = (New InovarServices.GLOBAL_.EscolaService).Get_DadosEscola(1)
        If String.IsNullOrEmpty(escola.EndpointCentralMatriculas) Then
            Exit Sub
        End If
        ' Dropping trailing slashes lets ComunicaComCentral append paths that start with "/"
        ' without doubling the slash: "host/" plus "/api/x" gives "host/api/x".
        UrlCentral = escola.EndpointCentralMatriculas.TrimEnd("/"c)
        ApiKeyCentral = escola.AppKey

        ' If TryParse fails, it writes 0, so a non-numeric code becomes 0 rather than raising an
        ' error.
        Integer.TryParse(escola.CodigoMunicipio, CodMunicipio)
        Integer.TryParse(escola.CodigoEscola, CodAgrupamento)
        AnoLetivoCentral = GetAnoLetivo()

        ' The municipality name is loaded using the parsed code, so it depends on the TryParse
        ' above having run first.
        Dim municipio As New InovarDal.DALMISI.Concelhos_Misi(InovarDal.DALMISI.Concelhos_Misi.Columns.IDWinga, CodMunicipio)
        NomeMunicipio = municipio.Concelho
        ' The flag is set only after every field has been assigned.
        JaPreencheuDados = True
    End Sub

    Private Shared Function GetAnoLetivo() As Integer
        Try
            ' The "forcarAnoCentral" app setting overrides the year when it is numeric. Otherwise,
            ' or if reading it throws, the current calendar year is used.
            Dim AnoForcado = ConfigurationManager.AppSettings("forcarAnoCentral")

            If Not String.IsNullOrEmpty(AnoForcado) AndAlso IsNumeric(AnoForcado) Then
                Return CType(AnoForcado, Integer)
            End If
        Catch ex As Exception

        End Try

        Return Now.Year
    End Function

    Public Shared Function AcceptAllCertifications(sender As Object, certification As System.Security.Cryptography.X509Certificates.X509Certificate, chain As System.Security.Cryptography.X509Certificates.X509Chain, sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function


    Public Shared Function CentralPermiteEdicao(anoCurricular As Integer) As Boolean

        ' A curricular year below 1 returns False without contacting the service.
        If anoCurricular < 1 Then
            Return False
        End If

        Dim request As New RestSharp.RestRequest(RestSharp.Method.GET)
        request.AddCentralHeaders()
        ' The school year and curricular year travel as request headers, not as query parameters.
        request.AddHeader("AnoLetivo", GetAnoLetivoCentral().ToString())
        request.AddHeader("AnoCurricular", anoCurricular.ToString())


        Return ComunicaComCentral(request, "/api/candidaturas/EdicaoCandidaturas")


    End Function

    Public Shared Function CentralPermiteEnvio(anoCurricular As Integer) As Boolean

        If anoCurricular < 1 Then
            Return False
        End If

        Dim request As New RestSharp.RestRequest(RestSharp.Method.GET)
        request.AddCentralHeaders()
        request.AddHeader("AnoLetivo", GetAnoLetivoCentral().ToString())
        request.AddHeader("AnoCurricular", anoCurricular.ToString())


        Return ComunicaComCentral(request, "/api/candidaturas/EnvioDeCandidaturas")

    End Function

    Public Shared Function ComunicaComCentral(restRequest As RestSharp.RestRequest, urlEndPoint As String) As Boolean
        ' An unconfigured central means False, with no request sent.
        If CentralNaoConfigurada() Then
            Return False
        End If

        Dim response As IRestResponse
        Dim restClient As New RestSharp.RestClient(GetUrlCentral() + urlEndPoint)
        response = restClient.Execute(restRequest)

        'Se correu mal ou se quer parar, é retornado um "BadRequest" swagger, isto torna fácil de explicar ao user.
        If response.StatusCode = HttpStatusCode.BadRequest Then
            Return False
        End If

        If response.StatusCode = HttpStatusCode.NotFound Then
            Return False
        End If

        ' Only 400 and 404 count as a refusal; every other status code gives True.
        Return True
    End Function


    ''' <summary>
    ''' Returns enrolments from the school year before the central's year. Situation 3 is always
    ''' excluded. Which levels and pass states are included depends on idAno.
    ''' </summary>
    Public Shared Function DTAlunosDoNivel(idAno As Integer) As DataTable
        Dim dt As New DataTable, sqlt As String

        Select Case idAno
            Case 14, 15, 16 ' 9º, 10º, 11º e 12º segundo antigo sistema de avaliação 


                ' The same base SELECT of student, year, class name and school is rebuilt in each
                ' branch, joining enrolments to their class.
                sqlt = DB.Select(Matricula.Columns.Fk_Aluno,
                                 Turma.Columns.Fk_Ano,
                                 Turma.Columns.Designacao,
                                 Turma.Columns.Fk_Escola).From(Turma.Schema).InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).BuildSqlStatement()

                sqlt &= " left join " & Tables.AvaliacaoMatriculaTurma & " on " & Turma.Pk_TurmaColumn.QualifiedName & " = " & AvaliacaoMatriculaTurma.Fk_TurmaColumn.QualifiedName & " and " & Matricula.Pk_MatriculaColumn.QualifiedName & " = " & AvaliacaoMatriculaTurma.Fk_MatriculaColumn.QualifiedName

                ' Because & binds more loosely than -, the year is subtracted before the text is
                ' joined. With a central year of 2025, the filter becomes AnoLectivo = 2024. For
                ' idAno 15, levels 15 and 14 are included.
                Dim sql = sqlt & " Where " & Matricula.Columns.Fk_SituacaoDaMatricula & " <> 3  And " & Matricula.Columns.Fk_Nivel & " in (" & idAno & ", " & (idAno - 1) & ") And " & Turma.Columns.AnoLectivo & " = " & GetAnoLetivoCentral() - 1
                dt = InovarMais.Core.SQL.Q(InovarMais.Core.Shared.BdItem.BDEnsinoBasico, sql)

            Case 5 'pre-primario

                sqlt = DB.Select(Matricula.Columns.Fk_Aluno,
                                 Turma.Columns.Fk_Ano,
                                 Turma.Columns.Designacao,
                                 Turma.Columns.Fk_Escola).From(Turma.Schema).InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).BuildSqlStatement()

                ' Pre-primary takes every level below 5, plus level 5 enrolments that did not
                ' pass.
                Dim sql = sqlt & " Where " & Matricula.Columns.Fk_SituacaoDaMatricula & " <> 3  And " & Matricula.Columns.Fk_Nivel & " < " & idAno & " And " & Turma.Columns.AnoLectivo & " = " & GetAnoLetivoCentral() - 1
                dt = InovarMais.Core.SQL.Q(InovarMais.Core.Shared.BdItem.BDEnsinoBasico, sql)

                sql = sqlt & " Where " & Matricula.Columns.Fk_SituacaoDaMatricula & " <> 3  And " & Matricula.Columns.Fk_Nivel & " = " & idAno & " And " & Turma.Columns.AnoLectivo & " = " & (GetAnoLetivoCentral() - 1) & " AND UPPER(" & Matricula.Columns.TransitaExtenso & ") NOT IN ('TRANSITA', 'APROVADO', 'CONCLUIU')"
                ' Merge on a table with no primary key appends the second query's rows to the
                ' first.
                dt.Merge(InovarMais.Core.SQL.Q(InovarMais.Core.Shared.BdItem.BDEnsinoBasico, sql))

            Case 1, 2, 3, 4 'ciclos

                sqlt = DB.Select(Matricula.Columns.Fk_Aluno,
                                 Turma.Columns.Fk_Ano,
                                 Turma.Columns.Designacao,
                                 Turma.Columns.Fk_Escola).From(Turma.Schema).InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).BuildSqlStatement()

                ' Whatever idAno is in 1 to 4, the result covers levels 1 to 4 together, and
                ' situation 2 is also excluded here.
                Dim sql = sqlt & " Where " & Matricula.Columns.Fk_SituacaoDaMatricula & " not in (3, 2)  And " & Matricula.Columns.Fk_Nivel & " IN (1, 2, 3, 4)  And " & Turma.Columns.AnoLectivo & " = " & GetAnoLetivoCentral() - 1
                dt = InovarMais.Core.SQL.Q(InovarMais.Core.Shared.BdItem.BDEnsinoBasico, sql)

            Case Else

                sqlt = DB.Select(Matricula.Columns.Fk_Aluno,
                                 Turma.Columns.Fk_Ano,
                                 Turma.Columns.Designacao,
                                 Turma.Columns.Fk_Escola).From(Turma.Schema).InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).BuildSqlStatement()

                ' Other levels combine students who passed the level below with those who did not
                ' pass this level. For idAno 7, that is level 6 students marked TRANSITA, APROVADO
                ' or CONCLUIU plus level 7 students with none of those marks.
                Dim sql = sqlt & " Where " & Matricula.Columns.Fk_SituacaoDaMatricula & " <> 3  And " & Matricula.Columns.Fk_Nivel & " = " & (idAno - 1) & " And " & Turma.Columns.AnoLectivo & " = " & GetAnoLetivoCentral() - 1 & " AND UPPER(" & Matricula.Columns.TransitaExtenso & ") IN ('TRANSITA', 'APROVADO', 'CONCLUIU')"
                dt = InovarMais.Core.SQL.Q(InovarMais.Core.Shared.BdItem.BDEnsinoBasico, sql)

                ' Under SQL rules, a NULL TransitaExtenso matches neither IN nor NOT IN, so such
                ' enrolments appear in neither query.
                sql = sqlt & " Where " & Matricula.Columns.Fk_SituacaoDaMatricula & " <> 3  And " & Matricula.Columns.Fk_Nivel & " = " & idAno & " And " & Turma.Columns.AnoLectivo & " = " & (GetAnoLetivoCentral() - 1) & " AND UPPER(" & Matricula.Columns.TransitaExtenso & ") NOT IN ('TRANSITA', 'APROVADO', 'CONCLUIU')"
                dt.Merge(InovarMais.Core.SQL.Q(InovarMais.Core.Shared.BdItem.BDEnsinoBasico, sql))
        End Select

        Return dt
    End Function
End Class
