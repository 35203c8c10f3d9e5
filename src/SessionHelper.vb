''' <summary>
''' Keeps session values as Shared properties, so one set of values is visible to all code in the
''' process.
''' </summary>
Public Class SessionHelper
    Public Shared Property IdEscola As Integer
    Public Shared Property CodigoMunicipio As Integer
    Public Shared Property AnoLetivo As Integer
    Public Shared Property CodigoAgrupamento As Integer
    Public Shared Property Inovar As Boolean
    Public Shared Property Username As String
End Class
