''' <summary>
''' One published file per school year; URLDownloadFicheiro is relative to the central URL.
''' </summary>
Public Class PublicacaoColocados
    Public Property IdAno As Integer
    Public Property NomeAno As String
    Public Property URLDownloadFicheiro As String

End Class
