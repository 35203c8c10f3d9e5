' Imports a portal spreadsheet of school enrolment applications and turns each row into a
' CandidaturaCab with up to five ranked school lines, keeping only the lines whose curricular year
' matches the year being imported. LoadCandidaturas drives the whole process. It first trims the
' sheet with CleanUp, then loads schools, stored hashes and previous-year enrolment data
' (GetMatriculaInfoIfExists, which calls TryToLoadIdsAlunos), and finally walks every row.
' MD5-derived GUID strings of the applicant fields and of each school choice are compared with the
' stored hashes, so rows that have not changed are skipped. Rows marked eliminated or annulled are
' deleted instead of imported. Every school code seen is sent to the service in one batch after
' the loop.
Imports System.Text
Imports InovarDal.DALMISI
Imports ManageExcel
Imports System.Security.Cryptography
Imports InovarDal.DALIDENT
Imports InovarSisoDal.CentralCandidaturas
Imports InovarMais.Core
Imports InovarMais.Core.[Shared]
Imports InovarMais.Core.Extensions
Imports InovarDal.DALENSINOBASICO
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Extensions.Data
Imports ServiceStack.Text


Public Class ImportadorXLSX

    Private Function CleanUp(dt As DataTable) As DataTable
        Dim columnsToRemove As List(Of String)
        ' Any column read later with DataRows.Try must appear in this list. CleanUp drops every
        ' other column before the rows are read.
        Dim allowedColumns = {"N Processo", "Estado Atual da Matricula", "Matricula fora de prazo", "Tipo Relacao", "Nome Completo EE", "Endereco Residencia EE",
                              "Postal Residencia EE", "Localidade Residencia EE", "Email EE", "Endereco Emprego EE", "Postal Emprego EE", "Localidade Emprego EE",
                              "N Telemovel EE", "Nome Completo Aluno", "Tipo Documento", "Nr de Documento", "Nascimento Aluno", "Endereco Aluno", "Codigo Postal Aluno",
                              "Localidade Aluno", "Codigo Escalao Abono Familia", "Pais Menores Estudantes", "Necessidades Especificas", "PEI", "Codigo Escola DGRHE 1",
                              "Nome Escola 1", "Tem Irmaos 1", "Info Irmao 1", "E E Morada Emprego 1", "Modalidade Ensino 1", "Tipo Curso 1", "Curso 1", "Ano Tipo Grau 1",
                              "Regime Ensino 1", "Nivel Ensino 1", "Disciplinas Opcao 1", "Lingua Estrangeira 1", "Lingua Estrangeira Alternativa 1", "Codigo Escola DGRHE 2",
                              "Nome Escola 2", "Tem Irmaos 2", "Info Irmao 2", "E E Morada Emprego 2", "Modalidade Ensino 2", "Tipo Curso 2", "Curso 2", "Ano Tipo Grau 2",
                              "Regime Ensino 2", "Nivel Ensino 2", "Disciplinas Opcao 2", "Lingua Estrangeira 2", "Lingua Estrangeira Alternativa 2", "Codigo Escola DGRHE 3",
                              "Nome Escola 3", "Tem Irmaos 3", "Info Irmao 3", "E E Morada Emprego 3", "Modalidade Ensino 3", "Tipo Curso 3", "Curso 3", "Ano Tipo Grau 3",
                              "Regime Ensino 3", "Nivel Ensino 3", "Disciplinas Opcao 3", "Lingua Estrangeira 3", "Lingua Estrangeira Alternativa 3", "Codigo Escola DGRHE 4",
                              "Nome Escola 4", "Tem Irmaos 4", "Info Irmao 4", "E E Morada Emprego 4", "Modalidade Ensino 4", "Tipo Curso 4", "Curso 4", "Ano Tipo Grau 4",
                              "Regime Ensino 4", "Nivel Ensino 4", "Disciplinas Opcao 4", "Lingua Estrangeira 4", "Lingua Estrangeira Alternativa 4", "Codigo Escola DGRHE 5",
                              "Nome Escola 5", "Tem Irmaos 5", "Info Irmao 5", "E E Morada Emprego 5", "Modalidade Ensino 5", "Tipo Curso 5", "Curso 5", "Ano Tipo Grau 5",
                              "Regime Ensino 5", "Nivel Ensino 5", "Disciplinas Opcao 5", "Lingua Estrangeira 5", "Lingua Estrangeira Alternativa 5", "Nome Escola Sit Anterior",
                              "Codigo Escola Misi Sit Anterior", "Codigo Agrup Misi Sit Anterior", "E E Morada Emprego 1", "E E Morada Emprego 2", "E E Morada Emprego 3",
                              "E E Morada Emprego 4", "E E Morada Emprego 5",
                              "Aceita Disciplinas Oferecidas 1", "Aceita Disciplinas Oferecidas 2", "Aceita Disciplinas Oferecidas 3",
                              "Aceita Disciplinas Oferecidas 4", "Aceita Disciplinas Oferecidas 5"}.ToList

        ' Names are collected first and removed afterwards, because removing columns from
        ' dt.Columns inside the For Each would change the collection being enumerated.
        columnsToRemove = New List(Of String)

        For Each column As DataColumn In dt.Columns
            If Not allowedColumns.Contains(column.ColumnName) Then
                columnsToRemove.Add(column.ColumnName)
            End If
        Next

        ' The table passed in is modified in place, and the same instance is returned.
        columnsToRemove.ForEach(Sub(x) dt.Columns.Remove(x))

        Return dt
    End Function

    ''' <summary>
    ''' Holds one result of GetMatriculaInfoIfExists for each non-empty document number in the
    ''' sheet. LoadCandidaturas finds an entry by matching outroDocIdent against the row's "Nr de
    ''' Documento". In these integer fields, 0 means no value was found.
    ''' </summary>
    Private Class DadosMatriculaInovarAlunos
        Public pkAluno As Integer
        Public processo As Integer
        Public codigoAgrupamentoAnterior As Integer
        Public codigoEscolaAnterior As Integer
        Public abonoFamilia As Integer
        Public outroDocIdent As String
        Public matriculadoAnoAnterior As Boolean
        Public reprovado As Boolean
    End Class

    Public Function LoadCandidaturas(xlsPath As String, idAnoAImportar As Integer) As List(Of CandidaturaCab)

        ' Only the first worksheet is read. Its header row supplies the column names used below.
        Dim dt As DataTable = ManageExcel.Extensions.ExportFirstSheetToDataTable(xlsPath)

        ' Must run before the row loops, so that only the allowed columns remain.
        dt = CleanUp(dt)

        ' The sending agrupamento code is read once and stamped on every application built below.
        Dim codAgrupamento As Integer = SharedFunctions.GetCodAgrupamento

        ' Keyed by the portal's "N Processo". Several rows with the same id therefore end up on
        ' one CandidaturaCab instead of several.
        Dim cands = New Dictionary(Of String, CandidaturaCab)

        Dim codMun As Integer = SharedFunctions.GetCodMunicipio

        Dim logData As New List(Of String)

        '' Municipio
        Dim dtMun = RetornaMunicipio()


        '' Check Escolas
        Dim escolasPublicas = InovarDal.DALMISI.DB.Select().From(Escolas_Misi.Schema).ExecuteAsCollection(Of Escolas_MisiCollection)().ToList()
        ' Both school lists are loaded once and then searched in memory for every school line, to
        ' resolve codes and names.
        Dim escolasPrivadas = InovarDal.DALMISI.DB.Select().From(EscolasPrivado_Misi.Schema).ExecuteAsCollection(Of EscolasPrivado_MisiCollection)().ToList()
        Dim lPkEscolas As List(Of String) = (From z1 In InovarDal.DALIDENT.DB.Select().From(EscolasAgrupamento.Schema).ExecuteAsCollection(Of EscolasAgrupamentoCollection)() Select z1.CodigoEscolaMISI).ToList


        ''Check Matricula
        Dim lDocIdent As New List(Of Tuple(Of String, String, Integer, Integer))
        ' Collects every portal id, including empty ones, so that all stored hashes are fetched in
        ' one call.
        Dim ids As New List(Of String)

        '' Candidatras.tryDB
        For Each dr As DataRow In dt.Rows
            ids.Add(DataRows.Try(dr, "N Processo"))

            ' Each tuple holds the document number, the previous school's name, and the previous
            ' school and agrupamento codes, all taken from the sheet. The last two are converted
            ' with EnsinoBasico.Utils.CInteger.
            lDocIdent.Add(New Tuple(Of String, String, Integer, Integer)(DataRows.Try(dr, "Nr de Documento"),
                                                                         DataRows.Try(dr, "Nome Escola Sit Anterior"),
                                                                         EnsinoBasico.Utils.CInteger(DataRows.Try(dr, "Codigo Escola Misi Sit Anterior")),
                                                                         EnsinoBasico.Utils.CInteger(DataRows.Try(dr, "Codigo Agrup Misi Sit Anterior"))))
        Next


        ' Rows without a document number cannot be matched to a student, so they are dropped
        ' before the lookup.
        lDocIdent.RemoveAll(Function(x As Tuple(Of String, String, Integer, Integer)) (x.Item1 = ""))

        ' Each returned item is read below through IdMatricula, Hash and HashLinhas (Ordem and
        ' Hash). Together these decide whether a row is new or has changed.
        Dim hashes = CentralCandidaturasService.GetHashes(ids)


        ' Pairs portal level labels with curricular year ids. Basic and secondary years sit at
        ' year + 4 (for example, 9º Ano → 13), and pre-school is 1. The same rule is applied to
        ' AnoTipoGrau further down.
        Dim anoConversor As New Dictionary(Of String, Integer)
        anoConversor("Pré-Escolar") = 1
        anoConversor("Básico (1º Ano)") = 5
        anoConversor("Básico (2º Ano)") = 6
        anoConversor("Básico (3º Ano)") = 7
        anoConversor("Básico (4º Ano)") = 8
        anoConversor("Básico (5º Ano)") = 9
        anoConversor("Básico (6º Ano)") = 10
        anoConversor("Básico (7º Ano)") = 11
        anoConversor("Básico (8º Ano)") = 12
        anoConversor("Básico (9º Ano)") = 13
        anoConversor("Secundário (10º Ano)") = 14
        anoConversor("Secundário (11º Ano)") = 15
        anoConversor("Secundário (12º Ano)") = 16


        ' Filled with one entry for each chosen school with a code, across all rows, duplicates
        ' included. It is sent once after the loop.
        Dim updatedSchools As New List(Of CentralCandidaturasService.School)

        ' Fetches previous-year enrolment data for all documents in one pass, instead of querying
        ' once per row.
        Dim lMatriculas = GetMatriculaInfoIfExists(lDocIdent, escolasPublicas, escolasPrivadas)

        For Each dr As DataRow In dt.Rows
            Dim idMatricula = DataRows.Try(dr, "N Processo")
            ' A row without a portal id cannot be keyed or hashed, so it is ignored completely.
            If String.IsNullOrEmpty(idMatricula) Then Continue For

            ' Later compared with the exact string "Não". Anything else, including empty, marks
            ' the application as late.
            Dim matriculaForaDePrazo = DataRows.Try(dr, "Matricula fora de prazo")

            Dim estadoAtualDaMatricula As String = DataRows.Try(dr, "Estado Atual da Matricula")
            ' Cancelled rows are removed from the central store by their portal id, and nothing
            ' else in the row is processed.
            If estadoAtualDaMatricula.ToLower.Trim.IsIn("eliminado", "anulado") Then
                ' deletar candidatura
                CentralCandidaturasService.DeleteByIdPortal(idMatricula)
                Continue For
            End If

            Dim nome As String = DataRows.Try(dr, "Nome Completo Aluno")
            Dim nomeEncarregado As String = DataRows.Try(dr, "Nome Completo EE")
            Dim telemovelEncarregado As String = DataRows.Try(dr, "N Telemovel EE")
            Dim emailEncarregado As String = DataRows.Try(dr, "Email EE")
            Dim moradaAluno As String = DataRows.Try(dr, "Endereco Aluno")
            Dim moradaEncarregado As String = DataRows.Try(dr, "Endereco Residencia EE")
            Dim codPostalEncarregado As String = DataRows.Try(dr, "Postal Residencia EE")
            Dim codPostalTrabalhoEncarregado As String = DataRows.Try(dr, "Postal Emprego EE")
            Dim tipoIdentificacao As String = DataRows.Try(dr, "Tipo Documento")
            Dim numeroIdentificacao As String = DataRows.Try(dr, "Nr de Documento")
            Dim dataNascimento As String = DataRows.Try(dr, "Nascimento Aluno")
            Dim moradaTrabalhoEncarregado As String = DataRows.Try(dr, "Endereco Emprego EE")

            Dim codPostalAluno As String = DataRows.Try(dr, "Codigo Postal Aluno")
            Dim localidadeTrabalhoEncEduc As String = DataRows.Try(dr, "Localidade Emprego EE")
            Dim localidadeResidenciaEnEduc As String = DataRows.Try(dr, "Localidade Residencia EE")
            Dim localidadeAluno As String = DataRows.Try(dr, "Localidade Aluno")
            ' The value is trimmed so that the EndsWith checks below look at the real last
            ' character.
            Dim abonoFamilia = DataRows.Try(dr, "Codigo Escalao Abono Familia").Trim
            Dim relacaoEncEduc As String = DataRows.Try(dr, "Tipo Relacao")
            Dim paisMenores As String = DataRows.Try(dr, "Pais Menores Estudantes")
            Dim necessidadesEspecificasSubObrigatoria = DataRows.Try(dr, "Necessidades Especificas")
            Dim peiSubObrigatoria As String = DataRows.Try(dr, "PEI")

            '' Edu Obrigatória
            Dim codEscola1 As Integer = DataRows.Try(dr, "Codigo Escola DGRHE 1", 0)
            Dim escola1 As String = DataRows.Try(dr, "Nome Escola 1")
            Dim temIrmaos1 As String = DataRows.Try(dr, "Tem Irmaos 1")
            Dim infoIrmao1 As String = DataRows.Try(dr, "Info Irmao 1")
            Dim modalidadeEnsino1 As String = DataRows.Try(dr, "Modalidade Ensino 1")
            Dim tipoCurso1 As String = DataRows.Try(dr, "Tipo Curso 1")
            Dim curso1 As String = DataRows.Try(dr, "Curso 1")
            Dim anoTipoGrau1 As String = DataRows.Try(dr, "Ano Tipo Grau 1")
            Dim regime1 As String = DataRows.Try(dr, "Regime Ensino 1")
            Dim nivelEnsino1 As String = DataRows.Try(dr, "Nivel Ensino 1")
            Dim aceitaDisciplinasOferecidas1 = DataRows.Try(dr, "Aceita Disciplinas Oferecidas 1")

            ' The option subject and the two language columns are merged, and empty entries
            ' removed. For example, "Geografia", "" and "Inglês" become "Geografia, Inglês".
            Dim disciplinas1List As List(Of String) = New String() {DataRows.Try(dr, "Disciplinas Opcao 1"), DataRows.Try(dr, "Lingua Estrangeira 1"), DataRows.Try(dr, "Lingua Estrangeira Alternativa 1")}.ToList()
            disciplinas1List.RemoveAll(Function(x) String.IsNullOrEmpty(x))

            Dim disciplinasOpcao1 As String = String.Join(", ", disciplinas1List)

            '' E. Opc. 1
            Dim codEscola2 As Integer = DataRows.Try(dr, "Codigo Escola DGRHE 2", 0)
            Dim escola2 As String = DataRows.Try(dr, "Nome Escola 2")
            Dim temIrmaos2 As String = DataRows.Try(dr, "Tem Irmaos 2")
            Dim infoIrmao2 As String = DataRows.Try(dr, "Info Irmao 2")
            Dim modalidadeEnsino2 As String = DataRows.Try(dr, "Modalidade Ensino 2")
            Dim tipoCurso2 As String = DataRows.Try(dr, "Tipo Curso 2")
            Dim curso2 As String = DataRows.Try(dr, "Curso 2")
            Dim anoTipoGrau2 As String = DataRows.Try(dr, "Ano Tipo Grau 2")
            Dim regime2 As String = DataRows.Try(dr, "Regime Ensino 2")
            Dim nivelEnsino2 As String = DataRows.Try(dr, "Nivel Ensino 2")
            Dim aceitaDisciplinasOferecidas2 = DataRows.Try(dr, "Aceita Disciplinas Oferecidas 2")

            Dim disciplinas2List As List(Of String) = New String() {DataRows.Try(dr, "Disciplinas Opcao 2"), DataRows.Try(dr, "Lingua Estrangeira 2"), DataRows.Try(dr, "Lingua Estrangeira Alternativa 2")}.ToList()
            disciplinas2List.RemoveAll(Function(x) String.IsNullOrEmpty(x))

            Dim disciplinasOpcao2 As String = String.Join(", ", disciplinas2List)

            Dim codEscola3 As Integer = DataRows.Try(dr, "Codigo Escola DGRHE 3", 0)
            Dim escola3 As String = DataRows.Try(dr, "Nome Escola 3")
            Dim temIrmaos3 As String = DataRows.Try(dr, "Tem Irmaos 3")
            Dim infoIrmao3 As String = DataRows.Try(dr, "Info Irmao 3")
            Dim modalidadeEnsino3 As String = DataRows.Try(dr, "Modalidade Ensino 3")
            Dim tipoCurso3 As String = DataRows.Try(dr, "Tipo Curso 3")
            Dim curso3 As String = DataRows.Try(dr, "Curso 3")
            Dim anoTipoGrau3 As String = DataRows.Try(dr, "Ano Tipo Grau 3")
            Dim regime3 As String = DataRows.Try(dr, "Regime Ensino 3")
            Dim nivelEnsino3 As String = DataRows.Try(dr, "Nivel Ensino 3")
            Dim aceitaDisciplinasOferecidas3 = DataRows.Try(dr, "Aceita Disciplinas Oferecidas 3")

            Dim disciplinas3List As List(Of String) = New String() {DataRows.Try(dr, "Disciplinas Opcao 3"), DataRows.Try(dr, "Lingua Estrangeira 3"), DataRows.Try(dr, "Lingua Estrangeira Alternativa 3")}.ToList()
            disciplinas3List.RemoveAll(Function(x) String.IsNullOrEmpty(x))

            Dim disciplinasOpcao3 As String = String.Join(", ", disciplinas3List)

            Dim codEscola4 As Integer = DataRows.Try(dr, "Codigo Escola DGRHE 4", 0)
            Dim escola4 As String = DataRows.Try(dr, "Nome Escola 4")
            Dim temIrmaos4 As String = DataRows.Try(dr, "Tem Irmaos 4")
            Dim infoIrmao4 As String = DataRows.Try(dr, "Info Irmao 4")
            Dim modalidadeEnsino4 As String = DataRows.Try(dr, "Modalidade Ensino 4")
            Dim tipoCurso4 As String = DataRows.Try(dr, "Tipo Curso 4")
            Dim curso4 As String = DataRows.Try(dr, "Curso 4")
            Dim anoTipoGrau4 As String = DataRows.Try(dr, "Ano Tipo Grau 4")
            Dim regime4 As String = DataRows.Try(dr, "Regime Ensino 4")
            Dim nivelEnsino4 As String = DataRows.Try(dr, "Nivel Ensino 4")
            Dim aceitaDisciplinasOferecidas4 As String = DataRows.Try(dr, "Aceita Disciplinas Oferecidas 4")

            Dim disciplinas4List As List(Of String) = New String() {DataRows.Try(dr, "Disciplinas Opcao 4"), DataRows.Try(dr, "Lingua Estrangeira 4"), DataRows.Try(dr, "Lingua Estrangeira Alternativa 4")}.ToList()
            disciplinas4List.RemoveAll(Function(x) String.IsNullOrEmpty(x))

            Dim disciplinasOpcao4 As String = String.Join(", ", disciplinas4List)

            Dim codEscola5 As Integer = DataRows.Try(dr, "Codigo Escola DGRHE 5", 0)
            Dim escola5 As String = DataRows.Try(dr, "Nome Escola 5")
            Dim temIrmaos5 As String = DataRows.Try(dr, "Tem Irmaos 5")
            Dim infoIrmao5 As String = DataRows.Try(dr, "Info Irmao 5")
            Dim modalidadeEnsino5 As String = DataRows.Try(dr, "Modalidade Ensino 5")
            Dim tipoCurso5 As String = DataRows.Try(dr, "Tipo Curso 5")
            Dim curso5 As String = DataRows.Try(dr, "Curso 5")
            Dim anoTipoGrau5 As String = DataRows.Try(dr, "Ano Tipo Grau 5")
            Dim regime5 As String = DataRows.Try(dr, "Regime Ensino 5")
            Dim nivelEnsino5 As String = DataRows.Try(dr, "Nivel Ensino 5")
            Dim aceitaDisciplinasOferecidas5 = DataRows.Try(dr, "Aceita Disciplinas Oferecidas 5")

            Dim disciplinas5List As List(Of String) = New String() {DataRows.Try(dr, "Disciplinas Opcao 5"), DataRows.Try(dr, "Lingua Estrangeira 5"), DataRows.Try(dr, "Lingua Estrangeira Alternativa 5")}.ToList()
            disciplinas5List.RemoveAll(Function(x) String.IsNullOrEmpty(x))

            Dim disciplinasOpcao5 As String = String.Join(", ", disciplinas5List)

            Dim lstEscolas As New List(Of Escola)

            ' A choice counts only when its code is greater than 0. Ordem keeps the preference
            ' position (1 to 5) even when earlier choices are missing.
            If codEscola1 > 0 Then
                updatedSchools.Add(New CentralCandidaturasService.School() With {.Codigo = codEscola1, .Nome = escola1})
                lstEscolas.Add(New Escola With {.Ordem = 1, .CodigoEscolaGEPE = codEscola1, .NomeEscola = escola1, .TemIrmaos = (temIrmaos1 = "Sim"), .InfoIrmao = infoIrmao1, .ModalidadeEnsino = modalidadeEnsino1, .TipoCurso = tipoCurso1, .Curso = curso1, .AnoTipoGrau = anoTipoGrau1, .RegimeEnsino = regime1, .DisciplinasOpcao = disciplinasOpcao1, .NivelEnsino = nivelEnsino1, .AceitaOpcoes = (aceitaDisciplinasOferecidas1 = "Sim")})

                ' Dessa forma, precisa colocar como opcao para poder completar.
                If (modalidadeEnsino1 = "Cursos Profissionais") Then
                    ' For professional courses, grades 1, 2 and 3 are rewritten as 10, 11 and 12.
                    ' This lets the +4 rule below yield years 14, 15 and 16. Other values are left
                    ' as they are.
                    If anoTipoGrau1 = "1" Then lstEscolas.LastOrDefault.AnoTipoGrau = "10"
                    If anoTipoGrau1 = "2" Then lstEscolas.LastOrDefault.AnoTipoGrau = "11"
                    If anoTipoGrau1 = "3" Then lstEscolas.LastOrDefault.AnoTipoGrau = "12"
                End If
            End If

            If codEscola2 > 0 Then
                updatedSchools.Add(New CentralCandidaturasService.School() With {.Codigo = codEscola2, .Nome = escola2})
                lstEscolas.Add(New Escola With {.Ordem = 2, .CodigoEscolaGEPE = codEscola2, .NomeEscola = escola2, .TemIrmaos = (temIrmaos2 = "Sim"), .InfoIrmao = infoIrmao2, .ModalidadeEnsino = modalidadeEnsino2, .TipoCurso = tipoCurso2, .Curso = curso2, .AnoTipoGrau = anoTipoGrau2, .RegimeEnsino = regime2, .DisciplinasOpcao = disciplinasOpcao2, .NivelEnsino = nivelEnsino2, .AceitaOpcoes = (aceitaDisciplinasOferecidas2 = "Sim")})
                ' Dessa forma, precisa colocar como opcao para poder completar.
                If (modalidadeEnsino2 = "Cursos Profissionais") Then
                    If anoTipoGrau2 = "1" Then lstEscolas.LastOrDefault.AnoTipoGrau = "10"
                    If anoTipoGrau2 = "2" Then lstEscolas.LastOrDefault.AnoTipoGrau = "11"
                    If anoTipoGrau2 = "3" Then lstEscolas.LastOrDefault.AnoTipoGrau = "12"
                End If
            End If

            If codEscola3 > 0 Then
                updatedSchools.Add(New CentralCandidaturasService.School() With {.Codigo = codEscola3, .Nome = escola3})
                lstEscolas.Add(New Escola With {.Ordem = 3, .CodigoEscolaGEPE = codEscola3, .NomeEscola = escola3, .TemIrmaos = (temIrmaos3 = "Sim"), .InfoIrmao = infoIrmao3, .ModalidadeEnsino = modalidadeEnsino3, .TipoCurso = tipoCurso3, .Curso = curso3, .AnoTipoGrau = anoTipoGrau3, .RegimeEnsino = regime3, .DisciplinasOpcao = disciplinasOpcao3, .NivelEnsino = nivelEnsino3, .AceitaOpcoes = (aceitaDisciplinasOferecidas3 = "Sim")})
                ' Dessa forma, precisa colocar como opcao para poder completar.
                If (modalidadeEnsino3 = "Cursos Profissionais") Then
                    If anoTipoGrau3 = "1" Then lstEscolas.LastOrDefault.AnoTipoGrau = "10"
                    If anoTipoGrau3 = "2" Then lstEscolas.LastOrDefault.AnoTipoGrau = "11"
                    If anoTipoGrau3 = "3" Then lstEscolas.LastOrDefault.AnoTipoGrau = "12"
                End If
            End If

            If codEscola4 > 0 Then
                updatedSchools.Add(New CentralCandidaturasService.School() With {.Codigo = codEscola4, .Nome = escola4})
                lstEscolas.Add(New Escola With {.Ordem = 4, .CodigoEscolaGEPE = codEscola4, .NomeEscola = escola4, .TemIrmaos = (temIrmaos4 = "Sim"), .InfoIrmao = infoIrmao4, .ModalidadeEnsino = modalidadeEnsino4, .TipoCurso = tipoCurso4, .Curso = curso4, .AnoTipoGrau = anoTipoGrau4, .RegimeEnsino = regime4, .DisciplinasOpcao = disciplinasOpcao4, .NivelEnsino = nivelEnsino4, .AceitaOpcoes = (aceitaDisciplinasOferecidas4 = "Sim")})
                ' Dessa forma, precisa colocar como opcao para poder completar.
                If (modalidadeEnsino4 = "Cursos Profissionais") Then
                    If anoTipoGrau4 = "1" Then lstEscolas.LastOrDefault.AnoTipoGrau = "10"
                    If anoTipoGrau4 = "2" Then lstEscolas.LastOrDefault.AnoTipoGrau = "11"
                    If anoTipoGrau4 = "3" Then lstEscolas.LastOrDefault.AnoTipoGrau = "12"
                End If
            End If

            If codEscola5 > 0 Then
                updatedSchools.Add(New CentralCandidaturasService.School() With {.Codigo = codEscola5, .Nome = escola5})
                lstEscolas.Add(New Escola With {.Ordem = 5, .CodigoEscolaGEPE = codEscola5, .NomeEscola = escola5, .TemIrmaos = (temIrmaos5 = "Sim"), .InfoIrmao = infoIrmao5, .ModalidadeEnsino = modalidadeEnsino5, .TipoCurso = tipoCurso5, .Curso = curso5, .AnoTipoGrau = anoTipoGrau5, .RegimeEnsino = regime5, .DisciplinasOpcao = disciplinasOpcao5, .NivelEnsino = nivelEnsino5, .AceitaOpcoes = (aceitaDisciplinasOferecidas5 = "Sim")})
                ' Dessa forma, precisa colocar como opcao para poder completar.
                If (modalidadeEnsino5 = "Cursos Profissionais") Then
                    If anoTipoGrau5 = "1" Then lstEscolas.LastOrDefault.AnoTipoGrau = "10"
                    If anoTipoGrau5 = "2" Then lstEscolas.LastOrDefault.AnoTipoGrau = "11"
                    If anoTipoGrau5 = "3" Then lstEscolas.LastOrDefault.AnoTipoGrau = "12"
                End If
            End If

            ' Se nao houver escolas, nao ha candidatura.
            If lstEscolas.Any = False Then Continue For

            ''' Nova Versao
            Dim lValores As List(Of String) = New String() {idMatricula, matriculaForaDePrazo, relacaoEncEduc,
                                                            nomeEncarregado, moradaEncarregado, codPostalEncarregado,
                                                            localidadeResidenciaEnEduc, moradaTrabalhoEncarregado,
                                                            codPostalTrabalhoEncarregado, localidadeTrabalhoEncEduc, telemovelEncarregado,
                                                            nome, numeroIdentificacao, dataNascimento, moradaAluno,
                                                            codPostalAluno, localidadeAluno, abonoFamilia, paisMenores,
                                                            necessidadesEspecificasSubObrigatoria, peiSubObrigatoria
                                                           }.ToList()

            ' Only the applicant and guardian fields go into this CSV. Email, the document type
            ' and the school choices are not part of it, so changing only those does not change
            ' hashMatricula.
            Dim dadosFinaisFicheiro As String = lValores.ToCsv()

            Dim hashMatricula As String = ""

            Using md5Matricula = MD5.Create()
                ' The 16-byte MD5 digest is used directly as the bytes of a Guid, and the Guid's
                ' string form becomes the application hash. It is compared with the stored Hash.
                hashMatricula = New Guid(md5Matricula.ComputeHash(Encoding.Default.GetBytes(dadosFinaisFicheiro))).ToString()
            End Using

            Dim linhas As New Dictionary(Of Integer, String)

            For Each linha In lstEscolas
                Using md5Linha = MD5.Create()
                    ' Each line hash covers the application hash plus the JSON of the Escola
                    ' choice. Editing either the applicant fields or that choice therefore changes
                    ' it. The result is keyed by preference order.
                    linhas(linha.Ordem) = New Guid(md5Linha.ComputeHash(Encoding.Default.GetBytes(hashMatricula & linha.ToJson()))).ToString()
                End Using
            Next

            ' Returns Nothing when the service holds no hash for this portal id, meaning the
            ' application is new.
            Dim matriculaDeHash = hashes.FirstOrDefault(Function(x) x.IdMatricula = idMatricula)

            ' This runs when the application is unchanged but has a family-allowance value. Only a
            ' trailing A (→1) or B (→2) triggers the allowance update; digits do not.
            If matriculaDeHash IsNot Nothing AndAlso matriculaDeHash.Hash = hashMatricula AndAlso Not String.IsNullOrEmpty(abonoFamilia) Then
                Dim codAbono As Integer = 0

                If abonoFamilia.EndsWith("A") Then codAbono = 1
                If abonoFamilia.EndsWith("B") Then codAbono = 2

                If codAbono > 0 Then
                    CandidaturasController.UpdateAbono(idMatricula, codAbono)
                End If
            End If

            '' Verificao grosseira de candidatura j inserida na BD
            If matriculaDeHash Is Nothing OrElse matriculaDeHash.Hash <> hashMatricula OrElse Not matriculaDeHash.HashLinhas.All(Function(x) x.Hash = Dictionaries.Try(linhas, x.Ordem, "")) OrElse matriculaDeHash.HashLinhas.Count <> linhas.Count Then

                ' Rebuilds the application when any of these is true: no stored hash, a different
                ' application hash, a stored line hash that does not match the computed one (a
                ' missing order compares against ""), or a different number of lines.
                Dim c As New CandidaturaCab

                c.CodigoAgrupamentoMISIEnvio = codAgrupamento

                c.CandidaturaHash = hashMatricula

                c.CandidaturaTardia = matriculaForaDePrazo <> "Não"

                ' Matches on the raw document number. Rows whose document was empty find nothing,
                ' because those were removed from lDocIdent.
                Dim dadosMatricula = lMatriculas.FirstOrDefault(Function(x) x.outroDocIdent = numeroIdentificacao)

                ' For a repeated portal id, the earlier object is reused. It keeps the hash, late
                ' flag and agrupamento set for the first row, while the fields assigned below are
                ' overwritten.
                If cands.ContainsKey(idMatricula) Then
                    c = cands(idMatricula)
                End If

                ' Previous-year data (process number, student id, repetition, previous school and
                ' allowance) is copied only when a matching document was found.
                If dadosMatricula IsNot Nothing Then
                    c.Processo = dadosMatricula.processo
                    c.PkAluno = dadosMatricula.pkAluno
                    c.Repetente = dadosMatricula.reprovado
                    c.CodigoAgrupamentoAnoAnterior = dadosMatricula.codigoAgrupamentoAnterior
                    c.CodigoEscolaAnoAnterior = dadosMatricula.codigoEscolaAnterior
                    c.EscalaoAbonoFamilia = dadosMatricula.abonoFamilia
                End If

                c.NomeAluno = nome
                c.CodigoPostalAluno = codPostalAluno
                c.LocalidadeAluno = localidadeAluno
                c.MoaradaAluno = moradaAluno
                c.CodigoMunicipio = codMun

                ' Prefixes the document number with a two-letter code for its type. An
                ' unrecognised type leaves the number empty, and the same value is copied to every
                ' line.
                Select Case tipoIdentificacao
                    Case "Cartão de Cidadão"
                        c.NumeroDeIdentificacao = "CC " + numeroIdentificacao
                    Case "Bilhete de Identidade"
                        c.NumeroDeIdentificacao = "BI " + numeroIdentificacao
                    Case "Passaporte"
                        c.NumeroDeIdentificacao = "PA " + numeroIdentificacao
                    Case "Autorização de Residência"
                        c.NumeroDeIdentificacao = "AR " + numeroIdentificacao
                    Case "Documento de Identificação Civil"
                        c.NumeroDeIdentificacao = "DI " + numeroIdentificacao
                    Case Else
                        c.NumeroDeIdentificacao = ""
                End Select

                c.DataNascimento = dataNascimento
                ' Specific needs are declared when either the needs column or the PEI column says
                ' "Sim".
                c.NEEDeclarado = (necessidadesEspecificasSubObrigatoria = "Sim") OrElse (peiSubObrigatoria = "Sim")
                c.NomeEncEduc = nomeEncarregado
                c.EmailEncEduc = emailEncarregado
                c.MoaradaResidenciaEncEduc = moradaEncarregado
                c.CodigoPostalResidenciaEncEduc = codPostalEncarregado
                c.LocalidadeResidenciaEncEduc = localidadeResidenciaEnEduc
                c.MoaradaTrabalhoEncEduc = moradaTrabalhoEncarregado
                c.CodigoPostalTrabalhoEncEduc = codPostalTrabalhoEncarregado
                c.LocalidadeTrabalhoEncEduc = localidadeTrabalhoEncEduc
                c.TelemovelEncEduc = telemovelEncarregado

                '' Morada EE e do Aluno

                If Not relacaoEncEduc.IsIn("Pai", "Mãe") Then
                    Dim moradaEEComp, moradaAlunoComp As String
                    ' Spaces are removed before comparing, so differences in spacing alone do not
                    ' change the distance.
                    moradaEEComp = c.MoaradaResidenciaEncEduc.Trim.Replace(" ", "")
                    moradaAlunoComp = c.MoaradaAluno.Trim.Replace(" ", "")

                    ' Runs only when the guardian is neither "Pai" nor "Mãe". The non-resident
                    ' flag is set when the returned distance is below 0.75, and is left untouched
                    ' otherwise.
                    Dim dist As Double = TextSimilarity.LevenshteinDistance(moradaEEComp, moradaAlunoComp)
                    Dim enaresidente As Boolean = dist < 0.75

                    c.EncarregadoDelegadoNaoResidente = enaresidente

                End If

                ' The allowance is taken from the sheet only when no previous-year process was
                ' found. Otherwise the value copied from dadosMatricula stands.
                If dadosMatricula Is Nothing OrElse dadosMatricula.processo = 0 Then

                    ' Each later check overrides the earlier ones, so only the last character
                    ' counts. For example, "...3" gives 3, "...B" gives 2, and any other ending
                    ' leaves the current value.
                    If abonoFamilia.EndsWith("1") Then
                        c.EscalaoAbonoFamilia = 1
                    End If
                    If abonoFamilia.EndsWith("2") Then
                        c.EscalaoAbonoFamilia = 2
                    End If
                    If abonoFamilia.EndsWith("3") Then
                        c.EscalaoAbonoFamilia = 3
                    End If
                    If abonoFamilia.EndsWith("4") Then
                        c.EscalaoAbonoFamilia = 4
                    End If
                    If abonoFamilia.EndsWith("5") Then
                        c.EscalaoAbonoFamilia = 5
                    End If
                    If abonoFamilia.EndsWith("6") Then
                        c.EscalaoAbonoFamilia = 6
                    End If
                    If abonoFamilia.EndsWith("A") Then
                        c.EscalaoAbonoFamilia = 1
                    End If
                    If abonoFamilia.EndsWith("B") Then
                        c.EscalaoAbonoFamilia = 2
                    End If
                End If

                If paisMenores = "Sim" Then c.PaisEstudantesMenores = True
                c.ImportadaDoPortal = True
                c.AnoLetivo = SharedFunctions.GetAnoLetivoCentral
                c.IdMatriculaDoPortal = idMatricula

                Dim indexEscolaOpcao As Integer = 0
                Dim escolasOferecidas As New List(Of String)
                Dim _adicionarCandidatura = False

                For Each opcaoEscola In lstEscolas
                    ' Reused objects already carry lines. A line with the same preference order is
                    ' updated in place rather than duplicated.
                    Dim candLinha As CandidaturaLinha = c.LinhasCandidatura.FirstOrDefault(Function(e) e.OrdemPreferencia = opcaoEscola.Ordem)
                    Dim linhaNova As Boolean = False
                    If candLinha Is Nothing Then
                        candLinha = New CandidaturaLinha
                        linhaNova = True
                    End If

                    Dim anoCurricularDaLinha As Integer = 0
                    ' Converts the grade to the curricular year id by adding 4, so "5" becomes 9.
                    ' If the text does not parse, the result stays 0.
                    If Integer.TryParse(opcaoEscola.AnoTipoGrau, anoCurricularDaLinha) Then anoCurricularDaLinha += 4

                    Dim eAnoPréEscolar As Boolean = (opcaoEscola.NivelEnsino = "Pré-Escolar")
                    ' Pre-school lines always get year 1, whatever their grade text says.
                    If eAnoPréEscolar Then anoCurricularDaLinha = 1

                    candLinha.AnoCurricular = anoCurricularDaLinha

                    '' Pre-escolar e 1 Ciclo, e. g., 14 vs 1, 10 vs (5. 6, 7, 8)
                    If idAnoAImportar.IsIn(1, 5) Then
                        ' Importing 1 or 5 keeps both pre-school and 1st-year lines together. Any
                        ' other year keeps only exact matches; for example, 14 keeps lines whose
                        ' grade was "10".
                        If candLinha.AnoCurricular.IsIn(1, 5) = False Then Continue For
                    ElseIf idAnoAImportar <> candLinha.AnoCurricular Then
                        Continue For
                    End If

                    ' Always present, because linhas was built from the same lstEscolas.
                    candLinha.Hash = linhas(opcaoEscola.Ordem)
                    candLinha.NumeroDeIdentificacao = c.NumeroDeIdentificacao
                    candLinha.TemIrmaosNaEscola = opcaoEscola.TemIrmaos
                    candLinha.NomeEscola = opcaoEscola.NomeEscola
                    candLinha.CodigoEscola = opcaoEscola.CodigoEscolaGEPE
                    ' Reset to 0 and then resolved from the school lists just below.
                    candLinha.CodigoAgrupamento = 0
                    candLinha.AnoLetivo = SharedFunctions.GetAnoLetivoCentral
                    candLinha.Validada = False
                    candLinha.OrdemPreferencia = opcaoEscola.Ordem

                    candLinha.DisciplinasDeOpcaoSuportadas = opcaoEscola.AceitaOpcoes

                    ' Tries the public school by code first, then by name compared in lower case
                    ' with accents stripped.
                    Dim dadosEscola = escolasPublicas.Find(Function(x) x.Cod_Escola = candLinha.CodigoEscola)

                    If dadosEscola Is Nothing Then dadosEscola = escolasPublicas.Find(Function(x) x.Nome.ToLower.StripAccents = candLinha.NomeEscola.ToLower.StripAccents)

                    ' A fresh Escolas_Misi is used as a not-found marker, so that IsNew can
                    ' separate found schools from missing ones.
                    If dadosEscola Is Nothing Then dadosEscola = New Escolas_Misi
                    If dadosEscola.IsNew = False Then

                        ' A public school with no agrupamento (Agrup_Id = 0) uses its own code as
                        ' the agrupamento.
                        Dim codAgr As Integer = If(dadosEscola.Agrup_Id = 0, dadosEscola.Cod_Escola, dadosEscola.Agrup_Id)

                        candLinha.CodigoAgrupamento = codAgr

                        candLinha.CodigoEscola = dadosEscola.Cod_Escola
                    Else
                        ' Private schools are matched only by their designation. When found, their
                        ' Codigo fills both the agrupamento and the school code.
                        Dim dadosEscolaPrivado = escolasPrivadas.Find(Function(x) x.Designacao.ToLower.StripAccents = candLinha.NomeEscola.ToLower.StripAccents)

                        If dadosEscolaPrivado Is Nothing Then dadosEscolaPrivado = New EscolasPrivado_Misi

                        If dadosEscolaPrivado.IsNew = False Then
                            Dim pkEscPxParts As Integer = 0
                            ' TryParse leaves 0 when Codigo is not numeric.
                            Integer.TryParse(dadosEscolaPrivado.Codigo, pkEscPxParts)
                            candLinha.CodigoAgrupamento = pkEscPxParts
                            candLinha.CodigoEscola = EnsinoBasico.Utils.CInteger(dadosEscolaPrivado.Codigo)
                        Else
                            candLinha.CodigoAgrupamento = 0
                            candLinha.CodigoEscola = candLinha.CodigoEscola
                        End If

                    End If


                    ' The municipality comes from the agrupamento when possible. If that gives 0,
                    ' the first dtMun row for the school code is used instead, with its second
                    ' column parsed as the code.
                    Dim codMunicipio = Listas.DevolveCodigoMunicipioDoAgrupamento(candLinha.CodigoAgrupamento)

                    If codMunicipio = 0 Then
                        Dim ses As DataRow() = dtMun.Select("Cod_escola=" & candLinha.CodigoEscola)
                        If ses.Length > 0 Then
                            Integer.TryParse(ses(0)(1).ToString, codMunicipio)
                        End If
                    End If

                    candLinha.CodigoMunicipio = codMunicipio

                    ' All subjects stay in one string, with the LE I/II/III prefixes removed. For
                    ' example, "Inglês, LE II - Francês" becomes "Inglês, Francês".
                    candLinha.DisciplinasDesejadas = New String() {opcaoEscola.DisciplinasOpcao.Replace("LE I - ", "").Replace("LE II - ", "").Replace("LE III - ", "")}.ToList

                    '' // Verificar cursos tecnologicos do 10. 11. 12 corretamente
                    If Not candLinha.AnoCurricular.IsIn(14, 15, 16) Then
                        ' Years other than 14, 15 and 16 simply get the first course listed for
                        ' that year. Secondary years instead resolve the course by name through
                        ' GetCurso.
                        Dim fstCurso = Listas.CursosPorAno(candLinha.AnoCurricular)(0)
                        candLinha.CodigoCurso = fstCurso.Item1
                        candLinha.NomeCurso = fstCurso.Item2
                    Else
                        ' Falls back to the course type when the course column is empty.
                        Dim tentarCurso As String = If(String.IsNullOrEmpty(opcaoEscola.Curso), opcaoEscola.TipoCurso, opcaoEscola.Curso)
                        Dim tplCurso = GetCurso(tentarCurso)
                        candLinha.NomeCurso = tplCurso.Item2
                        candLinha.CodigoCurso = tplCurso.Item1
                        candLinha.CursoProfissional = tplCurso.Item3
                    End If

                    ' Lines found on a reused object are already in the list, so only new ones are
                    ' appended.
                    If linhaNova Then
                        c.LinhasCandidatura.Add(candLinha)
                    End If

                Next

                ' The application is kept only if at least one line survived the year filter. Rows
                ' whose choices are all for other years produce no result.
                If c.LinhasCandidatura.Any Then
                    cands(idMatricula) = c
                End If

            End If

        Next

        ' Sends every chosen school code and name gathered from the processed rows in one call.
        CentralCandidaturasService.UpdateSchools(updatedSchools)

        If logData.Count > 0 Then
            logData.Add("")
            logData.Add("Candidaturas que foram atualizadas.")
            logData.AddRange(logData)
        End If

        ' Only applications that are new or have changed are returned. Unchanged ones were skipped
        ' earlier.
        Return cands.Values.ToList

    End Function

    ''' <summary>
    ''' Finds a course whose name contains the given text, ignoring case. It accepts a match only
    ''' when, after removing the "Ensino Secundário, " prefix, the words joined together are equal
    ''' and the word count is the same. For example, "Ciências e Tecnologias" matches "Ensino
    ''' Secundário, Ciências e Tecnologias". The third item is True except for the listed course
    ''' codes. When nothing matches, the result is (0, the given name, False).
    ''' </summary>
    Private Function GetCurso(nomeCurso As String) As Tuple(Of Integer, String, Boolean)
        Dim curso = Listas.Cursos().FindAll(Function(x) x.Item2.ToLower.Contains(nomeCurso.ToLower()))
        If curso IsNot Nothing Then
            Dim nomeAlvo As String = nomeCurso.ToLower()
            Dim nomeAlvoByField As String() = nomeAlvo.Split(New Char() {" "c})
            For Each c In curso
                ' The prefix is removed before lowering the case, so only that exact
                ' capitalisation is stripped.
                Dim nomeCursoDaLista As String = c.Item2.Replace("Ensino Secundário, ", "").ToLower()
                Dim la As String() = nomeCursoDaLista.Split(New Char() {" "c})
                If la.Length = nomeAlvoByField.Length Then

                    If String.Equals(String.Join("", la), String.Join("", nomeAlvoByField)) Then
                        Return New Tuple(Of Integer, String, Boolean)(c.Item1, c.Item2, Not (c.Item1.IsIn(480, 521, 276, 277, 278, 279, 280, 281)))
                    End If
                End If
            Next
        End If
        Return New Tuple(Of Integer, String, Boolean)(0, nomeCurso, False)
    End Function

    ''' <summary>
    ''' One school choice from a sheet row. Every property is serialised by ToJson into the line
    ''' hash, so adding or renaming a property changes all line hashes and causes every application
    ''' to be rebuilt.
    ''' </summary>
    Private Class Escola
        Public Property Ordem As Integer
        Public Property CodigoEscolaGEPE As Integer
        Public Property NomeEscola As String
        Public Property TemIrmaos As Boolean
        Public Property InfoIrmao As String
        Public Property ModalidadeEnsino As String
        Public Property TipoCurso As String
        Public Property Curso As String
        Public Property AnoTipoGrau As String
        Public Property RegimeEnsino As String
        Public Property DisciplinasOpcao As String
        Public Property NivelEnsino As String
        Public Property AceitaOpcoes As Boolean

    End Class

    ''' <summary>
    ''' Returns one row per public school, with Cod_Escola and column C. C holds the agrupamento's
    ''' Concelho, or the first four characters of Freguesia when Concelho is null or empty. The left
    ''' join keeps schools without an agrupamento, and those always fall back to Freguesia.
    ''' </summary>
    Private Function RetornaMunicipio() As DataTable


        Dim strSql = " select Cod_Escola," & _
            "             case isnull(Concelho, '')" & _
            "             when '' then  left(Freguesia, 4) collate database_default else Concelho end C " & _
            " from Escolas_MISI  " & _
            " left join Agrupamentos_MISI on Cod_Agrupamento = Agrup_ID  " & _
            " order by C "

        ' Runs the raw text on the Servidor10 connection. Callers read the municipality
        ' positionally as column 1.
        Return SQL.Q(BdItem.Servidor10, strSql)


    End Function

    ''' <summary>
    ''' Carries a document number together with the student id and process number found for it.
    ''' Callers fill only BI and read back BI, IdAluno and Processo.
    ''' </summary>
    Public Class NIFeBi
        Public NIF As Integer
        Public BI As String

        Public IdAluno As Integer
        Public Processo As Integer

        ''' <summary>
        ''' Returns at most the first eight characters. TryToLoadIdsAlunos uses it for prefix
        ''' matching.
        ''' </summary>
        Public Function BI8Digitos() As String
            If BI.Length > 8 Then
                Return BI.Substring(0, 8)
            Else
                Return BI
            End If
        End Function

    End Class

    ''' <summary>
    ''' Builds one DadosMatriculaInovarAlunos for each document tuple, in input order. When the
    ''' student is found, the data comes from the previous school year's enrolment; otherwise it
    ''' comes from the previous-school columns of the sheet, resolved against the public and then
    ''' the private school lists.
    ''' </summary>
    Private Function GetMatriculaInfoIfExists(lDocIdent As List(Of Tuple(Of String, String, Integer, Integer)), escolasPublicas As List(Of Escolas_Misi), escolasPrivadas As List(Of EscolasPrivado_Misi)) As List(Of DadosMatriculaInovarAlunos)
        Dim lListNifEBi As New List(Of NIFeBi)

        For Each x In lDocIdent
            lListNifEBi.Add(New NIFeBi With {.BI = x.Item1})
        Next

        ' Resolves documents to student ids, first by exact match and then by the first eight
        ' characters.
        Dim lNIFEBi As List(Of NIFeBi) = TryToLoadIdsAlunos(lListNifEBi)
        Dim distinctIdsAluno As List(Of Integer) = lNIFEBi.Select(Function(x) x.IdAluno).Distinct().ToList()

        ' -1 keeps the IN list of the query below non-empty when no student was found, so the
        ' query still runs and returns no rows.
        If Not distinctIdsAluno.Any Then distinctIdsAluno.Add(-1)

        ' The query loads enrolments of students found by document, in the year before
        ' GetAnoLetivoCentral, excluding situations 2 and 3.
        Dim availableMatriculasDoAnoAnterior = SQL.Q(BdItem.Servidor2,
            InovarDal.DALENSINOBASICO.DB.Select(Matricula.Columns.Fk_Aluno,
                                                Matricula.Columns.Fk_Nivel,
                                                Turma.Columns.Fk_Escola,
                                                Matricula.Columns.EscalaoAbonoFamilia,
                                                Matricula.Columns.EscalaoAse,
                                                Matricula.Columns.TransitaExtenso,
                                                AvaliacaoMatriculaTurma.Columns.Fk_AvaliacaoMatricula) _
                .From(Matricula.Schema) _
                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                .BuildSqlStatement() _
             & "left join " _
             & InovarDal.DALENSINOBASICO.Tables.AvaliacaoMatriculaTurma _
             & " on " _
             & Turma.Columns.Pk_Turma _
             & " = " _
             & AvaliacaoMatriculaTurma.Fk_TurmaColumn.QualifiedName _
             & " and " _
             & AvaliacaoMatriculaTurma.Columns.Fk_Matricula _
             & " = " _
             & Matricula.Columns.Pk_Matricula _
             & " Where " _
             & Turma.Columns.AnoLectivo _
             & " = " _
             & (SharedFunctions.GetAnoLetivoCentral - 1).ToString() _
             & " And " _
             & Matricula.Columns.Fk_Aluno _
             & " in (" & String.Join(", ", distinctIdsAluno) & ") And " _
             & Matricula.Columns.Fk_SituacaoDaMatricula _
             & " not in (2, 3)")

        ' Used to turn the enrolment's internal school key into its MISI code.
        Dim lEscolasDeAgrupamentos =
            (New EscolasAgrupamentoCollection).Load().ToList()


        Dim lMat As New List(Of DadosMatriculaInovarAlunos)

        For Each k In lDocIdent


            Dim dadosMatricula As New DadosMatriculaInovarAlunos()

            ' The document number is the key LoadCandidaturas uses to find this entry.
            dadosMatricula.outroDocIdent = k.Item1

            ' Only a lookup row whose BI equals the document exactly is used. Rows from the prefix
            ' query carry eight-character values, so they match only documents that equal those
            ' eight characters.
            Dim dadosAluno = lNIFEBi.FirstOrDefault(Function(x) x.BI = k.Item1)

            If dadosAluno IsNot Nothing Then
                dadosMatricula.pkAluno = dadosAluno.IdAluno
            End If

            ' The integer is used as a condition, so any non-zero student id enters this block.
            If dadosMatricula.pkAluno Then

                ' DataTable.Select filters the previous-year rows in memory. When a student has
                ' several enrolments, only the first row is read below.
                Dim matriculasDoAluno = availableMatriculasDoAnoAnterior.Select(Matricula.Columns.Fk_Aluno & " = " & dadosMatricula.pkAluno.ToString)

                If matriculasDoAluno.Length > 0 Then

                    ' Both lookups fall back to 0 when the column is empty.
                    Dim pkAvMatTurm = DataRows.Try(matriculasDoAluno.First, AvaliacaoMatriculaTurma.Columns.Fk_AvaliacaoMatricula, 0)
                    Dim pkNivel = DataRows.Try(matriculasDoAluno.First, Matricula.Columns.Fk_Nivel, 0)

                    Dim foiReprovado = False

                    ' For levels 9 to 13, the student counts as failed unless the transition text
                    ' (upper-cased) is TRANSITA, APROVADO or PROGRIDE.
                    If pkNivel.IsBetween(9, 13) Then
                        foiReprovado = Not DataRows.Try(matriculasDoAluno.First, Matricula.Columns.TransitaExtenso).ToUpper.IsIn("TRANSITA", "APROVADO", "PROGRIDE")
                    End If


                    ' For levels 14, 15 and 16, the evaluation key decides instead: anything other
                    ' than 1 or 3 counts as failed.
                    If pkNivel.IsIn(14, 15, 16) Then
                        foiReprovado = Not pkAvMatTurm.IsIn(1, 3)
                    End If

                    dadosMatricula.reprovado = foiReprovado

                    dadosMatricula.matriculadoAnoAnterior = True
                    dadosMatricula.abonoFamilia = DataRows.Try(matriculasDoAluno.FirstOrDefault, Matricula.Columns.EscalaoAbonoFamilia, 0)

                    ' When the enrolment has no allowance tier, the ASE tier's last letter is used
                    ' instead: A→1, B→2.
                    If dadosMatricula.abonoFamilia = 0 Then
                        Dim oAse As String = DataRows.Try(matriculasDoAluno.FirstOrDefault, Matricula.Columns.EscalaoAse)

                        If oAse.ToUpper.EndsWith("A") Then dadosMatricula.abonoFamilia = 1
                        If oAse.ToUpper.EndsWith("B") Then dadosMatricula.abonoFamilia = 2
                    End If

                    ' The process number comes from the identity lookup, not from the enrolment
                    ' row. A value of 0 sends the entry down the sheet-based path below.
                    dadosMatricula.processo = dadosAluno.Processo

                    Dim pkEscola = DataRows.Try(matriculasDoAluno.FirstOrDefault, Turma.Columns.Fk_Escola, 0)
                    Dim escolaAnterior = lEscolasDeAgrupamentos.FirstOrDefault(Function(x) x.Pk_EscolaAgrupamento = pkEscola)

                    ' Matches the MISI code as text against the public school codes. Agrupamento
                    ' and school stay 0 when no school is found.
                    Dim escolaMisiAnterior = escolasPublicas.Find(Function(x) x.Cod_Escola.ToString = escolaAnterior.CodigoEscolaMISI)

                    If escolaMisiAnterior IsNot Nothing Then
                        dadosMatricula.codigoEscolaAnterior = escolaMisiAnterior.Cod_Escola
                        dadosMatricula.codigoAgrupamentoAnterior = escolaMisiAnterior.Agrup_Id
                    End If

                End If

            End If

            If dadosMatricula.processo = 0 Then
                ' Clears the student id to 0, so that entries without a process number carry no
                ' student link.
                dadosMatricula.pkAluno = Nothing

                Dim estabEnsAnterior = k.Item2
                Dim pkAgrAnterior = k.Item4
                Dim pkEscAnterior = k.Item3

                ' Runs when the sheet gives a previous school name or a non-zero previous school
                ' code.
                If Not String.IsNullOrEmpty(estabEnsAnterior) OrElse pkEscAnterior Then

                    ' Tries the code first, then the name in lower case without accents.
                    Dim escolaMisiAnterior = escolasPublicas.Find(Function(x) x.Cod_Escola = pkEscAnterior)

                    If escolaMisiAnterior Is Nothing Then escolaMisiAnterior = escolasPublicas.Find(Function(x) x.Nome.ToLower.StripAccents = estabEnsAnterior.ToLower.StripAccents)
                    If escolaMisiAnterior Is Nothing Then escolaMisiAnterior = New Escolas_Misi

                    If escolaMisiAnterior.IsNew = False Then
                        ' Unlike the line resolution in LoadCandidaturas, this tests whether
                        ' Agrup_Id has a value rather than whether it is 0.
                        dadosMatricula.codigoAgrupamentoAnterior = If(escolaMisiAnterior.Agrup_IdHasValue, escolaMisiAnterior.Agrup_Id, escolaMisiAnterior.Cod_Escola)
                        dadosMatricula.codigoEscolaAnterior = escolaMisiAnterior.Cod_Escola
                    Else
                        ' Private schools are tried by numeric code and then by designation, and
                        ' their Codigo fills both fields.
                        Dim escolaPrivada = escolasPrivadas.Find(Function(x) EnsinoBasico.Utils.CInteger(x.Codigo) = pkEscAnterior)
                        If escolaPrivada Is Nothing Then escolaPrivada = escolasPrivadas.Find(Function(x) x.Designacao.ToLower.StripAccents = estabEnsAnterior.ToLower.StripAccents)
                        If escolaPrivada Is Nothing Then escolaPrivada = New EscolasPrivado_Misi
                        If escolaPrivada.IsNew = False Then
                            dadosMatricula.codigoAgrupamentoAnterior = EnsinoBasico.Utils.CInteger(escolaPrivada.Codigo)
                            dadosMatricula.codigoEscolaAnterior = EnsinoBasico.Utils.CInteger(escolaPrivada.Codigo)
                        Else
                            ' When no school list matches, the codes from the sheet are kept
                            ' unchanged.
                            dadosMatricula.codigoAgrupamentoAnterior = pkAgrAnterior
                            dadosMatricula.codigoEscolaAnterior = pkEscAnterior
                        End If
                    End If

                End If

            End If

            lMat.Add(dadosMatricula)

        Next

        Return lMat
    End Function

    ''' <summary>
    ''' Looks up student ids and process numbers for the given documents with two queries whose
    ''' results are appended into one list. The first is an exact match on OutroDocIdent; the second
    ''' is a match on its first eight characters. The same student can therefore appear twice, once
    ''' with the full document and once with its first eight characters.
    ''' </summary>
    Public Shared Function TryToLoadIdsAlunos(listaNIFeBi As List(Of NIFeBi)) As List(Of NIFeBi)

        Dim lNIFEBi As New List(Of NIFeBi)

        Dim ids1 As List(Of String) = listaNIFeBi.Select(Function(x) x.BI).ToList
        ids1.RemoveAll(Function(x) x.Trim = "")
        ' The placeholder keeps the IN list non-empty when every document was blank.
        If Not ids1.Any Then ids1.Add("SOPARANAOREBENTAR")

        ' Exact-match query through the DALIDENT provider. Each row becomes an NIFeBi holding the
        ' stored document.
        Dim rAll = InovarDal.DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno,
                                                IdentAluno.Columns.NumeroProcesso,
                                                IdentAluno.Columns.OutroDocIdent).From(IdentAluno.Schema).Where(IdentAluno.Columns.OutroDocIdent).In(ids1).ExecuteDataSet().Tables(0)

        For Each r As DataRow In rAll.Rows
            lNIFEBi.Add(New NIFeBi With {.BI = DataRows.Try(r, IdentAluno.Columns.OutroDocIdent),
                                         .IdAluno = DataRows.Try(r, IdentAluno.Columns.Pk_IdentAluno, 0),
                                         .Processo = DataRows.Try(r, IdentAluno.Columns.NumeroProcesso, 0)})
        Next

        ' Uses only the first eight characters of each document for the second, looser match.
        Dim ids2 As List(Of String) = listaNIFeBi.Select(Function(x) x.BI8Digitos).ToList

        ids2.RemoveAll(Function(x) x.Trim = "")
        If Not ids2.Any Then ids2.Add("SOPARANAOREBENTAR")

        ' Builds one LIKE 'prefix%' condition per document and joins them with OR, doubling single
        ' quotes inside each value. LEFT(...,8) returns the stored document cut to eight
        ' characters under the name OutroDocIdent. This runs on the Servidor9 connection.
        Dim rAll2 = SQL.Q(BdItem.Servidor9, InovarDal.DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.NumeroProcesso, "LEFT(" + IdentAluno.Columns.OutroDocIdent + ", 8) OutroDocIdent").From(IdentAluno.Schema).BuildSqlStatement() + " Where " + String.Join(" or ", (From z1 In ids2 Select IdentAluno.Columns.OutroDocIdent + " like '" + z1.Replace("'", "''") + "%'")))

        For Each r As DataRow In rAll2.Rows
            lNIFEBi.Add(New NIFeBi With {.BI = DataRows.Try(r, "OutroDocIdent"),
                                         .IdAluno = DataRows.Try(r, IdentAluno.Columns.Pk_IdentAluno, 0),
                                         .Processo = DataRows.Try(r, IdentAluno.Columns.NumeroProcesso, 0)})
        Next

        ' Exact matches come first, followed by the prefix matches, in query order.
        Return lNIFEBi
    End Function

End Class
