' Looks up a student's internal id by process number, then returns the course code from that
' student's most recent enrolment, or 0 when either lookup finds nothing.
Imports InovarMais.Core

Public Class CurriculoHelper
    Public Shared Function GetUltimoCursoDoAluno(processo As Integer) As Integer
        ' No student with this process number returns 0.
        Dim dtAluno = SQL.Q([Shared].BdItem.BDIdent, "select pk_identaluno from i_identaluno where numeroprocesso = " & processo.ToString)
        If dtAluno.Rows.Count = 0 Then Return 0
        Dim idAluno As Integer = dtAluno.Rows(0)(0)
        ' The course is reached through curriculum matrix, curricular offer and class, and sorting
        ' by enrolment date descending puts the latest enrolment in row 0.
        Dim myDt = SQL.Q([Shared].BdItem.BDEnsinoBasico, "select Codigo_Interno from C_Curso join C_MatrizCurricular on PK_Curso = FK_Curso join M_OfertaCurricular oc on PK_MatrizCurricular = FK_MatrizCurricular join m_turma t on oc.fk_turma = pk_turma join m_matricula m on pk_turma = m.fk_turma where FK_Aluno = " & idAluno & " order by DataMatricula desc")
        If myDt.Rows.Count = 0 Then
            Return 0
        Else
            Return myDt.Rows(0)(0)
        End If
    End Function
End Class
