' Finds students enrolled in a given school year who may be siblings by matching surnames against
' student and guardian names, and loads single students by process number or by student id. A
' caller can take two surnames from a full name with GetListDoisApelidos and pass them to
' SearchForStudent. Each lookup first queries the AreaAluno database. When
' SubSistema.TemProfissional(False) is true, it then runs a matching query against the
' Profissional database and merges those rows into the same DataTable. Student, school-year and
' guardian names come from Agrupamento tables, reached by the database name from SQL.GetBdName,
' and each result row becomes an Irmao.
Imports InovarMais.Core
Imports InovarMais.Core.[Shared]
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarServices

Public Class PesquisaIrmaosService

    ''' <summary>
    ''' Returns the last two words of a name once connecting words are removed. For example, "Maria
    ''' da Silva Santos" becomes Maria, Silva, Santos, and Skip(1) leaves Silva and Santos. With
    ''' fewer than two words left, Skip gets a negative count and every remaining word is returned,
    ''' so "Ana" gives just Ana.
    ''' </summary>
    Public Shared Function GetListDoisApelidos(nome As String) As List(Of String)
        ' Splitting on a single space keeps empty entries from doubled or trailing spaces. An
        ' empty entry is not a stop word, so it can end up among the two returned words.
        Dim names = nome.Split(" ").ToList()
        Dim stopWords = {"das", "dos", "da", "de", "do", "e"}.ToList()
        ' The match trims and lowercases each word, so "Da" and " de" are removed too, while the
        ' kept words keep their original case and spacing.
        names.RemoveAll(Function(x) stopWords.Contains(x.Trim().ToLower()))
        Return names.Skip(names.Count - 2).Take(2).ToList()
    End Function

    Public Shared Function SearchForStudent(anoLetivo As Integer, codEscola As Integer, apelido As List(Of String), apelidosEE As List(Of String)) As List(Of Irmao)

        ' The MISI school code is turned into the grouping's internal school id. Only the first
        ' matching row is used here, while GetStudent uses every match.
        Dim IdEscola As Integer = SQL.Q(BdItem.Agrupamento, "select PK_EscolaAgrupamento from D_EscolasAgrupamento where CodigoEscolaMISI = " & codEscola).FirstCell(0)
        ' The {0} placeholder is later filled by FormatWith with one of the name conditions built
        ' below, so the same template serves all three searches.
        Dim sqlPai = "select numeroprocesso, pai, mae, i.Nome, ee.nome NomeEE, FK_Ano, PK_Matricula, PK_IdentAluno, d.Designacao Ano, d.NomeAbreviadoParaTurma, M_Turma.Designacao Turma, d.Pk_NomeAnoEscolar from M_Matricula " &
                "join M_Turma on fk_turma = PK_Turma join " & SQL.GetBdName(BdItem.Agrupamento) & ".dbo.I_IdentAluno i on FK_Aluno = PK_IdentAluno join " & SQL.GetBdName(BdItem.Agrupamento) & ".dbo.D_NomeAnoEscolar d on FK_Ano = PK_NomeAnoEscolar left join " &
                SQL.GetBdName(BdItem.Agrupamento) & ".dbo.D_EncarregadoEducacao ee on FK_EncarregadoEducacao = PK_EncarregadoEducacao where AnoLectivo = " & anoLetivo & " and FK_SituacaoDaMatricula in (1, 8, 6, 4) and M_Turma.FK_Escola = " & IdEscola & " and ({0}) "

        Dim whereAluno As String = ""
        ' Joining with "and" means the student's name must contain every given surname. For
        ' example, Silva and Santos give two LIKE '%...%' terms joined by and. Accents are
        ' stripped and the collation ignores case and accents, and single quotes are doubled so a
        ' name such as O'Neil stays inside the literal.
        If apelido.Any Then
            Dim listaAluno As New List(Of String)
            For Each apl As String In apelido
                listaAluno.Add(" CONVERT(varchar(500), i.Nome) COLLATE Cyrillic_General_CI_AI like '%" & apl.Trim.StripAccents.Replace("'", "''") & "%'")
            Next
            whereAluno = String.Join(" and ", listaAluno)
        End If

        Dim whereEE As String = ""
        ' Matches students whose guardian's name contains every guardian surname, so a sibling
        ' registered under a different surname is still found through the shared guardian.
        If apelidosEE.Any Then
            Dim listaEE As New List(Of String)
            For Each apl As String In apelidosEE
                listaEE.Add(" CONVERT(varchar(500), ee.nome) COLLATE Cyrillic_General_CI_AI like '%" & apl.Trim.StripAccents.Replace("'", "''") & "%'")
            Next
            whereEE = String.Join(" and ", listaEE)
        End If

        Dim whereAlunoEE As String = ""
        ' A broader search: the student's own name only has to contain any one of the student or
        ' guardian surnames, because the parts are joined with "or".
        If apelidosEE.Any OrElse apelido.Any Then
            Dim listaAluno As List(Of String) = apelido.DeepClone
            listaAluno.AddRange(apelidosEE.DeepClone)
            Dim listaAlunoEE As New List(Of String)
            For Each apl As String In listaAluno
                listaAlunoEE.Add(" CONVERT(varchar(500), i.Nome) COLLATE Cyrillic_General_CI_AI like '%" & apl.Trim.StripAccents.Replace("'", "''") & "%'")
            Next
            whereAlunoEE = String.Join(" or ", listaAlunoEE)
        End If

        ' This query is skipped when no student surnames were given, as an empty "()" is not valid SQL.
        Dim dtAluno As New DataTable
        ' dtAluno starts as an empty table, so when no student surnames were given, the Merge
        ' calls below take their schema from the first query that does run.
        If Not String.IsNullOrEmpty(whereAluno) Then dtAluno = SQL.Q(BdItem.AreaAluno, sqlPai.FormatWith(whereAluno))
        If Not String.IsNullOrEmpty(whereEE) Then
            Dim dtEE = SQL.Q(BdItem.AreaAluno, sqlPai.FormatWith(whereEE))
            ' Merge appends these rows to the earlier ones. A student found by more than one
            ' search appears more than once until the loop at the end removes the repeats.
            dtAluno.Merge(dtEE)
        End If

        If Not String.IsNullOrEmpty(whereAlunoEE) Then
            Dim dtAlunoEE = SQL.Q(BdItem.AreaAluno, sqlPai.FormatWith(whereAlunoEE))
            dtAluno.Merge(dtAlunoEE)
        End If

        ' The professional subsystem reaches enrolments from the class through the curricular
        ' offer, shift and enrolment-line tables, and uses different column names for school,
        ' enrolment situation and guardian. Only the template changes; the three searches are
        ' repeated against the Profissional database.
        If (SubSistema.TemProfissional(False)) Then
            sqlPai = "select numeroprocesso, pai, mae, i.Nome, ee.nome NomeEE, FK_Ano, PK_Matricula, PK_IdentAluno, d.Designacao Ano, d.NomeAbreviadoParaTurma, M_Turma.Designacao Turma, d.Pk_NomeAnoEscolar  from m_turma  join M_OfertaCurricular on PK_Turma = FK_Turma  join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular  join M_LinhaMatricula on PK_OfertaTurno = FK_OfertaTurno  join M_Matricula on FK_Matricula = PK_Matricula join " & SQL.GetBdName(BdItem.Agrupamento) & ".dbo.I_IdentAluno i on FK_Aluno = PK_IdentAluno join " & SQL.GetBdName(BdItem.Agrupamento) & ".dbo.D_NomeAnoEscolar d on FK_Ano = PK_NomeAnoEscolar left join " & SQL.GetBdName(BdItem.Agrupamento) & ".dbo.D_EncarregadoEducacao ee on EncarregadoEducacao = PK_EncarregadoEducacao where AnoLectivo = " & anoLetivo & " and FK_SituacaoMatricula in (1, 4) and M_Turma.FK_EscolaAgrupamento = " & IdEscola & " and ({0}) "

            ' These conditions come out identical to the ones built above, because they are made
            ' from the same two input lists.
            If apelido.Any Then
                Dim listaAluno As New List(Of String)
                For Each apl As String In apelido
                    listaAluno.Add(" CONVERT(varchar(500), i.Nome) COLLATE Cyrillic_General_CI_AI like '%" & apl.Trim.StripAccents.Replace("'", "''") & "%'")
                Next
                whereAluno = String.Join(" and ", listaAluno)
            End If

            If apelidosEE.Any Then
                Dim listaEE As New List(Of String)
                For Each apl As String In apelidosEE
                    listaEE.Add(" CONVERT(varchar(500), ee.nome) COLLATE Cyrillic_General_CI_AI like '%" & apl.Trim.StripAccents.Replace("'", "''") & "%'")
                Next
                whereEE = String.Join(" and ", listaEE)
            End If

            If apelidosEE.Any OrElse apelido.Any Then
                Dim listaAluno As List(Of String) = apelido.DeepClone
                listaAluno.AddRange(apelidosEE.DeepClone)
                Dim listaAlunoEE As New List(Of String)
                For Each apl As String In listaAluno
                    listaAlunoEE.Add(" CONVERT(varchar(500), i.Nome) COLLATE Cyrillic_General_CI_AI like '%" & apl.Trim.StripAccents.Replace("'", "''") & "%'")
                Next
                whereAlunoEE = String.Join(" or ", listaAlunoEE)
            End If

            ' Results from the Profissional database are added to the same table, so one list
            ' covers both subsystems.
            If Not String.IsNullOrEmpty(whereAluno) Then dtAluno.Merge(SQL.Q(BdItem.Profissional, sqlPai.FormatWith(whereAluno)))
            If Not String.IsNullOrEmpty(whereEE) Then
                Dim dtEE = SQL.Q(BdItem.Profissional, sqlPai.FormatWith(whereEE))
                dtAluno.Merge(dtEE)
            End If

            If Not String.IsNullOrEmpty(whereAlunoEE) Then
                Dim dtAlunoEE = SQL.Q(BdItem.Profissional, sqlPai.FormatWith(whereAlunoEE))
                dtAluno.Merge(dtAlunoEE)
            End If
        End If

        Dim irmaos As New List(Of Irmao)
        ' Removes repeated students by IdAluno with a linear scan over those already added. The
        ' first row seen for a student is kept, so AreaAluno rows come before Profissional ones,
        ' and rows from the all-surnames search come before the guardian and any-surname searches.
        For Each dr As DataRow In dtAluno.Rows
            If (irmaos.Any(Function(x) x.IdAluno = dr.Try("PK_IdentAluno", 0))) Then
                Continue For
            Else
                Dim aluno As New Irmao()
                ' dr.Try is given 0 as the fallback for numeric columns and no fallback for text
                ' columns.
                aluno.Processo = dr.Try("numeroprocesso", 0)
                aluno.Nome = dr.Try("Nome")
                aluno.IdMatricula = dr.Try("PK_Matricula", 0)
                aluno.IdAluno = dr.Try("PK_IdentAluno", 0)
                aluno.Turma = dr.Try("Turma")
                aluno.Ano = dr.Try("Ano")
                aluno.AnoAbreviado = dr.Try("NomeAbreviadoParaTurma")
                aluno.Pai = dr.Try("pai")
                aluno.Mae = dr.Try("mae")
                aluno.EE = dr.Try("NomeEE")
                aluno.IdAno = dr.Try("FK_Ano", 0)
                irmaos.Add(aluno)
            End If
        Next
        Return irmaos
    End Function

    ''' <summary>
    ''' Loads one student by process number in the given year, across every internal school id that
    ''' shares the MISI code. It returns Nothing when the code matches no school or when no
    ''' enrolment is found.
    ''' </summary>
    Public Shared Function GetStudent(processo As Integer, anoLetivo As Integer, codEscola As Integer) As Irmao
        Dim listEscolasAreaAluno As List(Of Integer) = SQL.Q(BdItem.Agrupamento, "select PK_EscolaAgrupamento from D_EscolasAgrupamento where CodigoEscolaMISI = " & codEscola).Distinct("PK_EscolaAgrupamento")
        ' Returning early also avoids building an empty "in ()" list, which the query below could
        ' not run.
        If (Not listEscolasAreaAluno.Any) Then
            Return Nothing
        End If
        Dim sqlPai = "select numeroprocesso, pai, mae, i.Nome, ee.nome NomeEE, PK_Matricula, PK_IdentAluno, FK_Ano, d.Designacao Ano, d.NomeAbreviadoParaTurma, M_Turma.Designacao Turma from M_Matricula " &
                "join M_Turma on fk_turma = PK_Turma join " & SQL.GetBdName(BdItem.Agrupamento) & ".dbo.I_IdentAluno i on FK_Aluno = PK_IdentAluno join " & SQL.GetBdName(BdItem.Agrupamento) & ".dbo.D_NomeAnoEscolar d on FK_Ano = PK_NomeAnoEscolar left join " &
                SQL.GetBdName(BdItem.Agrupamento) & ".dbo.D_EncarregadoEducacao ee on FK_EncarregadoEducacao = PK_EncarregadoEducacao where AnoLectivo = " & anoLetivo & " and FK_SituacaoDaMatricula in (1, 8, 6, 4) and M_Turma.FK_Escola in (" & String.Join(", ", listEscolasAreaAluno) & ")  and numeroprocesso = " & processo
        Dim dtAluno = SQL.Q(BdItem.AreaAluno, sqlPai)
        If (SubSistema.TemProfissional(False)) Then
            sqlPai = "select numeroprocesso, pai, mae, i.Nome, ee.nome NomeEE, PK_Matricula, PK_IdentAluno, FK_Ano, d.Designacao Ano, d.NomeAbreviadoParaTurma, M_Turma.Designacao Turma  from m_turma  join M_OfertaCurricular on PK_Turma = FK_Turma  join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular  join M_LinhaMatricula on PK_OfertaTurno = FK_OfertaTurno  join M_Matricula on FK_Matricula = PK_Matricula join " & SQL.GetBdName(BdItem.Agrupamento) & ".dbo.I_IdentAluno i on FK_Aluno = PK_IdentAluno join " & SQL.GetBdName(BdItem.Agrupamento) & ".dbo.D_NomeAnoEscolar d on FK_Ano = PK_NomeAnoEscolar left join " & SQL.GetBdName(BdItem.Agrupamento) & ".dbo.D_EncarregadoEducacao ee on EncarregadoEducacao = PK_EncarregadoEducacao where AnoLectivo = " & anoLetivo & " and FK_SituacaoMatricula in (1, 4) and M_Turma.FK_EscolaAgrupamento in (" & String.Join(", ", listEscolasAreaAluno) & ")  and numeroprocesso = " & processo
            ' If the student appears in both databases, the AreaAluno row comes first and is the
            ' one used below.
            dtAluno.Merge(SQL.Q(BdItem.Profissional, sqlPai))
        End If

        If dtAluno.Rows.Count = 0 Then Return Nothing

        ' Only the first row is mapped, so any further enrolments for the same process number are
        ' ignored.
        Dim dr As DataRow = dtAluno.Rows(0)
        Dim aluno As New Irmao()
        aluno.Processo = dr.Try("numeroprocesso", 0)
        aluno.Nome = dr.Try("Nome")
        aluno.IdMatricula = dr.Try("PK_Matricula", 0)
        aluno.IdAluno = dr.Try("PK_IdentAluno", 0)
        aluno.Turma = dr.Try("Turma")
        aluno.Ano = dr.Try("Ano")
        aluno.AnoAbreviado = dr.Try("NomeAbreviadoParaTurma")
        aluno.Pai = dr.Try("pai")
        aluno.Mae = dr.Try("mae")
        aluno.EE = dr.Try("NomeEE")
        aluno.IdAno = dr.Try("FK_Ano", 0)
        Return aluno
    End Function

    ''' <summary>
    ''' Loads one student by student id in the given year, with no school filter, again trying
    ''' AreaAluno before Profissional.
    ''' </summary>
    Public Shared Function GetStudentByFKAluno(fkAluno As Integer, anoLetivo As Integer) As Irmao


        Dim sqlPai = "select numeroprocesso, pai, mae, i.Nome, ee.nome NomeEE, PK_Matricula, PK_IdentAluno, d.Designacao Ano, d.NomeAbreviadoParaTurma, M_Turma.Designacao Turma, d.Pk_NomeAnoEscolar from M_Matricula " &
                "join M_Turma on fk_turma = PK_Turma join " & SQL.GetBdName(BdItem.Agrupamento) & ".dbo.I_IdentAluno i on FK_Aluno = PK_IdentAluno join " & SQL.GetBdName(BdItem.Agrupamento) & ".dbo.D_NomeAnoEscolar d on FK_Ano = PK_NomeAnoEscolar left join " &
                SQL.GetBdName(BdItem.Agrupamento) & ".dbo.D_EncarregadoEducacao ee on FK_EncarregadoEducacao = PK_EncarregadoEducacao where AnoLectivo = " & anoLetivo & " and FK_SituacaoDaMatricula in (1, 8, 6, 4)  and pk_identaluno = " & fkAluno
        Dim dtAluno = SQL.Q(BdItem.AreaAluno, sqlPai)
        If (SubSistema.TemProfissional(False)) Then
            sqlPai = "select numeroprocesso, pai, mae, i.Nome, ee.nome NomeEE, PK_Matricula, PK_IdentAluno, d.Designacao Ano, d.NomeAbreviadoParaTurma, M_Turma.Designacao Turma, d.Pk_NomeAnoEscolar   from m_turma  join M_OfertaCurricular on PK_Turma = FK_Turma  join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular  join M_LinhaMatricula on PK_OfertaTurno = FK_OfertaTurno  join M_Matricula on FK_Matricula = PK_Matricula join " & SQL.GetBdName(BdItem.Agrupamento) & ".dbo.I_IdentAluno i on FK_Aluno = PK_IdentAluno join " & SQL.GetBdName(BdItem.Agrupamento) & ".dbo.D_NomeAnoEscolar d on FK_Ano = PK_NomeAnoEscolar left join " & SQL.GetBdName(BdItem.Agrupamento) & ".dbo.D_EncarregadoEducacao ee on EncarregadoEducacao = PK_EncarregadoEducacao where AnoLectivo = " & anoLetivo & " and FK_SituacaoMatricula in (1, 4)  and pk_identaluno = " & fkAluno
            dtAluno.Merge(SQL.Q(BdItem.Profissional, sqlPai))
        End If

        If dtAluno.Rows.Count = 0 Then Return Nothing

        Dim dr As DataRow = dtAluno.Rows(0)
        Dim aluno As New Irmao()
        aluno.Processo = dr.Try("numeroprocesso", 0)
        aluno.Nome = dr.Try("Nome")
        aluno.IdMatricula = dr.Try("PK_Matricula", 0)
        aluno.IdAluno = dr.Try("PK_IdentAluno", 0)
        aluno.Turma = dr.Try("Turma")
        aluno.Ano = dr.Try("Ano")
        aluno.AnoAbreviado = dr.Try("NomeAbreviadoParaTurma")
        aluno.Pai = dr.Try("pai")
        aluno.Mae = dr.Try("mae")
        aluno.EE = dr.Try("NomeEE")
        ' This select has no FK_Ano column. Pk_NomeAnoEscolar holds the same value, because the
        ' year table is joined on FK_Ano = PK_NomeAnoEscolar.
        aluno.IdAno = dr.Try("Pk_NomeAnoEscolar", 0)
        Return aluno
    End Function

    ''' <summary>
    ''' One search result, copied field by field from a query row. IdAluno is the key
    ''' SearchForStudent uses to drop repeats. Pai, Mae and EE hold the parents' and guardian's
    ''' names, which can be compared to judge whether two students are siblings.
    ''' </summary>
    Public Class Irmao
        Public Property Processo As Integer
        Public Property Nome As String
        Public Property IdMatricula As Integer
        Public Property IdAluno As Integer
        Public Property Turma As String
        Public Property Ano As String
        Public Property AnoAbreviado As String
        Public Property Pai As String
        Public Property Mae As String
        Public Property EE As String
        ''' <summary>
        ''' Year-of-schooling id, taken from FK_Ano or from Pk_NomeAnoEscolar depending on the
        ''' lookup.
        ''' </summary>
        Public Property IdAno As Integer
    End Class

End Class
