' Holds a school and a course as two plain string properties.
Namespace Municipio
Public Class EscolaECursoParaCombo
    Public Property Escola() As String
    Public Property Curso() As String

End Class
End Namespace
