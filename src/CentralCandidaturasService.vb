' Builds next-year school applications (candidaturas) from local enrolment data and exchanges
' them, and related data, with a central applications service over HTTP.
' DaCandidaturasAlunosReprovados drives the build: RetornaEscolasMisiDoAgrupamento maps local
' schools to MISI schools, DevolveMatriculasBasico or DevolveMatriculasSecundario returns the
' enrolment rows, TrataAlunos2 turns each row into a CandidaturaCab, and
' CriaEscolaParaAlunoInterno2 adds its first-preference line using the AnosCurriculares, Cursos
' and CursosPorAno tables. EnviaCandidaturasV2 then posts each header through EnviaCandidaturas
' and collects the server's replies. The other lookups produce selection lists of agrupamentos,
' schools, options and provenance, several of them headed by a placeholder entry. Every REST
' helper attaches the central headers, and all of them except GetFile throw when the central is
' not configured; the class has no fields, so no state survives between calls.
Imports InovarDal
Imports InovarDal.DALMISI
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarSisoDal.CentralCandidaturas
Imports InovarMais.Core
Imports InovarMais.Core.[Shared]
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Extensions.Collections
Imports InovarServices.GLOBAL_.MISI
Imports InovarServices.EnsinoBasico
Imports ServiceStack.Text
Imports SubSonic
Imports TaskBar
Imports System.Text.RegularExpressions

Public Class CentralCandidaturasService


#Region "Agrupamentos e escolas"

    ''' <summary>
    ''' Looks the code up first as an agrupamento, then as a public school, then as a private
    ''' school, and returns the name from the first table whose record loads (IsNew is false once
    ''' the SubSonic constructor has fetched a row). Because the order is fixed, a number present in
    ''' more than one table resolves to the agrupamento name. An unknown code yields an empty
    ''' string, never Nothing.
    ''' </summary>
    Public Shared Function DaNomeAgrupamentoOuEscola(cod As Integer) As String
        Dim agr As New Agrupamentos_Misi(Agrupamentos_Misi.Columns.Cod_Agrupamento, cod)
        If Not agr.IsNew Then
            Return agr.Nome_Agrupamento
        End If
        Dim esc As New Escolas_Misi(Escolas_Misi.Columns.Cod_Escola, cod)
        If Not esc.IsNew Then
            Return esc.Nome
        End If
        Dim escPriv As New EscolasPrivado_Misi(EscolasPrivado_Misi.Columns.Codigo, cod)
        If Not escPriv.IsNew Then
            Return escPriv.Designacao
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Adds a sentinel with code 999999 for an unknown previous agrupamento to the list from
    ''' DaAgrupamentos, then sorts again by name, so the sentinel lands wherever its name falls
    ''' alphabetically rather than last. DaEscolaAgrupamento recognises the same 999999 code and
    ''' offers a matching unknown-school entry, which keeps the two lists in step.
    ''' Pk_AgrupamentoMISI -1 gives the sentinel the same value as the private-school entries.
    ''' </summary>
    Public Shared Function DaAgrupamentosConcelho(codConcelho As Integer) As List(Of Agrupamentos_Misi)
        Dim lAgr As List(Of Agrupamentos_Misi) = DaAgrupamentos(codConcelho)
        Dim agr As New Agrupamentos_Misi()
        agr.Cod_Agrupamento = 999999
        agr.Nome_Agrupamento = "Agrupamento anterior desconhecido"
        agr.Concelho = "999999"
        agr.Pk_AgrupamentoMISI = -1
        lAgr.Add(agr)


        Return lAgr.OrderBy(Function(x) x.Nome_Agrupamento).ToList()


    End Function

    ''' <summary>
    ''' Produces one pickable list for a concelho that mixes three kinds of entries, all typed as
    ''' Agrupamentos_Misi: the stored agrupamentos of the concelho, public schools of the concelho
    ''' that belong to no agrupamento, and private schools of the concelho. For the last two kinds
    ''' Cod_Agrupamento holds the school code. This is why DaEscolaAgrupamento and
    ''' RetornaProveniencia accept a code that may be either an agrupamento or a school. The result
    ''' is sorted by name.
    ''' </summary>
    Public Shared Function DaAgrupamentos(codConcelho As Integer) As List(Of Agrupamentos_Misi)
        Dim qAgr As DataTable
        Dim qAgrPriv As DataTable
        Dim lAgrupamentos As New List(Of Agrupamentos_Misi)

        ' Placeholder entry with code 0, tied to the requested concelho. It is added before the
        ' real rows and is kept through the final sort.
        Dim agr As New Agrupamentos_Misi()
        agr.Cod_Agrupamento = 0
        agr.Nome_Agrupamento = "<Agrupamentos do município>"
        agr.Concelho = codConcelho.ToString()

        lAgrupamentos.Add(agr)

        ' Stored agrupamentos match on their Concelho column directly, while the two queries below
        ' derive the concelho from code prefixes.
        lAgrupamentos.AddRange((New Agrupamentos_MisiCollection()).Where(Agrupamentos_Misi.Columns.Concelho, codConcelho).Load.ToList())

        Dim rt As DataRow
        ' Public schools are selected by the leading digits of their Freguesia code and by having
        ' no Agrup_Id. In T-SQL, SUBSTRING from position 0 with length 5 yields the first four
        ' characters, the same four-digit prefix that RetornaProveniencia reads with Substring(0,
        ' 4). For example, concelho 1106 matches a Freguesia starting with 1106. The concelho
        ' number is concatenated into the SQL text as an integer.
        qAgr = SQL.Q(BdItem.Misi, _
                   DALENSINOBASICO.DB.Select().From(Escolas_Misi.Schema).BuildSqlStatement() & _
                   "WHERE SubString(" & Escolas_Misi.Columns.Freguesia & ", 0,5)=" & codConcelho & " AND " & Escolas_Misi.Columns.Agrup_Id & " is NULL ")

        For Each rt In qAgr.Rows
            Dim ag As New Agrupamentos_Misi()
            ' Each standalone school is wrapped as an agrupamento whose code and name are the
            ' school's own, and Pk_AgrupamentoMISI is left at its default.
            ag.Cod_Agrupamento = rt.Try(Escolas_Misi.Columns.Cod_Escola, 0)
            ag.Nome_Agrupamento = rt.Try(Escolas_Misi.Columns.Nome, "")
            ag.Concelho = codConcelho.ToString()
            lAgrupamentos.Add(ag)
        Next

        ' Private schools carry the concelho in the leading digits of their own Codigo, so the
        ' same prefix test is applied to that column instead of a parish code.
        qAgrPriv = SQL.Q(BdItem.Misi, _
                  DALENSINOBASICO.DB.Select().From(EscolasPrivado_Misi.Schema).BuildSqlStatement() & _
                  "WHERE SubString(" & EscolasPrivado_Misi.Columns.Codigo & ", 0,5)=" & codConcelho)

        For Each rt In qAgrPriv.Rows
            Dim ag As New Agrupamentos_Misi()
            ag.Cod_Agrupamento = rt.Try(EscolasPrivado_Misi.Columns.Codigo, 0)
            ag.Nome_Agrupamento = rt.Try(EscolasPrivado_Misi.Columns.Designacao, "")
            ag.Concelho = codConcelho.ToString()
            ' Private-school entries get Pk_AgrupamentoMISI -1, the same value as the
            ' unknown-agrupamento sentinel. That value is how they can be told apart from stored
            ' agrupamentos and from wrapped public schools.
            ag.Pk_AgrupamentoMISI = -1
            lAgrupamentos.Add(ag)
        Next


        Return lAgrupamentos.OrderBy(Function(x) x.Nome_Agrupamento).ToList()

    End Function


    ''' <summary>
    ''' Mirror of DaAgrupamentos for everything outside the concelho. It uses the same three sources
    ''' with inverted comparisons and adds no placeholder entry. Concelho on the wrapped school
    ''' entries is set to the requested code.
    ''' </summary>
    Public Shared Function DaAgrupamentosForaDoConcelho(codConcelho As Integer) As List(Of Agrupamentos_Misi)
        Dim qAgr As DataTable
        Dim qAgrPriv As DataTable
        Dim lAgrupamentos As New List(Of Agrupamentos_Misi)

        lAgrupamentos.AddRange((New Agrupamentos_MisiCollection()).Where(Agrupamentos_Misi.Columns.Concelho, Comparison.NotEquals, codConcelho).Load.ToList())

        Dim rt As DataRow
        ' Selects public schools outside the concelho that have no agrupamento. The prefix
        ' comparison is the same four-character one as in DaAgrupamentos, only negated.
        qAgr = SQL.Q(BdItem.Misi, _
                   DALENSINOBASICO.DB.Select().From(Escolas_Misi.Schema).BuildSqlStatement() & _
                   "WHERE SubString(" & Escolas_Misi.Columns.Freguesia & ", 0,5) <> " & codConcelho & " AND " & Escolas_Misi.Columns.Agrup_Id & " is NULL ")

        For Each rt In qAgr.Rows
            Dim ag As New Agrupamentos_Misi()
            ag.Cod_Agrupamento = rt.Try(Escolas_Misi.Columns.Cod_Escola, 0)
            ag.Nome_Agrupamento = rt.Try(Escolas_Misi.Columns.Nome, "")
            ag.Concelho = codConcelho.ToString()
            lAgrupamentos.Add(ag)
        Next

        qAgrPriv = SQL.Q(BdItem.Misi, _
                  DALENSINOBASICO.DB.Select().From(EscolasPrivado_Misi.Schema).BuildSqlStatement() & _
                  "WHERE SubString(" & EscolasPrivado_Misi.Columns.Codigo & ", 0,5) <> " & codConcelho)

        For Each rt In qAgrPriv.Rows
            Dim ag As New Agrupamentos_Misi()
            ag.Cod_Agrupamento = rt.Try(EscolasPrivado_Misi.Columns.Codigo, 0)
            ag.Nome_Agrupamento = rt.Try(EscolasPrivado_Misi.Columns.Designacao, "")
            ag.Concelho = codConcelho.ToString()
            ag.Pk_AgrupamentoMISI = -1
            lAgrupamentos.Add(ag)
        Next
        Return lAgrupamentos.OrderBy(Function(x) x.Nome_Agrupamento).ToList()
    End Function

    ''' <summary>
    ''' Turns a list of school codes into a selection list: a placeholder with code 0, the public
    ''' schools with those codes, and the private schools with those codes converted to
    ''' Escolas_Misi, all sorted by name. A code present in both tables appears twice, once from
    ''' each.
    ''' </summary>
    Public Shared Function DaEscolas(lCodEscolas As List(Of Integer)) As List(Of Escolas_Misi)
        Dim lEscolas As New List(Of Escolas_Misi)

        Dim esc As New Escolas_Misi()
        esc.Cod_Escola = 0
        esc.Agrup_Id = 0
        esc.Nome = "<Escolas do agrupamento>"
        lEscolas.Add(esc)


        lEscolas.AddRange((New Escolas_MisiCollection()).Where(Escolas_Misi.Columns.Cod_Escola, Comparison.In, lCodEscolas).Load.ToList())

        Dim lClg As List(Of EscolasPrivado_Misi) = (New EscolasPrivado_MisiCollection).Where(EscolasPrivado_Misi.Columns.Codigo, Comparison.In, lCodEscolas).Load.ToList()
        Dim esc1 As Escolas_Misi

        ' Private schools have no agrupamento, so Agrup_Id is set to the school's own code. CInt
        ' converts the string Codigo and throws InvalidCastException when it is not numeric.
        For Each pp In lClg
            esc1 = New Escolas_Misi()
            esc1.Cod_Escola = CInt(pp.Codigo)
            esc1.Agrup_Id = CInt(pp.Codigo)
            esc1.Nome = pp.Designacao
            lEscolas.Add(esc1)
        Next

        Return lEscolas.OrderBy(Function(x) x.Nome).ToList()

    End Function

    ''' <summary>
    ''' Lists the schools for a code picked from DaAgrupamentos, which may be an agrupamento, a
    ''' standalone public school or a private school. It therefore merges three lookups: schools
    ''' whose Agrup_Id equals the code, the public school whose own code equals it, and the private
    ''' school with that Codigo. For example, picking standalone public school 123456 returns the
    ''' placeholder plus that one school, because no school has Agrup_Id 123456.
    ''' </summary>
    Public Shared Function DaEscolaAgrupamento(AgrupamentoID As Integer) As List(Of Escolas_Misi)
        Dim lEscolas As New List(Of Escolas_Misi)

        Dim esc As New Escolas_Misi()
        esc.Cod_Escola = 0
        esc.Agrup_Id = 0
        esc.Nome = "<Escolas do agrupamento>"
        lEscolas.Add(esc)
        Dim esc1 As Escolas_Misi

        ' Companion of the 999999 sentinel added by DaAgrupamentosConcelho: choosing the unknown
        ' agrupamento offers an unknown-school entry with the same code.
        If AgrupamentoID = 999999 Then
            esc1 = New Escolas_Misi()
            esc1.Cod_Escola = 999999
            esc1.Agrup_Id = 999999
            esc1.Nome = "Escola anterior desconhecida"
            lEscolas.Add(esc1)
        End If

        lEscolas.AddRange((New Escolas_MisiCollection()).Where(Escolas_Misi.Columns.Agrup_Id, AgrupamentoID).Load.ToList())
        ' Adds the school whose own code equals the id. This covers standalone public schools that
        ' DaAgrupamentos wrapped as agrupamentos.
        lEscolas.AddRange((New Escolas_MisiCollection()).Where(Escolas_Misi.Columns.Cod_Escola, AgrupamentoID).Load.ToList())
        ' Private schools become Escolas_Misi whose Agrup_Id is their own code, as in DaEscolas.
        Dim lClg As List(Of EscolasPrivado_Misi) = (New EscolasPrivado_MisiCollection).Where(EscolasPrivado_Misi.Columns.Codigo, AgrupamentoID).Load.ToList()


        For Each pp In lClg
            esc1 = New Escolas_Misi()
            esc1.Cod_Escola = CInt(pp.Codigo)
            esc1.Agrup_Id = CInt(pp.Codigo)
            esc1.Nome = pp.Designacao
            lEscolas.Add(esc1)
        Next

        Return lEscolas.OrderBy(Function(x) x.Nome).ToList()

    End Function

