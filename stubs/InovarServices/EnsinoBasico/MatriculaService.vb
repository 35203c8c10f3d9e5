' Stand-in for the maker's InovarServices library (EnsinoBasico): a pupil's enrolment in basic/secondary education -
' its subjects (M_DisciplinaMatricula with C_Disciplina), course, guardian and the enrolment of a given school year.
Imports InovarMais.Core
Imports InovarMais.Core.[Shared]

Namespace InovarServices.EnsinoBasico

    ''' <summary>Education levels.</summary>
    Public Enum NivelEnsino
        PRE
        PR
        S3C
        ES
    End Enum

    Public Class MatriculaService

        ''' <summary>A foreign language taken in an enrolment.</summary>
        Public Class LinguaEstrangeira
            Public Property Disciplina As String
        End Class

        ''' <summary>The course an enrolment follows.</summary>
        Public Class AlunoCurso
            Public Property fkCurso As Integer
        End Class

        ''' <summary>True when one of the enrolment's subjects is Educação Moral e Religiosa.</summary>
        Public Function VerificarMatriculaTemMoral(pkMatricula As Integer) As Boolean
            For Each r As DataRow In Disciplinas(pkMatricula).Rows
                Dim nome = (New GLOBAL_.UtilService()).NormComp(Texto(r("NomeExtenso")))
                If nome.StartsWith("EDUCACAO MORAL", StringComparison.Ordinal) Then Return True
            Next
            Return False
        End Function

        ''' <summary>The enrolment's foreign languages keyed by their slot ("LEI", "LEII", ...).</summary>
        Public Function GetLinguasEstrangeiras(pkMatricula As Integer) As Dictionary(Of String, LinguaEstrangeira)
            Dim linguas As New Dictionary(Of String, LinguaEstrangeira)(StringComparer.OrdinalIgnoreCase)
            For Each r As DataRow In Disciplinas(pkMatricula).Rows
                Dim slot = Texto(r("LinguaEstrangeira")).Trim()
                If slot <> "" AndAlso Not linguas.ContainsKey(slot) Then
                    linguas.Add(slot, New LinguaEstrangeira With {.Disciplina = Texto(r("NomeExtenso"))})
                End If
            Next
            Return linguas
        End Function

        ''' <summary>The course of the enrolment (through its class's curricular offer); fkCurso 0 when none is found.</summary>
        Public Function GetAlunoCurso(pkMatricula As Integer) As AlunoCurso
            Dim dt = SQL.QP(BdItem.Basico, "SELECT mc.FK_Curso FROM M_Matricula m " &
                                           "JOIN M_OfertaCurricular oc ON oc.FK_Turma = m.FK_Turma " &
                                           "JOIN C_MatrizCurricular mc ON mc.PK_MatrizCurricular = oc.FK_MatrizCurricular " &
                                           "WHERE m.PK_Matricula = @p0", pkMatricula)
            Return New AlunoCurso With {.fkCurso = If(dt.Rows.Count > 0, Inteiro(dt.Rows(0)(0)), 0)}
        End Function

        ''' <summary>The guardian with that id and the postal code of the residence; an empty object when there is none.</summary>
        Public Function DaDadosEncarregadoEducacao(fkEncarregado As Integer) As DALDTOs.DTOEncEducacao
            Dim dt = SQL.QP(BdItem.Ident, "SELECT PK_EncarregadoEducacao, Nome, NIF, Residencia, FK_CodigoPostal FROM D_EncarregadoEducacao " &
                                          "WHERE PK_EncarregadoEducacao = @p0", fkEncarregado)
            Dim ee As New DALDTOs.DTOEncEducacao()
            If dt.Rows.Count = 0 Then Return ee
            Dim r = dt.Rows(0)
            ee.PK_EncarregadoEducacao = Inteiro(r("PK_EncarregadoEducacao"))
            ee.Nome = Texto(r("Nome"))
            ee.Nif = Texto(r("NIF"))
            ee.Residencia = Texto(r("Residencia"))
            Dim cp = (New GLOBAL_.MISI.CodigoPostalService.CachedLoader()).GetCodigoPostal(Inteiro(r("FK_CodigoPostal")))
            ee.CP4 = cp.Codigo4Dig
            ee.CP3 = cp.Codigo3Dig
            ee.Localidade = cp.Localidade
            Return ee
        End Function

        ''' <summary>The pupil's enrolment in that school year (the latest one still standing); 0 when there is none.</summary>
        Public Function DaIDMatriculaPeloAnoLectivo(pkAluno As Integer, anoLetivo As Integer) As Integer
            Dim m = MatriculaDoAno(pkAluno, anoLetivo)
            Return If(m Is Nothing, 0, m.Pk_Matricula)
        End Function

        ''' <summary>
        ''' The pupil's enrolment in a school year with its class's school, or Nothing. Annulled (situation 2) and
        ''' transferred (3) enrolments do not count, as in the program's own enrolment lists; the latest one wins.
        ''' </summary>
        Friend Shared Function MatriculaDoAno(pkAluno As Integer, anoLetivo As Integer) As DTOMatriculaTurma
            Dim dt = SQL.QP(BdItem.Basico, "SELECT m.PK_Matricula, t.FK_Escola, m.CEI, m.ReduzTurma FROM M_Matricula m " &
                                           "JOIN M_Turma t ON t.PK_Turma = m.FK_Turma " &
                                           "WHERE m.FK_Aluno = @p0 AND t.AnoLectivo = @p1 AND COALESCE(m.FK_SituacaoDaMatricula, 0) NOT IN (2, 3) " &
                                           "ORDER BY m.DataMatricula DESC, m.PK_Matricula DESC", pkAluno, anoLetivo)
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r = dt.Rows(0)
            Return New DTOMatriculaTurma With {
                .Pk_Matricula = Inteiro(r("PK_Matricula")),
                .Fk_Escola = Inteiro(r("FK_Escola")),
                .CEI = Sim(r("CEI")),
                .RedutorTurma = Sim(r("ReduzTurma"))}
        End Function

        ''' <summary>The enrolment's subjects: NomeExtenso and the foreign-language slot (or NULL).</summary>
        Private Shared Function Disciplinas(pkMatricula As Integer) As DataTable
            Return SQL.QP(BdItem.Basico, "SELECT d.NomeExtenso, dm.LinguaEstrangeira FROM M_DisciplinaMatricula dm " &
                                         "JOIN C_Disciplina d ON d.PK_Disciplina = dm.FK_Disciplina " &
                                         "WHERE dm.FK_Matricula = @p0 ORDER BY dm.PK_DisciplinaMatricula", pkMatricula)
        End Function

    End Class

    Public Class MatriculasNovoLayoutService

        ''' <summary>The pupil's enrolment in that school year with its class's school; Nothing when there is none.</summary>
        Public Function DaMatriculaETurma(pkAluno As Integer, anoLetivo As Integer) As DTOMatriculaTurma
            Return MatriculaService.MatriculaDoAno(pkAluno, anoLetivo)
        End Function

    End Class

End Namespace
