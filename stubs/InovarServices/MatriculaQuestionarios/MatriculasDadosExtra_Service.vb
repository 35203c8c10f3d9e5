' Stand-in for the maker's InovarServices library (MatriculaQuestionarios): the guardian's addresses given in the
' enrolment questionnaire of a school year (M_MatriculaDadosEncEdu).
Imports InovarMais.Core
Imports InovarMais.Core.[Shared]

Namespace InovarServices.MatriculaQuestionarios

    ''' <summary>Free-text home and work addresses of the guardian, each with its postal-code text.</summary>
    Public Class MatriculaDadosEncEdu
        Public Property Morada As String
        Public Property CodPostal As String
        Public Property MoradaTrabalho As String
        Public Property CodPostalTrabalho As String
    End Class

    Public Class MatriculasDadosExtra_Service

        ''' <summary>The questionnaire answers for the pupil in that school year; an object with no texts when there are none.</summary>
        Public Shared Function GetRegistoDadosEE(pkAluno As Integer, anoLetivo As Integer) As MatriculaDadosEncEdu
            Dim dt = SQL.QP(BdItem.Basico, "SELECT Morada, CodPostal, MoradaTrabalho, CodPostalTrabalho FROM M_MatriculaDadosEncEdu " &
                                           "WHERE IdAluno = @p0 AND AnoLetivo = @p1 ORDER BY PK_MatriculaDadosEncEdu DESC", pkAluno, anoLetivo)
            Dim dados As New MatriculaDadosEncEdu()
            If dt.Rows.Count > 0 Then
                Dim r = dt.Rows(0)
                If Not IsDBNull(r("Morada")) Then dados.Morada = CStr(r("Morada"))
                If Not IsDBNull(r("CodPostal")) Then dados.CodPostal = CStr(r("CodPostal"))
                If Not IsDBNull(r("MoradaTrabalho")) Then dados.MoradaTrabalho = CStr(r("MoradaTrabalho"))
                If Not IsDBNull(r("CodPostalTrabalho")) Then dados.CodPostalTrabalho = CStr(r("CodPostalTrabalho"))
            End If
            Return dados
        End Function

    End Class

End Namespace