#End Region


    ''' <summary>
    ''' Merges duplicate candidaturas per pupil for a school year. For each pupil reported by
    ''' GetAlunosComCandidaturasEmDuplicado, the record with the lowest Id is kept but receives the
    ''' lines of the record with the highest Id, which is then deleted. For example, Ids 12 and 40
    ''' leave record 12 holding the lines of 40. With three or more records only the lowest and
    ''' highest Ids take part, and the rest stay as they are.
    ''' </summary>
    Private Shared Sub RemoveCandidaturasDuplicadas(anoletivo As Integer)

        Dim lAlunos As List(Of Integer) = MunicipioSISOService.GetAlunosComCandidaturasEmDuplicado(anoletivo)
        Dim lCand As List(Of Candidatura)
        For Each numId As Integer In lAlunos
            lCand = MunicipioSISOService.GetRegistosAlunos(anoletivo, numId)
            ' A pupil who now has a single record is left alone, so running the routine again
            ' changes nothing for that pupil.
            If lCand.Count > 1 Then
                Dim lIds As List(Of Integer) = lCand.Select(Function(x) x.Id).ToList()
                Dim maxId As Integer = lIds.Max()
                Dim minId As Integer = lIds.Min()
                Dim cToUse = lCand.FirstOrDefault(Function(x) x.Id = minId)
                Dim cToDel = lCand.FirstOrDefault(Function(x) x.Id = maxId)
                ' Clearing first replaces the kept lines instead of appending to them. Save runs
                ' before Delete, so if Save throws, the later record is not deleted and its lines
                ' remain stored.
                cToUse.Linhas.Clear()
                cToUse.Linhas.AddRange(cToDel.Linhas)
                MunicipioSISOService.Save(cToUse)
                MunicipioSISOService.Delete(cToDel)
            End If
        Next
    End Sub

#Region "Candidaturas 2"
    ''' <summary>
    ''' Converts enrolment rows into next-year CandidaturaCab headers, each with one preference
    ''' line. Identity data, guardian data and, for codAno 14 and 15, course-renewal data are loaded
    ''' in bulk for all rows before the loop. Rows are then matched in memory with DataTable.Select.
    ''' A row is dropped when it is a 1.º ano pupil under six, when it has no Averb value, or when
    ''' it is a 12.º ano pupil who passes. Repetente is derived per row from Averb.
    ''' </summary>
    Private Shared Function TrataAlunos2(qMatAlunos As DataTable, Repetente As Boolean, anoLetivo As Integer, codAgrupamento As Integer, codAno As Integer, escolasAgrupamento As Dictionary(Of Integer, Escolas_Misi)) As List(Of CandidaturaCab)
        Dim lCompletas As New List(Of CandidaturaCab)
        Dim carregadorCp As New CodigoPostalService.CachedLoader()

        ' Code 2 is folded into 1 here, and CriaEscolaParaAlunoInterno2 also folds 1 to 4 into 1,
        ' so both pre-school codes follow the same path.
        If codAno = 2 Then
            codAno = 1
        End If

        If qMatAlunos.Rows.Count = 0 Then
            Return lCompletas
        End If


        ' The extra -1 guarantees the IN clause always has at least one value. The identity rows
        ' are later matched by their primary key.
        Dim lIdents As List(Of Integer) = qMatAlunos.Distinct(Matricula.Columns.Fk_Aluno)
        lIdents.Add(-1)

        ' Nascimento is converted with style 120 into the text form yyyy-mm-dd hh:mi:ss and read
        ' back as a DateTime below. OutroDocIdent and NFiscal are also returned under the aliases
        ' BI and NIF. The loop reads Id_TipoDocIdent, OutroDocIdent, Nome, Residencia,
        ' Id_Codigo_Postal and NumeroProcesso by their own names.
        Dim qIdentAlunos As DataTable = DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno, _
                                                      IdentAluno.Columns.Nome, _
                                                      IdentAluno.Columns.Residencia, _
                                                      IdentAluno.Columns.Id_Codigo_Postal, _
                                                        "Convert(varchar," & IdentAluno.Columns.Nascimento & ", 120) Nascimento", _
                                                      IdentAluno.Columns.Id_TipoDocIdent, _
                                                      IdentAluno.Columns.OutroDocIdent & " BI", _
                                                      IdentAluno.Columns.NFiscal & " NIF", _
                                                      IdentAluno.Columns.NumeroProcesso, _
                                                      IdentAluno.Columns.OutroDocIdent, _
                                                      IdentAluno.Columns.Id_TipoDocIdent _
            ).From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(lIdents).ExecuteDataSet.Tables(0)

        ' Guardians are loaded the same way, and the aliases NomeEE, MoradaEER and CodPostalEER
        ' are the names the loop reads.
        Dim lEncEdu As List(Of Integer) = qMatAlunos.Distinct(Matricula.Columns.Fk_EncarregadoEducacao)
        lEncEdu.Add(-1)
        Dim qEncEdu As DataTable = DALIDENT.DB.Select(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao, EncarregadoEducacao.Columns.Nome & " NomeEE", _
                                               EncarregadoEducacao.Columns.Residencia & " MoradaEER", EncarregadoEducacao.Columns.Fk_CodigoPostal & " CodPostalEER" _
        ).From(EncarregadoEducacao.Schema).Where(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).In(lEncEdu).ExecuteDataSet.Tables(0)

        If qMatAlunos.Rows.Count <= 0 Then
            Return lCompletas
        End If
        Dim lRenovas As New DataTable()
        ' Only for 10.º and 11.º ano (codes 14 and 15) is the course taken from
        ' RenovacaoMatricula10ano, joined to Curso for its Codigo_Interno. For other years
        ' lRenovas stays an empty table and is never queried, because the loop guards its Select
        ' with the same codes.
        If codAno.IsIn({14, 15}) Then

            Dim lMatric As List(Of Integer) = qMatAlunos.Distinct(Matricula.Columns.Pk_Matricula)
            lMatric.Add(-1)
            lRenovas = DALENSINOBASICO.DB.Select(RenovacaoMatricula10ano.Columns.Fk_Matricula, Curso.Columns.Codigo_Interno) _
                .From(RenovacaoMatricula10ano.Schema) _
                .InnerJoin(Curso.Pk_CursoColumn, RenovacaoMatricula10ano.Id_CursoColumn) _
                .Where(RenovacaoMatricula10ano.Columns.Fk_Matricula).In(lMatric) _
                .ExecuteDataSet().Tables(0)
        End If

        For Each rMatricula As DataRow In qMatAlunos.Rows
            ' fkAluno is used in a Select filter string and, through CInt, for the questionnaire
            ' lookup, so it has to hold a numeric id.
            Dim fkAluno As String = rMatricula.Try("fk_aluno")

            ' Each Fk_Aluno must match an identity row, because aluno(0) is read right below. The
            ' current moment is passed as the default for a missing birth date.
            Dim aluno As DataRow() = qIdentAlunos.Select("Pk_IdentAluno=" & fkAluno)
            Dim dtNasc As DateTime = aluno(0).Try("Nascimento", DateTime.Now)
            Dim nivel As Integer = rMatricula.Try("Fk_Nivel", 0)

            ' Pupils heading for 1.º ano (code 5) are skipped when they are under six on 15
            ' September of the next school year, since IdadeEm15DeSetembro adds one to anoLetivo
            ' itself. And evaluates both operands, so the age is computed for every row, not only
            ' for code 5.
            If codAno = 5 And IdadeEm15DeSetembro(dtNasc, anoLetivo) < 6 Then
                Continue For
            End If

            ' PKESCOLA is the turma's school. It must be a key of escolasAgrupamento, or the
            ' indexer throws KeyNotFoundException, and RetornaEscolasMisiDoAgrupamento only adds
            ' schools it could match to MISI.
            Dim codEscola As Integer = rMatricula.Try("PKESCOLA", 0)
            Dim escCur As Escolas_Misi = escolasAgrupamento(codEscola)

            Dim canCab As New CandidaturaCab()
            canCab.CodigoAgrupamentoMISIEnvio = codAgrupamento
            canCab.ImportadaDoPortal = False
            ' CEI is read as a Boolean. ReduzTurma is numeric and counts as true only when it
            ' equals 1.
            canCab.NeeCei = rMatricula.Try(Of Boolean)("CEI", False)
            canCab.NeeReduzTurma = rMatricula.Try("ReduzTurma", 0) = 1
            ' The header targets the next school year. The current agrupamento is recorded both as
            ' the sender and as the previous agrupamento, and IdExterno keeps the local pupil id.
            canCab.AnoLetivo = anoLetivo + 1
            canCab.CodigoEscolaAnoAnterior = escCur.Cod_Escola
            canCab.CodigoAgrupamentoAnoAnterior = codAgrupamento
            canCab.IdExterno = rMatricula.Try("fk_aluno", 0)

            'DADOS DO ALUNO

            Dim docs As New Dictionary(Of Integer, String)
            ' Prefixes prepended to the identity number, keyed by Id_TipoDocIdent.
            docs.Add(0, "OU ")
            docs.Add(1, "BI ")
            docs.Add(2, "CP ")
            docs.Add(3, "PA ")
            docs.Add(4, "AR ")
            docs.Add(5, "CC ")


            If aluno.Count > 0 Then
                Dim tipoDoc As Integer = aluno(0).Try(IdentAluno.Columns.Id_TipoDocIdent, 0)
                Dim numDocIdent As String = aluno(0).Try(IdentAluno.Columns.OutroDocIdent)

                ' For types 1 and 5 (BI and CC), spaces are removed and only the first 8
                ' characters are kept; other types keep the number as stored. For example, type 5
                ' with 1234 5678 9 becomes CC 12345678. A type with no prefix entry is looked up
                ' with Nothing as the default, and & turns Nothing into an empty string.
                If tipoDoc.IsIn({1, 5}) Then
                    numDocIdent = docs.Try(tipoDoc, Nothing) & Left(numDocIdent.Replace(" ", ""), 8)
                Else
                    numDocIdent = docs.Try(tipoDoc, Nothing) & numDocIdent
                End If
                ' Name and address come straight from the identity row, with empty-string
                ' defaults.
                canCab.NomeAluno = aluno(0).Try(Of String)("Nome", "")
                canCab.MoaradaAluno = aluno(0).Try(Of String)("Residencia", "")

                ' One CachedLoader instance, created before the loop, serves every postal-code
                ' lookup of this call. The code is composed as four digits, a hyphen and three
                ' digits.
                Dim cp As CodigoPostalService.CodigoPostal = carregadorCp.GetCodigoPostal(aluno(0).Try("Id_Codigo_Postal", 0))
                canCab.CodigoPostalAluno = cp.Codigo4Dig + "-" + cp.Codigo3Dig
                canCab.LocalidadeAluno = cp.Localidade

                ' The birth date comes from the style-120 text alias, and Processo comes from
                ' NumeroProcesso, each with a default when absent.
                canCab.DataNascimento = aluno(0).Try("Nascimento", DateTime.Now)
                canCab.Processo = aluno(0).Try("NumeroProcesso", 0)

                canCab.NumeroDeIdentificacao = numDocIdent
            End If


            'DADOS DO ENC EDUC
            Dim eduR() As DataRow = qEncEdu.Select("Pk_EncarregadoEducacao=" & rMatricula.Try("Fk_EncarregadoEducacao", 0))
            ' Guardian name and address come from the identity database. The questionnaire values
            ' further down overwrite the residence fields when present, so they take precedence.
            If eduR.Count > 0 Then

                canCab.NomeEncEduc = eduR(0).Try("nomeEE", "")
                canCab.MoaradaResidenciaEncEduc = eduR(0).Try("MoradaEER", "")
                Dim cp As CodigoPostalService.CodigoPostal = carregadorCp.GetCodigoPostal(eduR(0).Try("CodPostalEER", 0))
                canCab.CodigoPostalResidenciaEncEduc = cp.Codigo4Dig + "-" + cp.Codigo3Dig
                canCab.LocalidadeResidenciaEncEduc = cp.Localidade

            End If

            ' DADOS DE ENC EDUC (COMPLETOS)
            Dim eduQuest As InovarServices.MatriculaQuestionarios.MatriculaDadosEncEdu = InovarServices.MatriculaQuestionarios.MatriculasDadosExtra_Service.GetRegistoDadosEE(CInt(fkAluno), anoLetivo)

            ' Work address data come only from the questionnaire. DaCodigoPostal pulls the postal
            ' code out of the free text, and the localidade is what remains once that code is
            ' removed. For example, 1234-567 Vila gives code 1234-567 and localidade Vila. For
            ' 1234 Vila the code becomes 1234-000, the Replace finds no match, and the whole text
            ' becomes the localidade.
            Dim cpTrab As String = DaCodigoPostal(eduQuest.CodPostalTrabalho)
            If Not String.IsNullOrWhiteSpace(cpTrab) Then
                canCab.CodigoPostalTrabalhoEncEduc = cpTrab
            End If

            If Not String.IsNullOrWhiteSpace(cpTrab) Then
                canCab.LocalidadeTrabalhoEncEduc = eduQuest.CodPostalTrabalho.Replace(cpTrab, "").Trim()
            End If

            If Not String.IsNullOrWhiteSpace(eduQuest.MoradaTrabalho) Then
                canCab.MoaradaTrabalhoEncEduc = eduQuest.MoradaTrabalho
            End If

            ' Residence data from the questionnaire overwrite the identity-database values set
            ' above. This happens only when the questionnaire holds a recognisable postal code or
            ' a non-blank address.
            Dim cpResidencia As String = DaCodigoPostal(eduQuest.CodPostal)

            If Not String.IsNullOrWhiteSpace(cpResidencia) Then
                canCab.CodigoPostalResidenciaEncEduc = cpResidencia
            End If

            If Not String.IsNullOrWhiteSpace(cpResidencia) Then
                canCab.LocalidadeResidenciaEncEduc = eduQuest.CodPostal.Replace(cpResidencia, "").Trim()
            End If

            If Not String.IsNullOrWhiteSpace(eduQuest.Morada) Then
                canCab.MoaradaResidenciaEncEduc = eduQuest.Morada
            End If
            ' Rows with an empty Averb are skipped, since Repetente cannot be derived without it.
            ' Averb comes from TransitaExtenso in the basic query and from the assessment
            ' description in the secondary one.
            Dim fkMat As Integer = rMatricula.Try("PK_Matricula", 0)
            Dim averbamento As String = rMatricula.Try("Averb")
            If String.IsNullOrEmpty(averbamento) Then
                Continue For
            End If
            canCab.CodAnoAnterior = nivel
            ' Any Averb other than Progride, Aprovado or Transita marks the pupil as repeating,
            ' and the generated line then keeps the current curricular year.
            canCab.Repetente = Not averbamento.IsIn({"Progride", "Aprovado", "Transita"})
            ' A pupil who passed the 12.º ano has no next year to apply for.
            If codAno = 16 AndAlso Not canCab.Repetente Then Continue For

            ' Keeps at most one first-preference line on the header before the generated line is
            ' added.
            canCab.LinhasCandidatura.RemoveAll(Function(L) L.OrdemPreferencia = 1)
            ' The course starts as the enrolment's Codigo_Interno, and for codes 14 and 15 a
            ' renewal row replaces it. Integer.TryParse sets iCodCurso to 0 when the value is not
            ' numeric. CriaEscolaParaAlunoInterno2 needs a course code known to Cursos for
            ' secondary years.
            Dim iCodCurso As Integer = rMatricula.Try("Codigo_Interno", 0)
            If codAno.IsIn({14, 15}) Then
                Dim rwCur() As DataRow = lRenovas.Select(RenovacaoMatricula10ano.Columns.Fk_Matricula & "=" & fkMat)
                If rwCur.Length > 0 Then
                    Integer.TryParse(rwCur(0)(Curso.Columns.Codigo_Interno).ToString(), iCodCurso)
                End If
            End If
            ' canCab.AnoLetivo is already the next year. CriaEscolaParaAlunoInterno2 subtracts one
            ' before its age checks, so they are measured on 15 September of that next year, the
            ' same date as the skip test above.
            Dim linha As CandidaturaLinha = CriaEscolaParaAlunoInterno2(codAno, canCab.Repetente, escCur, codAgrupamento, fkMat, canCab.DataNascimento, canCab.AnoLetivo, iCodCurso)
            canCab.LinhasCandidatura.Add(linha)

            lCompletas.Add(canCab)

        Next


        Return lCompletas
    End Function

