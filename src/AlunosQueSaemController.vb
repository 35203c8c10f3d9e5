' Finds students enrolled in a given curricular year whose identity documents or process numbers
' appear in the central applications service. It reports each one with their school, class and
' matching application. GetAlunosQueSaem loads the year's enrolment rows and reads identity data
' for those students. It then posts prefixed document numbers to the central API and matches the
' returned applications back, either through CheckId or, for entries starting with "CI", through
' the process number. The enrolment DataTable is read twice: first for student ids, then filtered
' down to the matched students to build the result rows.
Imports System.Data.SqlClient
Imports Gizmox.WebGUI.Forms
Imports InovarDAL
Imports InovarSisoDAL.CentralCandidaturas
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Extensions.Collections
Imports InovarServices
Imports RestSharp
Imports ServiceStack.Text
Imports SubSonic

Public Class AlunosQueSaemController

    ''' <summary>
    ''' Row shape for the identity query below, whose column aliases match these property names.
    ''' OutroDocIdent holds at most the first 8 characters of the document and OutroDocIdentX the
    ''' whole value; both are empty when the column is null.
    ''' </summary>
    Public Class Identificacao
        Public Property Pk_IdentAluno As Integer
        Public Property NumeroProcesso As Integer
        Public Property NFiscal As Integer
        Public Property Nome As String

        Public Property Id_TipoDocIdent As Integer
        Public Property OutroDocIdent As String
        Public Property OutroDocIdentX As String
    End Class

    Public Class AlunoQueSai
        Public Property processo As Integer
        Public Property nome As String
        Public Property escola As String
        Public Property turma As String
        Public Property nif As String

        ''' <summary>
        ''' Application from the central service that was matched to this student by document or by
        ''' process number.
        ''' </summary>
        Public Property cabecalhoCentral As CandidaturaCab
    End Class

    ''' <summary>
    ''' JSON body posted to the central service; lNifs carries type-prefixed identity document
    ''' numbers, not tax numbers.
    ''' </summary>
    Public Class ObjPost
        Public Property anoLetivo As Integer
        Public Property codigoAgrupamento As Integer
        Public Property anoCurricular As Integer
        Public Property lNifs As List(Of String)
    End Class
    Public Function GetAlunosQueSaem(idAno As Integer) As List(Of AlunoQueSai)


        Dim lRetorno As New List(Of AlunoQueSai)

        Dim dtAll = SharedFunctions.DTAlunosDoNivel(idAno)

        Dim lIdsAlunos = dtAll.Distinct(DALENSINOBASICO.Matricula.Columns.Fk_Aluno)
        ' With no enrolled students, neither the identity query nor the central request is made.
        If Not lIdsAlunos.Any Then Return lRetorno


        Dim lIds = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, DALIDENT.IdentAluno.Columns.Id_TipoDocIdent _
        , "substring(isnull(" & DALIDENT.IdentAluno.Columns.OutroDocIdent & ", ''), 1, 8) OutroDocIdent" _
        , "isnull(" & DALIDENT.IdentAluno.Columns.OutroDocIdent & ", '') OutroDocIdentX" _
        , DALIDENT.IdentAluno.Columns.NumeroProcesso _
        , DALIDENT.IdentAluno.Columns.NFiscal _
        , DALIDENT.IdentAluno.Columns.Nome) _
        .From(DALIDENT.IdentAluno.Schema) _
        .Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(lIdsAlunos) _
        .ExecuteTypedList(Of Identificacao)


        Dim restClient = New RestClient(SharedFunctions.GetUrlCentral())
        Dim req = New RestRequest("api/candidaturas/GetAlunosParaFora/", Method.POST)

        ' Prefix by document type, with a trailing space so that a sent value reads like "CC
        ' 12345678". Type 2 has no entry.
        Dim d = New Dictionary(Of Integer, String)()
        d.Add(1, "BI ")
        '2=num estudante nao é suficiente
        d.Add(3, "PA ")
        d.Add(4, "AR ")
        d.Add(5, "CC ")

        Dim obj = New ObjPost With {.anoLetivo = SharedFunctions.GetAnoLetivoCentral,
                                         .codigoAgrupamento = SharedFunctions.GetCodAgrupamento,
                                         .anoCurricular = idAno,
                                         .lNifs = New List(Of String)}

        For Each ii In lIds
            ' Types 1 and 5 send only the 8-character form, the same length CheckId cuts CC and BI
            ' numbers to when comparing. For example, a type 5 document "123456789ZZ1" is sent as
            ' "CC 12345678". Other types send the whole value, and a type without a prefix sends
            ' the bare number through the Try fallback.
            If ii.Id_TipoDocIdent.IsIn({1, 5}) Then
                obj.lNifs.Add(d(ii.Id_TipoDocIdent) & ii.OutroDocIdent)
            Else
                obj.lNifs.Add(d.Try(ii.Id_TipoDocIdent, "") & ii.OutroDocIdentX)
            End If
        Next

        req.AddJsonBody(obj)
        req.AddHeader("apikey", SharedFunctions.GetApiKeyCentral().ToString)
        req.AddHeader("codigoagrupamento", SharedFunctions.GetCodAgrupamento().ToString)
        req.AddHeader("codigomunicipio", SharedFunctions.GetCodMunicipio().ToString)

        Dim response = restClient.Execute(Of List(Of CandidaturaCab))(req)

        Dim lVMCand = response.Data

        ' A response with no data becomes an empty list, so nothing matches and an empty result is
        ' returned.
        If lVMCand Is Nothing Then lVMCand = New List(Of CandidaturaCab)

        Dim lIds2 = lVMCand.Select(Function(x) x.NumeroDeIdentificacao).Distinct().ToList()

        ' "CI" entries are matched by process number instead of by document; process numbers of
        ' zero or less are ignored.
        Dim lProcAlunosFora = lVMCand.Where(Function(x) x.NumeroDeIdentificacao.ToUpper.StartsWith("CI") And x.Processo > 0) _
                                    .Select(Function(x) x.Processo) _
                                    .Distinct() _
                                    .ToList()

        Dim lRel = lIds.Where(Function(x) lIds2.Any(Function(n) CheckId(n, x.OutroDocIdentX, x.OutroDocIdent))).Select(Function(x) x.Pk_IdentAluno).ToList()

        ' A student matching both ways appears twice here, which only repeats a value in the IN
        ' filter below.
        lRel.AddRange(lIds.Where(Function(x) lProcAlunosFora.Contains(x.NumeroProcesso)).Select(Function(x) x.Pk_IdentAluno).ToList())

        If Not lRel.Any Then Return lRetorno

        ' Filters dtAll's rows in memory instead of querying again; the ids are integers, so the
        ' CSV forms a valid IN list.
        Dim lDRsAls = dtAll.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " IN (" & lRel.ToCsv() & ")")


        Dim fks = lDRsAls.Distinct(DALENSINOBASICO.Turma.Columns.Fk_Escola)

        ' School names keyed by id for the schools of the matched rows; an id missing here gives
        ' an empty school name below.
        Dim dicEscolas = New DALIDENT.EscolasAgrupamentoCollection().Where(DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, Comparison.In, fks).Load() _
            .ToDictionary(Of Integer, String)(Function(i) i.Pk_EscolaAgrupamento, Function(f) f.NomeEscola)

        For Each dr In lDRsAls
            Dim idAluno = dr.Try(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0)

            Dim idAnoTurma = dr.Try(DALENSINOBASICO.Turma.Columns.Fk_Ano, 0)
            Dim design = dr.Try(DALENSINOBASICO.Turma.Columns.Designacao)
            Dim fkesc = dr.Try(DALENSINOBASICO.Turma.Columns.Fk_Escola, 0)

            ' Every id in lRel came from lIds, so this lookup finds a student.
            Dim ident = lIds.Find(Function(x) x.Pk_IdentAluno = idAluno)
            ' There is one item per matching row of dtAll. A student matched only by process number
            ' gets the "CI" application with that process.
            lRetorno.Add(New AlunoQueSai With {.processo = ident.NumeroProcesso,
                                               .nif = CStr(ident.NFiscal),
                                               .nome = ident.Nome,
                                            .cabecalhoCentral = If(lVMCand.FirstOrDefault(Function(x) CheckId(x.NumeroDeIdentificacao, ident.OutroDocIdentX, ident.OutroDocIdent)),
                                                                   lVMCand.FirstOrDefault(Function(x) x.NumeroDeIdentificacao.ToUpper.StartsWith("CI") And x.Processo = ident.NumeroProcesso)),
                                            .turma = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(idAnoTurma) & " " & design,
                                            .escola = dicEscolas.Try(fkesc, "")})


        Next

        Return lRetorno
    End Function
    ''' <summary>
    ''' Drops a leading prefix before comparing, and CC or BI numbers are cut to their first 8
    ''' characters: "CC 123456789ZZ1" is compared as "12345678". A value without a space is compared whole.
    ''' </summary>
    Private Function CheckId(doPortal As String, outroDoc As String, outroDoc8 As String) As Boolean
        Dim lSplit = doPortal.Split(" "c)
        Dim ss = doPortal
        If lSplit.Length > 1 Then
            ss = lSplit(1)
            If doPortal.StartsWith("CC") OrElse doPortal.StartsWith("BI") Then ss = Left(ss, 8)
        End If

        ' Equality with either the full document or its 8-character form counts as a match. For
        ' example, "PA X99" yields "X99", which is compared with both stored forms.
        If ss <> outroDoc AndAlso ss <> outroDoc8 Then Return False

        Return True
    End Function
End Class
