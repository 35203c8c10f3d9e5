''' <summary>The program's own queries on the school databases (built from stubs/db).</summary>
Public Class DadosTests
    Public Sub New()
        Ambiente.Garantir()
    End Sub

    <Fact>
    Public Sub UltimoCursoEODaMatriculaMaisRecente()
        ' André: 10th year in course 278 (2020), renewed into 280 (2021).
        Assert.Equal(280, CurriculoHelper.GetUltimoCursoDoAluno(1009))
        ' Miguel has enrolments only in the vocational database.
        Assert.Equal(0, CurriculoHelper.GetUltimoCursoDoAluno(1014))
        ' No pupil has this process number.
        Assert.Equal(0, CurriculoHelper.GetUltimoCursoDoAluno(9999))
    End Sub

    <Fact>
    Public Sub AlunosDoNivelPorRamo()
        Dim alunos = Function(idAno As Integer) SharedFunctions.DTAlunosDoNivel(idAno).Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))).OrderBy(Function(x) x).ToArray()
        ' pre-school: every pre-school level, whatever the year asked
        Assert.Equal({1, 2}, alunos(1))
        Assert.Equal(alunos(1), alunos(3))
        ' 1st year: pre-school levels plus 1st-year pupils who did not pass
        Assert.Equal({1, 2, 17}, alunos(5))
        ' 5th year: 4th-year pupils who passed (not the transferred one) plus 5th-year pupils who did not pass
        Assert.Equal({3, 4, 5}, alunos(9))
        ' 10th year: the 9th and 10th year, with no pass filter
        Assert.Equal({7, 8, 9, 10, 16}, alunos(14))
    End Sub
End Class
