''' <summary>
''' Sibling names, years and process numbers for one application, keyed by IdCandidatura.
''' </summary>
Public Class UpdateIrmaosAnos
    Public Property IdCandidatura As Integer
    Public Property Irmaos As String
    Public Property Anos As String
    Public Property lProcessos As List(Of Integer)
End Class
