''' <summary>
''' Describes the courses a school offers, and Cursos starts as an empty list. CursoOferta's empty
''' constructor leaves the code at 0 and the name Nothing.
''' </summary>
Public Class OfertasCentral
    Public Property CodigoEscola As Integer
    Public Property NomeEscola As String
    Public Property Cursos As New List(Of CursoOferta)

End Class

Public Class CursoOferta
    Public Property CodigoCurso As Integer
    Public Property NomeCurso As String

    Public Sub New(_codigoCurso As Integer, _nomeCurso As String)
        CodigoCurso = _codigoCurso
        NomeCurso = _nomeCurso

    End Sub

    Public Sub New()
    End Sub
End Class