#End Region


#Region "Fillcollections"

    ''' <summary>
    ''' Maps each local EscolasAgrupamento key to its MISI school. The CodigoEscolaMISI value is
    ''' first looked up as a school code. When no school has that code and it is positive, it is
    ''' treated as an agrupamento code and that agrupamento's seat school (Sede = S) is used. Keys
    ''' with no match on either path are left out, and TrataAlunos2 throws for a turma whose school
    ''' is missing.
    ''' </summary>
    Public Shared Function RetornaEscolasMisiDoAgrupamento() As Dictionary(Of Integer, Escolas_Misi)

        Dim dic As New Dictionary(Of Integer, Escolas_Misi)

        Dim qEscMun As DataTable = DALIDENT.DB.Select(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, EscolasAgrupamento.Columns.CodigoEscolaMISI).From(EscolasAgrupamento.Schema).ExecuteDataSet.Tables(0)
        Dim lIdEscAgr As List(Of Integer) = qEscMun.Distinct(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento)
        ' Field(Of String) requires CodigoEscolaMISI to be a string column; any other column type
        ' makes it throw InvalidCastException. The distinct codes feed one IN query, so only the
        ' fallback below goes to the database per school.
        Dim codEscolasMisi As IEnumerable(Of String) = qEscMun.AsEnumerable.Select(Function(escola) escola.Field(Of String)(EscolasAgrupamento.Columns.CodigoEscolaMISI)).Distinct()
        Dim lEscMisi As List(Of Escolas_Misi) = DALMISI.DB.Select().From(Escolas_Misi.Schema).Where(Escolas_Misi.Columns.Cod_Escola).In(codEscolasMisi).ExecuteAsCollection(Of Escolas_MisiCollection)().ToList()

        ' lIdEscAgr comes from Distinct, so dic.Add never receives the same key twice.
        For Each idEsc As Integer In lIdEscAgr
            Dim rt() As DataRow = qEscMun.Select(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento & "=" & idEsc)
            Dim escolaMisi As Escolas_Misi = Nothing
            If rt.Length > 0 Then
                Dim cod As Integer = rt(0).Try(EscolasAgrupamento.Columns.CodigoEscolaMISI, 0)

                escolaMisi = lEscMisi.Find(Function(x) x.Cod_Escola = cod)
                ' A code of 0, the default when the column is empty, skips the fallback query.
                If escolaMisi Is Nothing AndAlso cod > 0 Then
                    Dim escola As Escolas_Misi = DALMISI.DB.Select().From(Escolas_Misi.Schema) _
                    .Where(Escolas_Misi.Columns.Agrup_Id).IsEqualTo(cod) _
                    .And(Escolas_Misi.Columns.Sede).IsEqualTo("S") _
                    .ExecuteSingle(Of Escolas_Misi)()

                    ' The fallback result counts only when it has a positive Pk_EscolaMISI.
                    If escola IsNot Nothing AndAlso escola.Pk_EscolaMISI > 0 Then
                        escolaMisi = escola
                    End If
                End If
            End If
            If escolaMisi IsNot Nothing Then
                dic.Add(idEsc, escolaMisi)
            End If
        Next

        Return dic

    End Function

    ''' <summary>
    ''' Curricular-year codes and labels. Code 1 is pre-school and codes 5 to 16 are the 1.º to 12.º
    ''' ano, so school year = code − 4 (code 9 is 5.º ano). Code 0 is the placeholder. Codes 2 to 4
    ''' have no entry, so CriaEscolaParaAlunoInterno2 folds them into 1 to keep its lookup from
    ''' returning Nothing.
    ''' </summary>
    Public Shared Function AnosCurriculares() As List(Of Tuple(Of Integer, String))
        Dim lrt As New List(Of Tuple(Of Integer, String))
        lrt.Add(Tuple.Create(Of Integer, String)(0, "<Ano curricular>"))
        lrt.Add(Tuple.Create(Of Integer, String)(1, "Ensino Pré-Escolar"))
        lrt.Add(Tuple.Create(Of Integer, String)(5, "1.º Ano, Ensino Básico"))
        lrt.Add(Tuple.Create(Of Integer, String)(6, "2.º Ano, Ensino Básico"))
        lrt.Add(Tuple.Create(Of Integer, String)(7, "3.º Ano, Ensino Básico"))
        lrt.Add(Tuple.Create(Of Integer, String)(8, "4.º Ano, Ensino Básico"))
        lrt.Add(Tuple.Create(Of Integer, String)(9, "5.º Ano, Ensino Básico"))
        lrt.Add(Tuple.Create(Of Integer, String)(10, "6.º Ano, Ensino Básico"))
        lrt.Add(Tuple.Create(Of Integer, String)(11, "7.º Ano, Ensino Básico"))
        lrt.Add(Tuple.Create(Of Integer, String)(12, "8.º Ano, Ensino Básico"))
        lrt.Add(Tuple.Create(Of Integer, String)(13, "9.º Ano, Ensino Básico"))
        lrt.Add(Tuple.Create(Of Integer, String)(14, "10.º Ano, Ensino Secundário"))
        lrt.Add(Tuple.Create(Of Integer, String)(15, "11.º Ano, Ensino Secundário"))
        lrt.Add(Tuple.Create(Of Integer, String)(16, "12.º Ano, Ensino Secundário"))

        Return lrt

    End Function

    ''' <summary>
    ''' Provenance codes and labels. DaCodigoProveniencia matches these labels by exact text against
    ''' what RetornaProveniencia returns, so a label changed here must be changed there too.
    ''' RetornaProveniencia never produces codes 0 and 1.
    ''' </summary>
    Public Shared Function Proveniencia() As List(Of Tuple(Of Integer, String))

        Dim lrt As New List(Of Tuple(Of Integer, String))
        lrt.Add(Tuple.Create(Of Integer, String)(0, "Proveniência desconhecida"))
        lrt.Add(Tuple.Create(Of Integer, String)(1, "Fora do concelho"))

        lrt.Add(Tuple.Create(Of Integer, String)(2, "Escola privada do concelho"))
        lrt.Add(Tuple.Create(Of Integer, String)(3, "Escola pública do concelho"))
        lrt.Add(Tuple.Create(Of Integer, String)(4, "Escola pública fora do concelho"))
        lrt.Add(Tuple.Create(Of Integer, String)(5, "Escola privada fora do concelho"))
        lrt.Add(Tuple.Create(Of Integer, String)(6, "Sem proveniência"))
        Return lrt
    End Function

    ''' <summary>
    ''' Converts the provenance label into its code through the label text. First throws if the
    ''' label is not in Proveniencia, which holds every label RetornaProveniencia can return. For
    ''' example, a public school whose Freguesia prefix equals the municipality gives Escola pública
    ''' do concelho, which maps to 3. codigoEscola is passed on as RetornaProveniencia's
    ''' agrupamento-or-school code.
    ''' </summary>
    Public Shared Function DaCodigoProveniencia(codigoMunicipio As Integer, codigoEscola As Integer) As Integer
        Dim strDesc As String = RetornaProveniencia(codigoMunicipio, codigoEscola)
        Return Proveniencia.Where(Function(x) x.Item2 = strDesc).First().Item1
    End Function

    ''' <summary>
    ''' Course codes and names. The general secondary courses appear under two code sets (278–281
    ''' and 635–638), as do the artistic courses (340–347 and 639–646). Professional courses use
    ''' codes above 5000. CursosPorAno and DaOpcoes depend on these ranges, and
    ''' ConverteCodigoInternoCurso maps 639–646 onto 340–347.
    ''' </summary>
    Public Shared Function Cursos() As List(Of Tuple(Of Integer, String))
        Dim lCursos As New List(Of Tuple(Of Integer, String))
        lCursos.Add(Tuple.Create(Of Integer, String)(480, "Ensino Pré-Escolar"))
        lCursos.Add(Tuple.Create(Of Integer, String)(521, "1.º Ciclo do Ensino Básico"))
        lCursos.Add(Tuple.Create(Of Integer, String)(276, "2.º Ciclo do Ensino Básico"))
        lCursos.Add(Tuple.Create(Of Integer, String)(277, "3.º Ciclo do Ensino Básico"))
        lCursos.Add(Tuple.Create(Of Integer, String)(278, "Ensino Secundário, Ciências e Tecnologias"))
        lCursos.Add(Tuple.Create(Of Integer, String)(279, "Ensino Secundário, Ciências Socioeconómicas"))
        lCursos.Add(Tuple.Create(Of Integer, String)(280, "Ensino Secundário, Línguas e Humanidades"))
        lCursos.Add(Tuple.Create(Of Integer, String)(281, "Ensino Secundário, Artes Visuais"))
        lCursos.Add(Tuple.Create(Of Integer, String)(635, "Ensino Secundário, Ciências e Tecnologias"))
        lCursos.Add(Tuple.Create(Of Integer, String)(636, "Ensino Secundário, Ciências Socioeconómicas"))
        lCursos.Add(Tuple.Create(Of Integer, String)(637, "Ensino Secundário, Línguas e Humanidades"))
        lCursos.Add(Tuple.Create(Of Integer, String)(638, "Ensino Secundário, Artes Visuais"))


        lCursos.Add(Tuple.Create(Of Integer, String)(340, "Curso de Design de Comunicação"))
        lCursos.Add(Tuple.Create(Of Integer, String)(341, "Curso de Design de Produto"))
        lCursos.Add(Tuple.Create(Of Integer, String)(342, "Curso de Produção Artistica"))
        lCursos.Add(Tuple.Create(Of Integer, String)(343, "Curso de Comunicação Audio-Visual"))
        lCursos.Add(Tuple.Create(Of Integer, String)(344, "Curso Secundário de Dança"))
        lCursos.Add(Tuple.Create(Of Integer, String)(345, "Curso Secundário de Música"))
        lCursos.Add(Tuple.Create(Of Integer, String)(346, "Curso Secundário de Canto"))
        lCursos.Add(Tuple.Create(Of Integer, String)(347, "Curso Secundário de Canto Gregoriano"))

        lCursos.Add(Tuple.Create(Of Integer, String)(639, "Curso de Design de Comunicação"))
        lCursos.Add(Tuple.Create(Of Integer, String)(640, "Curso de Design de Produto"))
        lCursos.Add(Tuple.Create(Of Integer, String)(641, "Curso de Produção Artistica"))
        lCursos.Add(Tuple.Create(Of Integer, String)(642, "Curso de Comunicação Audio-Visual"))
        lCursos.Add(Tuple.Create(Of Integer, String)(643, "Curso Secundário de Dança"))
        lCursos.Add(Tuple.Create(Of Integer, String)(644, "Curso Secundário de Música"))
        lCursos.Add(Tuple.Create(Of Integer, String)(645, "Curso Secundário de Canto"))
        lCursos.Add(Tuple.Create(Of Integer, String)(646, "Curso Secundário de Canto Gregoriano"))

        lCursos.Add(Tuple.Create(Of Integer, String)(5452, "Acompanhante de Turismo Equestre"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5212, "Animador Sociocultural"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5213, "Assistente de Arqueólogo"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5215, "Assistente de Conservação e Restauro - Azulejo, Pedra, Pintura Mural, Metais e Madeiras"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5214, "Assistente de Conservação e Restauro - Conservação do Património Cultural"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5216, "Assistente de Conservação e Restauro - Conservação e Restauro de Pintura"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5193, "Contramestre (Marinha Mercante)"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5416, "Esteticista"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5359, "Modelista de Vestuário"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5333, "Técnico Auxiliar de Saúde"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5418, "Técnico de Animação de Turismo"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5341, "Técnico de Administração Naval"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5160, "Técnico de Análise Laboratorial"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5221, "Técnico de Animação 2D e 3D"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5334, "Técnico de Apoio à Gestão Desportiva"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5222, "Técnico de Apoio à Infância"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5223, "Técnico de Apoio Psicossocial"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5228, "Técnico de Artes Gráficas"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5229, "Técnico de Audiovisuais"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5233, "Técnico de Auxiliar Protésico - Auditiva"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5232, "Técnico de Auxiliar Protésico - Orbitocraneal"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5234, "Técnico de Auxiliar Protésico - Ortopédica"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5230, "Técnico de Auxiliar Protésico - Prótese Dentária"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5231, "Técnico de Auxiliar Protésico - Prótese Maxilo-Facial"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5343, "Técnico de Banca e Seguros"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5235, "Técnico de Biblioteca, Arquivo e Documentação"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5338, "Técnico de Cantaria Artística"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5237, "Técnico de Cartografia"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5206, "Técnico de Cerâmica Artística"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5337, "Técnico de Comércio"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5238, "Técnico de Comunicação, Marketing, Relações Públicas e Publicidade"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5330, "Técnico de Construção Civil / Desenho de Construção Civil"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5178, "Técnico de Construção Civil / Organização e Preparação de Obra - Construção Civil"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5180, "Técnico de Construção Civil / Organização e Preparação de Obra - Medições e Orçamentos"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5179, "Técnico de Construção Civil / Organização e Preparação de Obra - Topografia"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5176, "Técnico de Construção Civil / Técnico de Obra - Construção Tradicional Ecoambiental"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5175, "Técnico de Construção Civil / Técnico de Obra - Edifícios"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5177, "Técnico de Construção Civil / Técnico de Obra - Infra-estrutura Urbanas"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5194, "Técnico de Construção Naval / Embarcações de Recreio"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5346, "Técnico de Contabilidade"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5239, "Técnico de Coordenação de Produção de Moda"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5275, "Técnico de Desenho Digital 3D"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5356, "Técnico de Desenho de Calçado e Marroquinaria"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5196, "Técnico de Desenho de Construções Mecânicas - Modelação Gráfica de Moldes"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5195, "Técnico de Desenho de Construções Mecânicas - Moldes"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5419, "Técnico de Desenho Gráfico"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5245, "Técnico de Design Gráfico"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5408, "Técnico de Desporto"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5186, "Técnico de Electrónica e Telecomunicações"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5182, "Técnico de Electrónica, Áudio, Vídeo e TV"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5183, "Técnico de Electrónica, Automação e Comando"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5185, "Técnico de Electrónica, Automação e Instrumentação"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5181, "Técnico de Electricidade Naval"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5187, "Técnico de Electrotecnia"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5352, "Técnico de Eletrónica, Automação e Computadores"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5198, "Técnico de Energias Renováveis - Sistemas Eólicos"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5197, "Técnico de Energias Renováveis - Sistemas Solares"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5199, "Técnico de Energias Renováveis - Sistemas de Bioenergia"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5247, "Técnico de Fotografia"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5200, "Técnico de Frio e Climatização"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5201, "Técnico de Gás"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5156, "Técnico de Gestão Cinegética"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5348, "Técnico de Gestão Desportiva"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5340, "Técnico de Gestão Equina"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5191, "Técnico de Gestão de Equipamentos Informáticos"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5208, "Técnico de Gestão de Produção Têxtil e Vestuário"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5204, "Técnico de Gestão do Ambiente"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5192, "Técnico de Gestão e Programação de Sistemas Informáticos"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5332, "Técnico de Gestão"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5205, "Técnico de Higiene e Segurança do Trabalho"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5345, "Técnico de Informática de Gestão"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5188, "Técnico de Instalações Eléctricas"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5151, "Técnico de Jardinagem e Espaços Verdes"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5354, "Técnico de Joalharia/Cravador"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5358, "Técnico de Logística"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5252, "Técnico de Manutenção Industrial - Aeronaves"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5249, "Técnico de Manutenção Industrial - Electromecânica"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5251, "Técnico de Manutenção Industrial - Mecatrónica Automóvel"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5250, "Técnico de Manutenção Industrial - Mecatrónica"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5202, "Técnico de Manutenção Industrial / Electromecânica"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5344, "Técnico de Marketing"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5203, "Técnico de Mecânica Naval"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5158, "Técnico de Mecânica/Manutenção Industrial"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5409, "Técnico de Mecatrónica Automóvel"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5189, "Técnico de Mecatrónica"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5254, "Técnico de Multimédia"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5355, "Técnico de Museografia e Gestão do Património"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5326, "Técnico de Organização de Eventos"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5347, "Técnico de Ótica Ocular"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5257, "Técnico de Pedreiras"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5325, "Técnico de Processamento e Controlo de Qualidade Alimentar"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5152, "Técnico de Produção Agrária - Produção Animal"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5161, "Técnico de Produção Agrária - Produção Vegetal"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5162, "Técnico de Produção Agrária - Transformação"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5259, "Técnico de Produção em Metalomecânica - Controle da Qualidade"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5258, "Técnico de Produção em Metalomecânica - Programação e Maquinação"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5331, "Técnico de Protecção Civil"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5327, "Técnico de Química Industrial"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5261, "Técnico de Qualidade / Calçado e Marroquinaria"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5339, "Técnico de Recepção"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5262, "Técnico de Recuperação do Património Edificado"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5166, "Técnico de Recursos Florestais e Ambientais"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5263, "Técnico de Restauração - Cozinha - Pastelaria"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5264, "Técnico de Restauração - Restaurante - Bar"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5342, "Técnico de Secretariado"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5265, "Técnico de Segurança e Salvamento em Meio Aquático"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5266, "Técnico de Serviços Jurídicos"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5267, "Técnico de Sistemas de Informação Geográfica"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5268, "Técnico de Som"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5210, "Técnico de Termalismo"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5209, "Técnico de Tinturaria, Estamparia e Acabamentos"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5271, "Técnico de Transformação de Plásticos"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5272, "Técnico de Transportes"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5336, "Técnico de Turismo Ambiental e Rural"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5269, "Técnico de Turismo"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5273, "Técnico de Vídeo"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5173, "Técnico de Vendas"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5207, "Técnico de Vidro Artístico"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5167, "Técnico de Viticultura e Enologia"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5174, "Técnico de Vitrinismo"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5274, "Topógrafo-Geómetra"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5454, "Técnico de Refrigeração e Climatização"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5414, "Técnico Administrativo"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5445, "Técnico de Ação Educativa"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5425, "Técnico de Informática - Instalação e Gestão de Redes"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5386, "Técnico de Design de Moda"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5406, "Técnico de Geriatria"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5432, "Técnico de Informática - Sistemas"))
        lCursos.Add(Tuple.Create(Of Integer, String)(5435, "Programador de Informática"))

        Return lCursos
    End Function

    ''' <summary>
    ''' Filters Cursos by code. An unknown code gives an empty list, so callers that take element
    ''' (0) need a known code.
    ''' </summary>
    Public Shared Function CursosPorCodigo(codCurso As Integer) As List(Of Tuple(Of Integer, String))
        Return Cursos().Where(Function(x) x.Item1 = codCurso).ToList()
    End Function

    ''' <summary>
    ''' Maps a curricular-year code to the courses offered in it: pre-school codes 1 and 2 give 480,
    ''' 1.º ciclo (5–8) gives 521, 2.º ciclo (9–10) gives 276, 3.º ciclo (11–13) gives 277, and
    ''' secondary (14–16) gives 278–281 plus every professional course above 5000, in Cursos order.
    ''' Any other code, including 0, 3 and 4, yields an empty list. For example, code 14 returns 278
    ''' first, and that is the course CriaEscolaParaAlunoInterno2 takes for a passing 9.º ano pupil.
    ''' </summary>
    Public Shared Function CursosPorAno(anoCurricular As Integer) As List(Of Tuple(Of Integer, String))
        Dim lCursos As List(Of Tuple(Of Integer, String)) = Cursos()

        Select Case anoCurricular
            Case 1, 2
                Return lCursos.Where(Function(x) x.Item1 = 480).ToList()
            Case 5, 6, 7, 8
                Return lCursos.Where(Function(x) x.Item1 = 521).ToList()
            Case 9, 10
                Return lCursos.Where(Function(x) x.Item1 = 276).ToList()
            Case 11, 12, 13
                Return lCursos.Where(Function(x) x.Item1 = 277).ToList()
            Case 14, 15, 16
                ' The 635–638 duplicates fall outside both ranges, so they are not returned.
                Return lCursos.Where(Function(x) (x.Item1 > 277 AndAlso x.Item1 < 282) OrElse x.Item1 > 5000).ToList()
        End Select

        Return New List(Of Tuple(Of Integer, String))


    End Function

    ''' <summary>
    ''' Builds the optional-subject table as (course code, curricular-year code, subject) triples.
    ''' Internal course codes 200–203 carry options parallel to those of 278–281. The loop at the
    ''' end gives every artistic course code only Educação Moral e Religiosa. The list is rebuilt on
    ''' each DaOpcoes call.
    ''' </summary>
    Private Shared Function InitOpcoesPorCursoAno() As List(Of Tuple(Of Integer, Integer, String))

        Dim opcoes As List(Of Tuple(Of Integer, Integer, String)) = New List(Of Tuple(Of Integer, Integer, String))()

        opcoes.Add(Tuple.Create(521, 5, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(521, 6, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(521, 7, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(521, 8, "Educação Moral e Religiosa"))


        opcoes.Add(Tuple.Create(367, 5, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(367, 6, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(367, 7, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(367, 8, "Educação Moral e Religiosa"))


        opcoes.Add(Tuple.Create(275, 5, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(275, 6, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(275, 7, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(275, 8, "Educação Moral e Religiosa"))

        opcoes.Add(Tuple.Create(276, 9, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(276, 10, "Educação Moral e Religiosa"))

        opcoes.Add(Tuple.Create(277, 11, "Francês"))
        opcoes.Add(Tuple.Create(277, 11, "Espanhol"))
        opcoes.Add(Tuple.Create(277, 11, "Alemão"))
        opcoes.Add(Tuple.Create(277, 11, "Mandarim"))
        opcoes.Add(Tuple.Create(277, 11, "Educação Moral e Religiosa"))

        opcoes.Add(Tuple.Create(277, 12, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(277, 13, "Educação Moral e Religiosa"))

        'Science and technology
        opcoes.Add(Tuple.Create(278, 14, "Biologia e Geologia"))
        opcoes.Add(Tuple.Create(278, 14, "Física e Química A"))
        opcoes.Add(Tuple.Create(278, 14, "Geometria Descritiva A"))
        opcoes.Add(Tuple.Create(278, 14, "Educação Moral e Religiosa"))

        opcoes.Add(Tuple.Create(278, 15, "Educação Moral e Religiosa"))

        opcoes.Add(Tuple.Create(278, 16, "Biologia"))
        opcoes.Add(Tuple.Create(278, 16, "Física"))
        opcoes.Add(Tuple.Create(278, 16, "Geologia"))
        opcoes.Add(Tuple.Create(278, 16, "Química"))
        opcoes.Add(Tuple.Create(278, 16, "Antropologia"))
        opcoes.Add(Tuple.Create(278, 16, "Aplicações Informáticas B"))
        opcoes.Add(Tuple.Create(278, 16, "Ciência Política"))
        opcoes.Add(Tuple.Create(278, 16, "Clássicos da Literatura"))
        opcoes.Add(Tuple.Create(278, 16, "Direito"))
        opcoes.Add(Tuple.Create(278, 16, "Economia C"))
        opcoes.Add(Tuple.Create(278, 16, "Filosofia A"))
        opcoes.Add(Tuple.Create(278, 16, "Geografia C"))
        opcoes.Add(Tuple.Create(278, 16, "Grego"))
        opcoes.Add(Tuple.Create(278, 16, "Inglês"))
        opcoes.Add(Tuple.Create(278, 16, "Francês"))
        opcoes.Add(Tuple.Create(278, 16, "Espanhol"))
        opcoes.Add(Tuple.Create(278, 16, "Mandarim"))
        opcoes.Add(Tuple.Create(278, 16, "Alemão"))
        opcoes.Add(Tuple.Create(278, 16, "Psicologia B"))
        opcoes.Add(Tuple.Create(278, 16, "Educação Moral e Religiosa"))

        opcoes.Add(Tuple.Create(200, 14, "Biologia e Geologia"))
        opcoes.Add(Tuple.Create(200, 14, "Física e Química A"))
        opcoes.Add(Tuple.Create(200, 14, "Geometria Descritiva A"))
        opcoes.Add(Tuple.Create(200, 14, "Educação Moral e Religiosa"))

        opcoes.Add(Tuple.Create(200, 15, "Educação Moral e Religiosa"))

        opcoes.Add(Tuple.Create(200, 16, "Biologia"))
        opcoes.Add(Tuple.Create(200, 16, "Física"))
        opcoes.Add(Tuple.Create(200, 16, "Geologia"))
        opcoes.Add(Tuple.Create(200, 16, "Química"))
        opcoes.Add(Tuple.Create(200, 16, "Antropologia"))
        opcoes.Add(Tuple.Create(200, 16, "Aplicações Informáticas B"))
        opcoes.Add(Tuple.Create(200, 16, "Ciência Política"))
        opcoes.Add(Tuple.Create(200, 16, "Clássicos da Literatura"))
        opcoes.Add(Tuple.Create(200, 16, "Direito"))
        opcoes.Add(Tuple.Create(200, 16, "Economia C"))
        opcoes.Add(Tuple.Create(200, 16, "Filosofia A"))
        opcoes.Add(Tuple.Create(200, 16, "Geografia C"))
        opcoes.Add(Tuple.Create(200, 16, "Grego"))
        opcoes.Add(Tuple.Create(200, 16, "Inglês"))
        opcoes.Add(Tuple.Create(200, 16, "Francês"))
        opcoes.Add(Tuple.Create(200, 16, "Espanhol"))
        opcoes.Add(Tuple.Create(200, 16, "Alemão"))
        opcoes.Add(Tuple.Create(200, 16, "Mandarim"))
        opcoes.Add(Tuple.Create(200, 16, "Psicologia B"))
        opcoes.Add(Tuple.Create(200, 16, "Educação Moral e Religiosa"))


        opcoes.Add(Tuple.Create(200, 14, "Biologia e Geologia"))
        opcoes.Add(Tuple.Create(200, 14, "Física e Química A"))
        opcoes.Add(Tuple.Create(200, 14, "Geometria Descritiva A"))
        opcoes.Add(Tuple.Create(200, 14, "Educação Moral e Religiosa"))

        opcoes.Add(Tuple.Create(200, 15, "Educação Moral e Religiosa"))

        opcoes.Add(Tuple.Create(200, 16, "Biologia"))
        opcoes.Add(Tuple.Create(200, 16, "Física"))
        opcoes.Add(Tuple.Create(200, 16, "Geologia"))
        opcoes.Add(Tuple.Create(200, 16, "Química"))
        opcoes.Add(Tuple.Create(200, 16, "Antropologia"))
        opcoes.Add(Tuple.Create(200, 16, "Aplicações Informáticas B"))
        opcoes.Add(Tuple.Create(200, 16, "Ciência Política"))
        opcoes.Add(Tuple.Create(200, 16, "Clássicos da Literatura"))
        opcoes.Add(Tuple.Create(200, 16, "Direito"))
        opcoes.Add(Tuple.Create(200, 16, "Economia C"))
        opcoes.Add(Tuple.Create(200, 16, "Filosofia A"))
        opcoes.Add(Tuple.Create(200, 16, "Geografia C"))
        opcoes.Add(Tuple.Create(200, 16, "Grego"))
        opcoes.Add(Tuple.Create(200, 16, "Inglês"))
        opcoes.Add(Tuple.Create(200, 16, "Francês"))
        opcoes.Add(Tuple.Create(200, 16, "Espanhol"))
        opcoes.Add(Tuple.Create(200, 16, "Alemão"))
        opcoes.Add(Tuple.Create(200, 16, "Mandarim"))
        opcoes.Add(Tuple.Create(200, 16, "Psicologia B"))
        opcoes.Add(Tuple.Create(200, 16, "Educação Moral e Religiosa"))

        'Socioeconomics
        opcoes.Add(Tuple.Create(279, 14, "Economia A"))
        opcoes.Add(Tuple.Create(279, 14, "Geografia A"))
        opcoes.Add(Tuple.Create(279, 14, "História B"))
        opcoes.Add(Tuple.Create(279, 14, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(279, 15, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(279, 16, "Economia C"))
        opcoes.Add(Tuple.Create(279, 16, "Geografia C"))
        opcoes.Add(Tuple.Create(279, 16, "Sociologia"))
        opcoes.Add(Tuple.Create(279, 16, "Química"))
        opcoes.Add(Tuple.Create(279, 16, "Antropologia"))
        opcoes.Add(Tuple.Create(279, 16, "Aplicações Informáticas B"))
        opcoes.Add(Tuple.Create(279, 16, "Ciência Política"))
        opcoes.Add(Tuple.Create(279, 16, "Clássicos da Literatura"))
        opcoes.Add(Tuple.Create(279, 16, "Direito"))
        opcoes.Add(Tuple.Create(279, 16, "Filosofia A"))
        opcoes.Add(Tuple.Create(279, 16, "Grego"))
        opcoes.Add(Tuple.Create(279, 16, "Inglês"))
        opcoes.Add(Tuple.Create(279, 16, "Francês"))
        opcoes.Add(Tuple.Create(279, 16, "Espanhol"))
        opcoes.Add(Tuple.Create(279, 16, "Alemão"))
        opcoes.Add(Tuple.Create(279, 16, "Mandarim"))
        opcoes.Add(Tuple.Create(279, 16, "Psicologia B"))
        opcoes.Add(Tuple.Create(279, 16, "Educação Moral e Religiosa"))

        opcoes.Add(Tuple.Create(201, 14, "Economia A"))
        opcoes.Add(Tuple.Create(201, 14, "Geografia A"))
        opcoes.Add(Tuple.Create(201, 14, "História B"))
        opcoes.Add(Tuple.Create(201, 14, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(201, 15, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(201, 16, "Economia C"))
        opcoes.Add(Tuple.Create(201, 16, "Geografia C"))
        opcoes.Add(Tuple.Create(201, 16, "Sociologia"))
        opcoes.Add(Tuple.Create(201, 16, "Química"))
        opcoes.Add(Tuple.Create(201, 16, "Antropologia"))
        opcoes.Add(Tuple.Create(201, 16, "Aplicações Informáticas B"))
        opcoes.Add(Tuple.Create(201, 16, "Ciência Política"))
        opcoes.Add(Tuple.Create(201, 16, "Clássicos da Literatura"))
        opcoes.Add(Tuple.Create(201, 16, "Direito"))
        opcoes.Add(Tuple.Create(201, 16, "Filosofia A"))
        opcoes.Add(Tuple.Create(201, 16, "Grego"))
        opcoes.Add(Tuple.Create(201, 16, "Inglês"))
        opcoes.Add(Tuple.Create(201, 16, "Francês"))
        opcoes.Add(Tuple.Create(201, 16, "Espanhol"))
        opcoes.Add(Tuple.Create(201, 16, "Alemão"))
        opcoes.Add(Tuple.Create(201, 16, "Mandarim"))
        opcoes.Add(Tuple.Create(201, 16, "Psicologia B"))


        opcoes.Add(Tuple.Create(201, 14, "Educação Moral e Religiosa"))

        'Langauge and humanities

        opcoes.Add(Tuple.Create(280, 14, "Geografia A"))
        opcoes.Add(Tuple.Create(280, 14, "Latim A"))
        opcoes.Add(Tuple.Create(280, 14, "Inglês"))
        opcoes.Add(Tuple.Create(280, 14, "Francês"))
        opcoes.Add(Tuple.Create(280, 14, "Espanhol"))
        opcoes.Add(Tuple.Create(280, 14, "Alemão"))
        opcoes.Add(Tuple.Create(280, 14, "Mandarim"))
        opcoes.Add(Tuple.Create(280, 14, "Literatura Portuguesa"))
        opcoes.Add(Tuple.Create(280, 14, "Matemática Aplicada às Ciências Sociais"))
        opcoes.Add(Tuple.Create(280, 14, "Educação Moral e Religiosa"))

        opcoes.Add(Tuple.Create(280, 15, "Educação Moral e Religiosa"))

        opcoes.Add(Tuple.Create(280, 16, "Filosofia A"))
        opcoes.Add(Tuple.Create(280, 16, "Geografia C"))
        opcoes.Add(Tuple.Create(280, 16, "Latim B"))
        opcoes.Add(Tuple.Create(280, 16, "Inglês"))
        opcoes.Add(Tuple.Create(280, 16, "Francês"))
        opcoes.Add(Tuple.Create(280, 16, "Espanhol"))
        opcoes.Add(Tuple.Create(280, 16, "Alemão"))
        opcoes.Add(Tuple.Create(280, 16, "Mandarim"))
        opcoes.Add(Tuple.Create(280, 16, "Literatura de Língua Portuguesa"))
        opcoes.Add(Tuple.Create(280, 16, "Psicologia B"))

        opcoes.Add(Tuple.Create(280, 16, "Sociologia"))
        opcoes.Add(Tuple.Create(280, 16, "Antropologia"))
        opcoes.Add(Tuple.Create(280, 16, "Aplicações Informáticas B"))
        opcoes.Add(Tuple.Create(280, 16, "Ciência Política"))
        opcoes.Add(Tuple.Create(280, 16, "Clássicos da Literatura"))
        opcoes.Add(Tuple.Create(280, 16, "Direito"))
        opcoes.Add(Tuple.Create(280, 16, "Economia C"))
        opcoes.Add(Tuple.Create(280, 16, "Grego"))
        opcoes.Add(Tuple.Create(280, 16, "Educação Moral e Religiosa"))


        opcoes.Add(Tuple.Create(202, 14, "Geografia A"))
        opcoes.Add(Tuple.Create(202, 14, "Latim A"))
        opcoes.Add(Tuple.Create(202, 14, "Inglês"))
        opcoes.Add(Tuple.Create(202, 14, "Francês"))
        opcoes.Add(Tuple.Create(202, 14, "Espanhol"))
        opcoes.Add(Tuple.Create(202, 14, "Alemão"))
        opcoes.Add(Tuple.Create(202, 14, "Mandarim"))
        opcoes.Add(Tuple.Create(202, 14, "Literatura Portuguesa"))
        opcoes.Add(Tuple.Create(202, 14, "Matemática Aplicada às Ciências Sociais"))
        opcoes.Add(Tuple.Create(202, 14, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(202, 15, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(202, 16, "Filosofia A"))
        opcoes.Add(Tuple.Create(202, 16, "Geografia C"))
        opcoes.Add(Tuple.Create(202, 16, "Latim B"))
        opcoes.Add(Tuple.Create(202, 16, "Inglês"))
        opcoes.Add(Tuple.Create(202, 16, "Francês"))
        opcoes.Add(Tuple.Create(202, 16, "Espanhol"))
        opcoes.Add(Tuple.Create(202, 16, "Alemão"))
        opcoes.Add(Tuple.Create(202, 16, "Mandarim"))
        opcoes.Add(Tuple.Create(202, 16, "Literatura de Língua Portuguesa"))
        opcoes.Add(Tuple.Create(202, 16, "Psicologia B"))

        opcoes.Add(Tuple.Create(202, 16, "Sociologia"))
        opcoes.Add(Tuple.Create(202, 16, "Antropologia"))
        opcoes.Add(Tuple.Create(202, 16, "Aplicações Informáticas B"))
        opcoes.Add(Tuple.Create(202, 16, "Ciência Política"))
        opcoes.Add(Tuple.Create(202, 16, "Clássicos da Literatura"))
        opcoes.Add(Tuple.Create(202, 16, "Direito"))
        opcoes.Add(Tuple.Create(202, 16, "Economia C"))
        opcoes.Add(Tuple.Create(202, 16, "Grego"))
        opcoes.Add(Tuple.Create(202, 16, "Educação Moral e Religiosa"))

        'Arts
        opcoes.Add(Tuple.Create(281, 14, "Geometria Descritiva A"))
        opcoes.Add(Tuple.Create(281, 14, "Matemática B"))
        opcoes.Add(Tuple.Create(281, 14, "História da Cultura e das Artes"))
        opcoes.Add(Tuple.Create(281, 14, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(281, 15, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(281, 16, "Oficina de Artes"))
        opcoes.Add(Tuple.Create(281, 16, "Oficina de Multimédia B"))
        opcoes.Add(Tuple.Create(281, 16, "Materiais e Tecnologias"))

        opcoes.Add(Tuple.Create(281, 16, "Antropologia"))
        opcoes.Add(Tuple.Create(281, 16, "Aplicações Informáticas B"))
        opcoes.Add(Tuple.Create(281, 16, "Ciência Política"))
        opcoes.Add(Tuple.Create(281, 16, "Clássicos da Literatura"))
        opcoes.Add(Tuple.Create(281, 16, "Direito"))
        opcoes.Add(Tuple.Create(281, 16, "Economia C"))
        opcoes.Add(Tuple.Create(281, 16, "Filosofia A"))
        opcoes.Add(Tuple.Create(281, 16, "Geografia C"))
        opcoes.Add(Tuple.Create(281, 16, "Grego"))
        opcoes.Add(Tuple.Create(281, 16, "Inglês"))
        opcoes.Add(Tuple.Create(281, 16, "Francês"))
        opcoes.Add(Tuple.Create(281, 16, "Espanhol"))
        opcoes.Add(Tuple.Create(281, 16, "Alemão"))
        opcoes.Add(Tuple.Create(281, 16, "Mandarim"))
        opcoes.Add(Tuple.Create(281, 16, "Psicologia B"))
        opcoes.Add(Tuple.Create(281, 16, "Educação Moral e Religiosa"))

        opcoes.Add(Tuple.Create(203, 14, "Geometria Descritiva A"))
        opcoes.Add(Tuple.Create(203, 14, "Matemática B"))
        opcoes.Add(Tuple.Create(203, 14, "História da Cultura e das Artes"))
        opcoes.Add(Tuple.Create(203, 14, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(203, 15, "Educação Moral e Religiosa"))
        opcoes.Add(Tuple.Create(203, 16, "Oficina de Artes"))
        opcoes.Add(Tuple.Create(203, 16, "Oficina de Multimédia B"))
        opcoes.Add(Tuple.Create(203, 16, "Materiais e Tecnologias"))
        opcoes.Add(Tuple.Create(203, 16, "Antropologia"))
        opcoes.Add(Tuple.Create(203, 16, "Aplicações Informáticas B"))
        opcoes.Add(Tuple.Create(203, 16, "Ciência Política"))
        opcoes.Add(Tuple.Create(203, 16, "Clássicos da Literatura"))
        opcoes.Add(Tuple.Create(203, 16, "Direito"))
        opcoes.Add(Tuple.Create(203, 16, "Economia C"))
        opcoes.Add(Tuple.Create(203, 16, "Filosofia A"))
        opcoes.Add(Tuple.Create(203, 16, "Geografia C"))
        opcoes.Add(Tuple.Create(203, 16, "Grego"))
        opcoes.Add(Tuple.Create(203, 16, "Inglês"))
        opcoes.Add(Tuple.Create(203, 16, "Francês"))
        opcoes.Add(Tuple.Create(203, 16, "Espanhol"))
        opcoes.Add(Tuple.Create(203, 16, "Alemão"))
        opcoes.Add(Tuple.Create(203, 16, "Mandarim"))
        opcoes.Add(Tuple.Create(203, 16, "Psicologia B"))
        opcoes.Add(Tuple.Create(203, 16, "Educação Moral e Religiosa"))


        ' Three years × 16 artistic course codes add 48 entries.
        For Each ano In {14, 15, 16}
            For Each curso In {340, 341, 342, 343, 344, 345, 346, 347, 639, 640, 641, 642, 643, 644, 645, 646}
                opcoes.Add(Tuple.Create(curso, ano, "Educação Moral e Religiosa"))
            Next
        Next

        Return opcoes

    End Function

    ''' <summary>
    ''' Professional courses (codes above 5000) in a secondary year always get Inglês and Francês
    ''' without consulting the table. Every other course and year pair is filtered from
    ''' InitOpcoesPorCursoAno. For example, course 277 in year 11 returns Francês, Espanhol, Alemão,
    ''' Mandarim and Educação Moral e Religiosa, and an unknown pair returns an empty list.
    ''' </summary>
    Public Shared Function DaOpcoes(codAno As Integer, codCurso As Integer) As List(Of Tuple(Of Integer, Integer, String))

        If codCurso > 5000 And codAno.IsIn({14, 15, 16}) Then
            Dim op As New List(Of Tuple(Of Integer, Integer, String))
            op.Add(Tuple.Create(codCurso, codAno, "Inglês"))
            op.Add(Tuple.Create(codCurso, codAno, "Francês"))
            Return op
        End If

        Return InitOpcoesPorCursoAno.Where(Function(x) x.Item1 = codCurso AndAlso x.Item2 = codAno).ToList()
    End Function
#End Region

#Region "Calculos"

    ''' <summary>
    ''' Age on 15 September of anoLetivo + 1, computed by UtilService.CalculaIdade. Callers pass the
    ''' current school year to get the age at the start of the following one.
    ''' </summary>
    Public Shared Function IdadeEm15DeSetembro(dataNascimento As DateTime, anoLetivo As Integer) As Integer
        Dim data15Set As New DateTime(anoLetivo + 1, 9, 15)
        Dim calc As New InovarServices.GLOBAL_.UtilService()
        Return calc.CalculaIdade(dataNascimento, data15Set)
    End Function

    ''' <summary>
    ''' Same calculation as IdadeEm15DeSetembro, but on 31 December of anoletivo + 1.
    ''' </summary>
    Public Shared Function IdadeEm31DeDezembro(dataNascimento As DateTime, anoletivo As Integer) As Integer
        Dim data31Dez As New DateTime(anoletivo + 1, 12, 31)
        Dim calc As New InovarServices.GLOBAL_.UtilService()
        Return calc.CalculaIdade(dataNascimento, data31Dez)
    End Function
#End Region


    ''' <summary>
    ''' Extracts a postal code from free text. The first run of four digits, a hyphen and three
    ''' digits wins. Failing that, the first run of four digits gets -000 appended; otherwise, and
    ''' for Nothing, the result is an empty string. For example, Vila 1234-567 gives 1234-567, and
    ''' 1234 Vila gives 1234-000.
    ''' </summary>
    Public Shared Function DaCodigoPostal(codPostal As String) As String
        Dim regex = New Regex("\d{4}(-\d{3})")
        Dim regex2 = New Regex("\d{4}")
        ' The Nothing check must come before Matches, which throws ArgumentNullException on a null
        ' input.
        If codPostal Is Nothing Then Return ""
        Dim ocorrencias As MatchCollection = regex.Matches(codPostal)
        If ocorrencias.Count > 0 Then
            Return ocorrencias(0).Value
        End If
        ocorrencias = regex2.Matches(codPostal)
        If ocorrencias.Count > 0 Then
            Return ocorrencias(0).Value + "-000"
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Builds the first-preference line for a continuing pupil at the current school, choosing the
    ''' target curricular year and course. Secondary years take the course from codigoInternoCurso,
    ''' pre-school pupils aged six move to 1.º ano, and other years take the course of the target
    ''' year from CursosPorAno. A non-repeating pupil from 1.º ano upwards moves one year up.
    ''' anoLetivo is the target year, so anoLetivo - 1 in the age checks measures age on 15
    ''' September of that target year.
    ''' </summary>
    Public Shared Function CriaEscolaParaAlunoInterno2(FK_Ano As Integer, _
                                                    Repetente As Boolean, _
                                                   escolaMisi As Escolas_Misi,
                                                   codigoAgrupamento As Integer,
                                                    pkMatricula As Integer,
                                                    dataNascimento As DateTime,
                                                    anoLetivo As Integer,
                                                   ByVal codigoInternoCurso As Integer) As CandidaturaLinha

        Dim lDisc As New List(Of String)

        'LINHA DA CANDIDATURA


        Dim linha As New CandidaturaLinha()

        Dim nAnoCurr As Integer = FK_Ano

        ' Codes 1 to 4 are folded into 1 so the AnosCurriculares lookup below finds an entry.
        If nAnoCurr.IsIn({1, 2, 3, 4}) Then
            nAnoCurr = 1
        End If

        linha.CodigoAgrupamento = codigoAgrupamento
        linha.CodigoEscola = escolaMisi.Cod_Escola
        ' Only a record loaded from the database supplies NomeEscola; a hand-built Escolas_Misi
        ' leaves it unset.
        If Not escolaMisi.IsNew Then
            linha.NomeEscola = escolaMisi.Nome.ToString()
        End If

        linha.OrdemPreferencia = 1

        ' Starts with the current year; the branches below overwrite it with the target year where
        ' the pupil moves.
        Dim anoC As Tuple(Of Integer, String) = AnosCurriculares().FirstOrDefault(Function(x) x.Item1 = nAnoCurr)
        linha.AnoCurricular = anoC.Item1
        linha.AnoDescricao = anoC.Item2
        linha.Validada = False
        linha.AnoLetivo = anoLetivo


        ' Secondary: the internal course code is normalised by ConverteCodigoInternoCurso before
        ' the lookup, and element (0) requires the result to exist in Cursos. A passing pupil
        ' moves one year up. For code 16 there is no code 17 in AnosCurriculares, which is why
        ' TrataAlunos2 skips 12.º ano pupils who pass.
        If nAnoCurr >= 14 Then
            'DADOS DO CURSO
            Dim curs As Tuple(Of Integer, String) = CursosPorCodigo(ConverteCodigoInternoCurso(codigoInternoCurso))(0)
            linha.NomeCurso = curs.Item2
            linha.CodigoCurso = curs.Item1
            If Not Repetente Then
                nAnoCurr = nAnoCurr + 1
                Dim anoSeg As Tuple(Of Integer, String) = AnosCurriculares().FirstOrDefault(Function(x) x.Item1 = nAnoCurr)

                linha.AnoCurricular = anoSeg.Item1
                linha.AnoDescricao = anoSeg.Item2
            End If

        ElseIf nAnoCurr >= 1 And nAnoCurr <= 4 And IdadeEm15DeSetembro(dataNascimento, anoLetivo - 1) >= 6 Then
            ' Pre-school pupil who is at least six on 15 September of the target year: the line
            ' moves to 1.º ano (code 5) with course 521, whether or not Repetente is set.
            Dim curs As Tuple(Of Integer, String) = CursosPorAno(5)(0)
            Dim anoSeg As Tuple(Of Integer, String) = AnosCurriculares().FirstOrDefault(Function(x) x.Item1 = 5)

            linha.AnoCurricular = anoSeg.Item1
            linha.AnoDescricao = anoSeg.Item2
            linha.NomeCurso = curs.Item2
            linha.CodigoCurso = curs.Item1
        ElseIf nAnoCurr = 5 And IdadeEm15DeSetembro(dataNascimento, anoLetivo - 1) >= 6 Then
            ' 1.º ano pupil aged six or more gets course 521. A pass moves the line to 2.º ano
            ' (code 6), while a repeat keeps code 5. A 1.º ano pupil under six reaches the final
            ' branch instead, which advances the same way with the same course.
            Dim curs As Tuple(Of Integer, String) = CursosPorAno(5)(0)
            Dim anoSeg As Tuple(Of Integer, String) = AnosCurriculares().FirstOrDefault(Function(x) x.Item1 = 5)

            linha.AnoCurricular = anoSeg.Item1
            linha.AnoDescricao = anoSeg.Item2
            linha.NomeCurso = curs.Item2
            linha.CodigoCurso = curs.Item1

            If Not Repetente Then
                nAnoCurr = nAnoCurr + 1
                Dim anoS As Tuple(Of Integer, String) = AnosCurriculares().FirstOrDefault(Function(x) x.Item1 = nAnoCurr)

                linha.AnoCurricular = anoS.Item1
                linha.AnoDescricao = anoS.Item2
            End If

        ElseIf nAnoCurr > 1 And nAnoCurr <= 4 Then
            Dim curs As Tuple(Of Integer, String) = CursosPorAno(2)(0)
            linha.NomeCurso = curs.Item2
            linha.CodigoCurso = curs.Item1
        Else
            ' Remaining cases: pre-school pupils under six stay at code 1 with course 480, and
            ' years from 1.º ano up advance by one unless repeating, taking the course of the
            ' target year. For example, a passing 4.º ano pupil (code 8) gets code 9, 5.º ano,
            ' with course 276, 2.º ciclo.
            If Not Repetente AndAlso nAnoCurr >= 5 Then
                nAnoCurr = nAnoCurr + 1
                Dim anoSeg As Tuple(Of Integer, String) = AnosCurriculares().FirstOrDefault(Function(x) x.Item1 = nAnoCurr)

                linha.AnoCurricular = anoSeg.Item1
                linha.AnoDescricao = anoSeg.Item2
            End If
            Dim curs As Tuple(Of Integer, String) = CursosPorAno(nAnoCurr)(0)
            linha.CodigoCurso = curs.Item1
            linha.NomeCurso = curs.Item2
        End If

        ' Educação Moral e Religiosa is wanted when the current enrolment has it.
        Dim temMoral As Boolean = (New MatriculaService).VerificarMatriculaTemMoral(pkMatricula)

        If temMoral Then
            linha.DisciplinasDesejadas.Add("Educação Moral e Religiosa")
        End If
        ' With more than one foreign language, the entry keyed LEII is taken as the second
        ' language. That key must then exist, or the indexer throws KeyNotFoundException.
        Dim linguasEstrangeiras As Dictionary(Of String, InovarServices.EnsinoBasico.MatriculaService.LinguaEstrangeira) = (New MatriculaService).GetLinguasEstrangeiras(pkMatricula)
        If linguasEstrangeiras.Count > 1 Then
            linha.DisciplinasDesejadas.Add(linguasEstrangeiras("LEII").Disciplina)
        End If

        ' A single blank subject is normalised to an empty string, and an empty list gets one
        ' empty entry, so DisciplinasDesejadas never leaves this method empty.
        If linha.DisciplinasDesejadas.Count = 1 AndAlso String.IsNullOrWhiteSpace(linha.DisciplinasDesejadas.First()) Then
            linha.DisciplinasDesejadas(0) = ""
        End If

        If linha.DisciplinasDesejadas.Count = 0 Then
            linha.DisciplinasDesejadas.Add("")
        End If
        Return linha

    End Function

    ''' <summary>
    ''' Turns up to three id#text values into a comma-separated list of discipline names.
    ''' SplitOnFirst, from ServiceStack.Text, splits at the first # only; the part before it is used
    ''' when numeric, and 0 is used otherwise. The names of all three ids come from one query, and
    ''' every positive id must be in that result, because its name is read directly. For example, an
    ''' empty first and third argument with 12#x as the second gives a comma followed by the name of
    ''' discipline 12.
    ''' </summary>
    Private Shared Function RetornaDisciplinas(disc1 As String, disc2 As String, disc3 As String) As String
        Dim vStrLista As String = ""
        Dim vDisca() As String = disc1.SplitOnFirst("#")
        Dim vDiscb() As String = disc2.SplitOnFirst("#")
        Dim vDiscc() As String = disc3.SplitOnFirst("#")
        Dim iDisc1 As Integer = 0
        Dim iDisc2 As Integer = 0
        Dim iDisc3 As Integer = 0

        If vDisca.Length > 0 Then
            If IsNumeric(vDisca(0)) Then
                iDisc1 = CInt(vDisca(0))
            End If
        End If

        If vDiscb.Length > 0 Then
            If IsNumeric(vDiscb(0)) Then
                iDisc2 = CInt(vDiscb(0))
            End If
        End If

        If vDiscc.Length > 0 Then
            If IsNumeric(vDiscc(0)) Then
                iDisc3 = CInt(vDiscc(0))
            End If
        End If

        Dim rt As List(Of DALENSINOBASICO.Disciplina) = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, DALENSINOBASICO.Disciplina.Columns.NomeExtenso) _
                             .From(DALENSINOBASICO.Disciplina.Schema) _
                             .Where(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina) _
                             .In(iDisc1, iDisc2, iDisc3) _
                             .ExecuteAsCollection(Of DALENSINOBASICO.DisciplinaCollection)() _
                             .ToList()

        If iDisc1 > 0 Then

            vStrLista = rt.FirstOrDefault(Function(x) x.Pk_Disciplina = iDisc1).NomeExtenso
        End If
        If iDisc2 > 0 Then

            vStrLista = vStrLista & "," & rt.FirstOrDefault(Function(x) x.Pk_Disciplina = iDisc2).NomeExtenso
        End If
        If iDisc3 > 0 Then

            vStrLista = vStrLista & "," & rt.FirstOrDefault(Function(x) x.Pk_Disciplina = iDisc3).NomeExtenso
        End If

        Return vStrLista

    End Function


    ''' <summary>
    ''' Normalises internal course codes to Cursos codes. 200–203 become 278–281 in order, and
    ''' 613–616 become 278, 281, 280 and 279. 639–646 become the artistic codes 340–347, and any
    ''' other code, including the professional ones above 5000, is returned unchanged. For example,
    ''' 615 becomes 280, Línguas e Humanidades.
    ''' </summary>
    Private Shared Function ConverteCodigoInternoCurso(codInterno As Integer) As Integer
        If codInterno = 200 Then Return 278
        If codInterno = 203 Then Return 281
        If codInterno = 202 Then Return 280
        If codInterno = 201 Then Return 279

        If codInterno = 613 Then Return 278 'Ciencias
        If codInterno = 614 Then Return 281 'Artes
        If codInterno = 615 Then Return 280 'Linguas
        If codInterno = 616 Then Return 279 'Socioeco

        If codInterno = 639 Then Return 340 'Artisticos
        If codInterno = 640 Then Return 341
        If codInterno = 641 Then Return 342
        If codInterno = 642 Then Return 343
        If codInterno = 643 Then Return 344
        If codInterno = 644 Then Return 345
        If codInterno = 645 Then Return 346
        If codInterno = 646 Then Return 347

        Return codInterno
    End Function

#Region "proveniencia"
    ''' <summary>
    ''' Classifies where a pupil comes from, given the municipality and a code that may be an
    ''' agrupamento or a school. Public schools are found first by Agrup_Id, then by their own code,
    ''' and the first one's Freguesia gives the four-digit municipality prefix. Private schools are
    ''' checked only if the public path gives no answer, using the prefix of their Codigo. For
    ''' example, municipality 1106 and a public school whose Freguesia starts with 1106 give Escola
    ''' pública do concelho; no match or a non-numeric prefix gives Sem proveniência.
    ''' </summary>
    Public Shared Function RetornaProveniencia(codigoMunicipio As Integer, codigoAgrupamentoMisi As Integer) As String

        Dim esc As List(Of Escolas_Misi) = DALENSINOBASICO.DB.Select().From(Escolas_Misi.Schema) _
                .Where(Escolas_Misi.Columns.Agrup_Id).IsEqualTo(codigoAgrupamentoMisi).ExecuteAsCollection(Of Escolas_MisiCollection)().ToList()

        ' Falls back to the code as a school code only when no school lists it as Agrup_Id, so an
        ' agrupamento reading of the code takes precedence.
        If Not esc.Any() Then
            esc = DALENSINOBASICO.DB.Select().From(Escolas_Misi.Schema) _
                .Where(Escolas_Misi.Columns.Cod_Escola).IsEqualTo(codigoAgrupamentoMisi).ExecuteAsCollection(Of Escolas_MisiCollection)().ToList()
        End If

        Dim escPriv As List(Of EscolasPrivado_Misi) = DALENSINOBASICO.DB.Select().From(EscolasPrivado_Misi.Schema) _
                .Where(EscolasPrivado_Misi.Columns.Codigo).IsEqualTo(codigoAgrupamentoMisi).ExecuteAsCollection(Of EscolasPrivado_MisiCollection)().ToList()

        If esc.Count > 0 Then
            ' Substring(0, 4) needs a Freguesia of at least four characters; a shorter one makes
            ' it throw ArgumentOutOfRangeException.
            Dim prefixo As String = esc(0).Freguesia.Substring(0, 4)


            If IsNumeric(prefixo) Then
                Dim codMunEscola As Integer = CInt(prefixo)
                If codMunEscola = codigoMunicipio Then
                    Return "Escola pública do concelho"
                ElseIf codMunEscola <> codigoMunicipio Then
                    Return "Escola pública fora do concelho"
                End If
            End If
        End If

        If escPriv.Count > 0 Then
            ' Reached only when the public path found no school or its prefix was not numeric.
            Dim prefixo As String = escPriv(0).Codigo.Substring(0, 4)


            If IsNumeric(prefixo) Then
                Dim codMunEscola As Integer = CInt(prefixo)
                If codMunEscola = codigoMunicipio Then
                    Return "Escola privada do concelho"
                ElseIf codMunEscola <> codigoMunicipio Then
                    Return "Escola privada fora do concelho"
                End If
            End If

        End If

        Return "Sem proveniência"

    End Function

    ''' <summary>
    ''' Returns the four-character municipality prefix for a school code. It takes the prefix from
    ''' the public school's Freguesia as stored, or from the private school's Codigo when that
    ''' prefix is numeric, and returns the text 0 when neither gives one. Unlike
    ''' RetornaProveniencia, the code is not tried as an agrupamento.
    ''' </summary>
    Public Shared Function RetornaMunicipioDaEscola(codigoEscolaMisi As Integer) As String
        Dim esc As List(Of Escolas_Misi) = DALENSINOBASICO.DB.Select().From(Escolas_Misi.Schema) _
                .Where(Escolas_Misi.Columns.Cod_Escola).IsEqualTo(codigoEscolaMisi).ExecuteAsCollection(Of Escolas_MisiCollection)().ToList()

        Dim escPriv As List(Of EscolasPrivado_Misi) = DALENSINOBASICO.DB.Select().From(EscolasPrivado_Misi.Schema) _
                .Where(EscolasPrivado_Misi.Columns.Codigo).IsEqualTo(codigoEscolaMisi).ExecuteAsCollection(Of EscolasPrivado_MisiCollection)().ToList()

        If esc.Count > 0 Then
            Return esc(0).Freguesia.Substring(0, 4)
        End If

        If escPriv.Count > 0 Then
            Dim prefixo As String = escPriv(0).Codigo.Substring(0, 4)

            If IsNumeric(prefixo) Then
                Return prefixo
            End If

        End If

        Return "0"

    End Function



#End Region

#Region "Interação com a Central"


    ''' <summary>
    ''' Posts each header to the central NovaCandidatura endpoint and reports progress. A reply
    ''' mentioning supérflua skips the candidatura. A reply containing neither sucesso nor gravadas,
    ''' compared in lower case, triggers one resend. Every other final reply, success included, is
    ''' stored keyed by NumeroDeIdentificacao, so the result describes every candidatura that was
    ''' not superfluous.
    ''' </summary>
    Public Shared Function EnviaCandidaturasV2(codigoMunicipio As Integer,
                                                 codigoAgrupamento As Integer,
                                                 lCandidaturas As List(Of CandidaturaCab),
                                                 anoLetivo As Integer,
                                                 userName As String,
                                                 PBar As ProgrBar) As Dictionary(Of String, String)

        Dim msgNaoEnviadas As New Dictionary(Of String, String)

        Dim Total As Integer = lCandidaturas.Count()
        ' Each candidatura adds 100 / Total percent; with 4 candidaturas the progress text reads
        ' 25, 50, 75 and 100. An empty list gives an infinite Perc, but the loop never runs, so
        ' nothing is reported.
        Dim Perc As Double = 100 / Total

        ' The bar runs from 1 to Total + 1, widened to 2 for a single item, and the loop reports
        ' positions 1 to Total.
        If PBar IsNot Nothing Then PBar.SetMinMaxProgressBar(1, If(Total = 1, 2, Total + 1))

        Dim i As Integer = 1
        Dim Acumulado As Double = 0

        For Each cand In lCandidaturas
            Acumulado += Perc

            If PBar IsNot Nothing Then PBar.ReportProgress(i, "", "A processar " & Math.Round(Acumulado, 2) & "% ...")
            i += 1
            Dim rsp As MyResponse = EnviaCandidaturas(Of CandidaturaCab)(codigoMunicipio, anoLetivo, codigoAgrupamento, cand, "/api/candidaturas/NovaCandidatura", userName)


            ' The supérflua test is case-sensitive, unlike the success tests below, which
            ' lower-case the message first.
            If rsp.Mensagem.Contains("supérflua") Then
                Continue For
            End If

            If Not rsp.Mensagem.ToLower.Contains("sucesso") AndAlso Not rsp.Mensagem.ToLower.Contains("gravadas") Then
                rsp = EnviaCandidaturas(Of CandidaturaCab)(codigoMunicipio, anoLetivo, codigoAgrupamento, cand, "/api/candidaturas/NovaCandidatura", userName)

                If rsp.Mensagem.Contains("supérflua") Then
                    Continue For
                End If
            End If

            ' When two headers share an identification number, only the first message is kept. The
            ' key must not be Nothing.
            If Not msgNaoEnviadas.ContainsKey(cand.NumeroDeIdentificacao) Then
                msgNaoEnviadas(cand.NumeroDeIdentificacao) = rsp.Mensagem
            End If


        Next

        Return msgNaoEnviadas
    End Function

    ''' <summary>
    ''' Downloads a file relative to the central base URL and returns the server's Name header
    ''' together with the raw bytes. It does not check whether the central is configured, and a
    ''' reply without a Name header makes the Value access fail.
    ''' </summary>
    Public Shared Function GetFile(url As String) As Tuple(Of String, Byte())
        Dim rest As New RestSharp.RestClient(SharedFunctions.GetUrlCentral())
        Dim reques As New RestSharp.RestRequest(url, RestSharp.Method.GET)
        reques.AddCentralHeaders()
        Dim retorno As RestSharp.IRestResponse = rest.Execute(reques)
        Return New Tuple(Of String, Byte())(retorno.Headers.FirstOrDefault(Function(x) x.Name = "Name").Value.ToString, retorno.RawBytes)
    End Function


    ''' <summary>
    ''' The file travels as a multipart part named RTP with a gzip content type, and the candidatura
    ''' id and file name go as headers. The reply is not inspected.
    ''' </summary>
    Public Shared Sub EnviaAnexoRTP(idCand As Integer, file As Byte(), fileName As String, url As String)
        'necessário enviar fora do array da ficha do aluno, visto o id de matrícula e aluno nao ser conhecidos à partida
        If SharedFunctions.CentralNaoConfigurada() Then
            Throw New Exception("central de matricula não configurada.")
        End If
        Dim rest As New RestSharp.RestClient(SharedFunctions.GetUrlCentral())
        Dim reques As New RestSharp.RestRequest(url, RestSharp.Method.POST)
        reques.AddCentralHeaders()
        reques.AddHeader("MyIdCandidaturaCab", idCand.ToString())
        reques.AddHeader("MyFileName", fileName)
        reques.AddFileBytes("RTP", file, fileName, "application/x-gzip")
        rest.Execute(reques)
    End Sub

    ''' <summary>
    ''' Uses POST with no body, so the caller's url alone tells the server what to delete. The reply
    ''' is ignored.
    ''' </summary>
    Public Shared Sub DeleteAnexoRTP(url As String)
        If SharedFunctions.CentralNaoConfigurada() Then
            Throw New Exception("central de matricula não configurada.")
        End If
        Dim rest As New RestSharp.RestClient(SharedFunctions.GetUrlCentral())
        Dim reques As New RestSharp.RestRequest(url, RestSharp.Method.POST)
        reques.AddCentralHeaders()
        rest.Execute(reques)
    End Sub

    ''' <summary>
    ''' Generic POST of any object as a JSON body, with the school year and the login sent as
    ''' headers. When the reply body is empty, StatusDescription becomes the message, which gives
    ''' callers such as EnviaCandidaturasV2 the status text to search.
    ''' </summary>
    Public Shared Function EnviaCandidaturas(Of T)(codMunicipio As Integer, anoLetivo As Integer, CodigoAgrupamento As Integer, jSONCandidaturas As T, APIUrl As String, Optional username As String = "") As MyResponse
        If SharedFunctions.CentralNaoConfigurada() Then
            Throw New Exception("central de matricula não configurada.")
        End If
        Dim rest As New RestSharp.RestClient(SharedFunctions.GetUrlCentral())
        Dim reques As New RestSharp.RestRequest(APIUrl, RestSharp.Method.POST)
        reques.AddCentralHeaders()
        reques.AddHeader("AnoLetivo", anoLetivo.ToString())
        reques.AddHeader("loginInovar", username)
        reques.AddJsonBody(jSONCandidaturas)
        Dim retorno As RestSharp.IRestResponse = rest.Execute(reques)
        Dim Mensagem As String = retorno.Content
        If String.IsNullOrEmpty(retorno.Content) Then
            Mensagem = retorno.StatusDescription
        End If
        Return New MyResponse() With {.Status = retorno.StatusCode, .Mensagem = Mensagem}
    End Function


    ''' <summary>
    ''' Builds an ApagaCandidatura request, serialises it with ServiceStack.Text's ToJson, and posts
    ''' it as the raw body to the endpoint built into the client's base URL. Only the HTTP status
    ''' description is returned, not the response body.
    ''' </summary>
    Public Shared Function ApagaCandidaturaDeContinuacao(numeroIdent As String, anoLetivo As Integer,
                                                      codigoAgrupamento As Integer,
                                                      codigoMunicipio As Integer, anoCurricular As Integer, loginInovar As String) As String

        If SharedFunctions.CentralNaoConfigurada() Then
            Throw New Exception("Central de Matricula não configurada.")
        End If
        Dim apg As New ApagaCandidatura()
        apg.AnoCurricular = anoCurricular
        apg.AnoLetivo = anoLetivo
        apg.CodigoAgrupamento = codigoAgrupamento
        apg.NumeroIdentificacao = numeroIdent
        apg.LoginInovar = loginInovar
        Dim rest As New RestSharp.RestClient(SharedFunctions.GetUrlCentral() & "/api/candidaturas/ApagaCandidaturaDaEscola")
        Dim reques As New RestSharp.RestRequest(RestSharp.Method.POST)
        Dim json As String = apg.ToJson()
        reques.AddCentralHeaders()

        reques.AddHeader("accept", "application/json")
        reques.AddParameter("application/json", json, RestSharp.ParameterType.RequestBody)

        Dim retorno As RestSharp.IRestResponse = rest.Execute(reques)
        Return retorno.StatusDescription


    End Function

    ''' <summary>
    ''' DEVOLVE UM JSON COM UMA MATRICULAHASH
    ''' </summary>
    Public Shared Function EnviaPedidoComparador(codMunicipio As Integer, anoLetivo As Integer, CodigoAgrupamento As Integer, jSONPedido As String) As String
        If SharedFunctions.CentralNaoConfigurada() Then
            Throw New Exception("Central de Matricula não configurada.")
        End If
        ' The caller's JSON text is sent unchanged, and the raw reply text is returned without
        ' parsing.
        Dim rest As New RestSharp.RestClient(SharedFunctions.GetUrlCentral() & "/api/comparador/")
        Dim reques As New RestSharp.RestRequest(RestSharp.Method.POST)
        reques.AddCentralHeaders()

        reques.AddHeader("accept", "application/json")
        reques.AddParameter("application/json", jSONPedido, RestSharp.ParameterType.RequestBody)
        Dim retorno As RestSharp.IRestResponse = rest.Execute(reques)

        Return retorno.Content
    End Function


    ''' <summary>
    ''' The candidatura id is part of the URL path. The request has no body, and the reply is
    ''' ignored.
    ''' </summary>
    Public Shared Sub EnviaAdiarIngresso(idCandidatura As Integer)
        If SharedFunctions.CentralNaoConfigurada() Then
            Throw New Exception("Central de Matricula não configurada.")
        End If

        Dim rest As New RestSharp.RestClient(SharedFunctions.GetUrlCentral() & String.Format("/api/candidaturas/adiaringresso/{0}", idCandidatura))
        Dim reques As New RestSharp.RestRequest(RestSharp.Method.POST)
        reques.AddCentralHeaders()

        rest.Execute(reques)
    End Sub

    ''' <summary>
    ''' Sends the annotation as an UpdatePropCandidatura (IdCandidatura, Propvalue) serialised with
    ''' ToJson. Unlike ApagaCandidaturaDeContinuacao, it adds no accept header, and the reply is
    ''' ignored.
    ''' </summary>
    Public Shared Sub EnviaAnotacao(idCandidaturaCab As Integer, anotacao As String)
        If SharedFunctions.CentralNaoConfigurada() Then
            Throw New Exception("Central de Matricula não configurada.")
        End If
        Dim rest As New RestSharp.RestClient(SharedFunctions.GetUrlCentral() & "/api/candidaturas/UpdateAnotacoes")
        Dim reques As New RestSharp.RestRequest(RestSharp.Method.POST)
        Dim obj As New UpdatePropCandidatura
        obj.IdCandidatura = idCandidaturaCab
        obj.Propvalue = anotacao

        Dim json As String = obj.ToJson
        reques.AddCentralHeaders()


        reques.AddParameter("application/json", json, RestSharp.ParameterType.RequestBody)

        rest.Execute(reques)
    End Sub

    ''' <summary>
    ''' Asks the server to create a conditional line for the candidatura and returns the reply as
    ''' RestSharp deserialises it into CandidaturaLinha.
    ''' </summary>
    Public Shared Function CriaLinhaCondicional(idCandidatura As Integer, Optional username As String = "") As CandidaturaLinha
        If SharedFunctions.CentralNaoConfigurada() Then
            Throw New Exception("central de matricula não configurada.")
        End If
        Dim rest As New RestSharp.RestClient(SharedFunctions.GetUrlCentral())
        Dim reques As New RestSharp.RestRequest(String.Format("/api/candidaturas/NovaLinhaCandidaturaCondicional/{0}", idCandidatura), RestSharp.Method.POST)
        reques.AddCentralHeaders()
        Return rest.Execute(Of CandidaturaLinha)(reques).Data
    End Function

#End Region

#Region "Entries"
    ''' <summary>
    ''' Entry point for building continuation candidaturas of one curricular year. Secondary years
    ''' 14–16 use the assessment-based query, and all other years use the basic one. Both feed
    ''' TrataAlunos2 with the school map, and TrataAlunos2 decides Repetente per row from its Averb
    ''' text, so passing pupils are included as well.
    ''' </summary>
    Public Shared Function DaCandidaturasAlunosReprovados(anoLetivo As Integer, codAgrupamento As Integer, idAno As Integer) As List(Of CandidaturaCab)
        Dim lEnviar As New List(Of CandidaturaCab)

        Dim dicEscolasAgrupamento As Dictionary(Of Integer, Escolas_Misi) = RetornaEscolasMisiDoAgrupamento() 'idEscola / Escolas_Misi

        If idAno.IsIn({14, 15, 16}) Then
            lEnviar.AddRange(TrataAlunos2(DevolveMatriculasSecundario(anoLetivo, idAno), True, anoLetivo, codAgrupamento, idAno, dicEscolasAgrupamento))
        Else
            lEnviar.AddRange(TrataAlunos2(DevolveMatriculasBasico(anoLetivo, idAno), True, anoLetivo, codAgrupamento, idAno, dicEscolasAgrupamento))
        End If


        Return lEnviar

    End Function

    ''' <summary>
    ''' Returns the enrolments of one curricular year in the given school year with situation 1, 4
    ''' or 6. Code 1 widens to levels 1 to 4 so that all pre-school levels come back together. The
    ''' PKESCOLA and Averb aliases, and the other column names, are what TrataAlunos2 reads.
    ''' </summary>
    Private Shared Function DevolveMatriculasBasico(anoLetivo As Integer, codAno As Integer) As DataTable
        Dim lNiveis As List(Of Integer) = {codAno}.ToList()

        If codAno = 1 Then
            lNiveis = {1, 2, 3, 4}.ToList()
        End If

        ' Dim selecao(9) declares ten slots, indexes 0 to 9, and the distinct keyword travels
        ' inside the first column text.
        Dim selecao(9) As String
        selecao(0) = "distinct " & Matricula.Columns.Pk_Matricula
        selecao(1) = Matricula.Columns.Fk_Aluno
        selecao(2) = Matricula.Columns.Fk_Turma
        selecao(3) = Matricula.Columns.Fk_Nivel
        selecao(4) = Matricula.Columns.Cei
        selecao(5) = Matricula.Columns.ReduzTurma
        selecao(6) = Curso.Columns.Codigo_Interno
        selecao(7) = Turma.Fk_EscolaColumn.QualifiedName & " PKESCOLA"
        selecao(8) = Matricula.Columns.Fk_EncarregadoEducacao
        selecao(9) = Matricula.Columns.TransitaExtenso & " Averb"

        Return DALENSINOBASICO.DB.Select(selecao) _
            .From(Matricula.Schema) _
            .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Matricula.Fk_TurmaColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).And(Matricula.Columns.Fk_Nivel).In(lNiveis) _
            .And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 4, 6) _
            .ExecuteDataSet.Tables(0)

    End Function
    ''' <summary>
    ''' Secondary counterpart of DevolveMatriculasBasico on the BdItem.ADesenvolvimento connection.
    ''' It returns the same aliases, but Averb is the description of the secondary assessment type.
    ''' The join to M_AvaliacaoMatriculaTurma keeps only enrolments that have an assessment in their
    ''' own turma. The year and level are concatenated into the SQL text as integers.
    ''' </summary>
    Private Shared Function DevolveMatriculasSecundario(anoLetivo As Integer, idAno As Integer) As DataTable
        Return SQL.Q(BdItem.ADesenvolvimento, "Select distinct Pk_Matricula, Fk_Aluno, m.Fk_Turma, Fk_Nivel, Cei, ReduzTurma, " &
        " " & vbTab & "Codigo_Interno, M_Turma.Fk_Escola PKESCOLA," &
        vbTab & "Fk_EncarregadoEducacao," &
        vbTab & "c_TipoAvaliacaoSecundario.Descricao Averb From M_Matricula m " &
        vbTab & "Join M_Turma on m.fk_turma = pk_turma  " &
        vbTab & "Join M_OfertaCurricular oc on pk_turma = oc.fk_turma    " &
        " Join C_MatrizCurricular on oc.fk_matrizcurricular = pk_matrizcurricular    " &
        " Join c_Curso on fk_curso = pk_curso    " &
        " Join M_AvaliacaoMatriculaTurma AV on PK_Matricula = " &
        " AV.FK_Matricula and pk_turma = AV.FK_Turma    " &
        " Join c_TipoAvaliacaoSecundario on FK_AvaliacaoMatricula = Pk_TipoAvaliacaoSecundario" &
        " Where AnoLectivo = " & anoLetivo & " and Fk_Nivel = " & idAno & " and Fk_SituacaoDaMatricula In (1, 4, 6)")
    End Function

#End Region

#Region "File Sending"
    ''' <summary>
    ''' Posts a zip of files for one curricular year as a multipart part named zipper.zip; the reply
    ''' is ignored.
    ''' </summary>
    Public Shared Sub EnviaFicheiro(anoCurricular As Integer, ficheirosZip As Byte())
        If SharedFunctions.CentralNaoConfigurada() Then
            Throw New Exception("central de matricula não configurada.")
        End If
        Dim rest As New RestSharp.RestClient(SharedFunctions.GetUrlCentral())
        Dim reques As New RestSharp.RestRequest("/api/candidaturas/SendFiles", RestSharp.Method.POST)
        reques.AddCentralHeaders()
        reques.AddHeader("AnoCurricular", anoCurricular.ToString())
        reques.AddFileBytes("zipper.zip", ficheirosZip, "zipper.zip", "application/x-gzip")
        rest.Execute(reques)
    End Sub
#End Region


    ''' <summary>
    ''' Exchange type for GetHashes. Requests carry only IdMatricula, and the reply fills Hash and a
    ''' list of Oferta items, each an Ordem with its own Hash.
    ''' </summary>
    Public Class MatriculaHash
        Public Property IdMatricula As String
        Public Property Hash As String
        Public Property HashLinhas As List(Of Oferta)

        Public Class Oferta
            Public Property Ordem As Integer
            Public Property Hash As String
        End Class
    End Class

    ''' <summary>
    ''' Asks the central for the stored hashes of the given enrolment ids. An empty reply body
    ''' yields an empty list; otherwise the body is read with ServiceStack.Text's FromJson.
    ''' </summary>
    Public Shared Function GetHashes(lIdMatriculas As List(Of String)) As List(Of MatriculaHash)
        If SharedFunctions.CentralNaoConfigurada() Then
            Throw New Exception("central de matricula não configurada.")
        End If
        Dim rest As New RestSharp.RestClient(SharedFunctions.GetUrlCentral())
        Dim reques As New RestSharp.RestRequest("/api/candidaturas/GetHashesFor", RestSharp.Method.POST)
        reques.AddCentralHeaders()
        Dim lHash As New List(Of MatriculaHash)
        lIdMatriculas.ForEach(Sub(x) lHash.Add(New MatriculaHash With {.IdMatricula = x}))

        reques.AddJsonBody(lHash)
        Dim retorno As RestSharp.IRestResponse = rest.Execute(reques)
        If String.IsNullOrEmpty(retorno.Content) Then Return New List(Of MatriculaHash)
        Return retorno.Content.FromJson(Of List(Of MatriculaHash))()


    End Function

    ''' <summary>
    ''' Asks the central whether a postal code belongs to the municipality. String.Format places the
    ''' code in the URL path, and the deserialised Boolean is returned.
    ''' </summary>
    Public Shared Function CodigoPostalValidoNoMunicipio(cp As String) As Boolean
        If SharedFunctions.CentralNaoConfigurada() Then
            Throw New Exception("central de matricula não configurada.")
        End If
        Dim rest As New RestSharp.RestClient(SharedFunctions.GetUrlCentral())
        Dim reques As New RestSharp.RestRequest(String.Format("/api/areasinfluencia/ValidaCP/{0}", cp), RestSharp.Method.GET)
        reques.AddCentralHeaders()
        Dim retorno As RestSharp.IRestResponse(Of Boolean) = rest.Execute(Of Boolean)(reques)
        Return retorno.Data
    End Function


    ''' <summary>
    ''' Payload item for UpdateSchools, holding a school code and name.
    ''' </summary>
    Public Class School
        Public Property codigo As Integer
        Public Property nome As String
    End Class


    ''' <summary>
    ''' Posts sibling information for a candidatura and returns the status plus a message. As in
    ''' EnviaCandidaturas, the message falls back to StatusDescription when the body is empty.
    ''' </summary>
    Public Shared Function UpdateIrmaos(info As UpdateIrmaosAnos) As MyResponse
        If SharedFunctions.CentralNaoConfigurada() Then
            Throw New Exception("central de matricula não configurada.")
        End If
        Dim rest As New RestSharp.RestClient(SharedFunctions.GetUrlCentral())
        Dim reques As New RestSharp.RestRequest("/api/candidaturas/UpdateIrmaosCandidatura", RestSharp.Method.POST)
        reques.AddCentralHeaders()
        reques.AddJsonBody(info)
        Dim retorno As RestSharp.IRestResponse = rest.Execute(reques)
        Dim Mensagem As String = retorno.Content
        If String.IsNullOrEmpty(retorno.Content) Then
            Mensagem = retorno.StatusDescription
        End If
        Return New MyResponse() With {.Status = retorno.StatusCode, .Mensagem = Mensagem}
    End Function

    ''' <summary>
    ''' An empty or Nothing id returns before the configuration check, so that case never throws.
    ''' Otherwise a DELETE is sent, and the reply is ignored.
    ''' </summary>
    Public Shared Sub DeleteByIdPortal(idPortal As String)
        If String.IsNullOrEmpty(idPortal) Then Exit Sub
        If SharedFunctions.CentralNaoConfigurada() Then
            Throw New Exception("central de matricula não configurada.")
        End If
        Dim rest As New RestSharp.RestClient(SharedFunctions.GetUrlCentral())
        Dim reques As New RestSharp.RestRequest(String.Format("/api/candidaturas/ByIdPortal/{0}", idPortal), RestSharp.Method.DELETE)
        reques.AddCentralHeaders()
        rest.Execute(reques)
    End Sub

    ''' <summary>
    ''' An empty list returns before the configuration check, so nothing is sent and no exception is
    ''' raised. Otherwise the whole list goes as one JSON body.
    ''' </summary>
    Public Shared Sub UpdateSchools(lEscolas As List(Of School))
        If Not lEscolas.Any Then Exit Sub
        If SharedFunctions.CentralNaoConfigurada() Then
            Throw New Exception("central de matricula não configurada.")
        End If
        Dim rest As New RestSharp.RestClient(SharedFunctions.GetUrlCentral())
        Dim reques As New RestSharp.RestRequest("/api/candidaturas/UpdateSchools", RestSharp.Method.POST)
        reques.AddCentralHeaders()
        reques.AddJsonBody(lEscolas)
        rest.Execute(reques)
    End Sub


End Class
