' Stand-in for the maker's InovarServices library (root namespace): the access interface a module implements,
' the enrolment+class summary and the school-year name lookup.
Imports InovarMais.Core
Imports InovarMais.Core.[Shared]

Namespace InovarServices

    ''' <summary>Lets the host list a module under a permission group.</summary>
    Public Interface IConfigureAccess
        ReadOnly Property Grupo As String
        ReadOnly Property NomeDescritivo As String
    End Interface

    ''' <summary>A pupil's enrolment in a school year with the school of its class.</summary>
    Public Class DTOMatriculaTurma
        Public Property Pk_Matricula As Integer
        Public Property Fk_Escola As Integer
        Public Property CEI As Boolean
        Public Property RedutorTurma As Boolean
    End Class

    ''' <summary>Names of the school years (D_NomeAnoEscolar).</summary>
    Public Class NomeAnoEscolarService

        ''' <summary>Short name of school year idAno used in class labels ("5.º"); "" when the year is unknown.</summary>
        Public Shared Function GetNomeAnoAbreviadoTurma(idAno As Integer) As String
            Dim dt = SQL.QP(BdItem.Ident, "SELECT NomeAbreviadoParaTurma FROM D_NomeAnoEscolar WHERE PK_NomeAnoEscolar = @p0", idAno)
            If dt.Rows.Count = 0 Then Return ""
            Return Texto(dt.Rows(0)(0))
        End Function

    End Class

End Namespace
