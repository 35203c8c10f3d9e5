''' <summary>
''' Log entry for an application action, tagged with municipality, cluster, login and school year;
''' here AnoLetivo is text, not an integer.
''' </summary>
Public Class LogCandidaturas
    Public Property CodigoMunicipio As Integer
    Public Property CodigoAgrupamento As Integer
    Public Property Tipo As Integer
    Public Property Agrupamento As String
    Public Property DescricaoDoLog As String
    Public Property LoginInovar As String
    Public Property AnoLetivo As String
    Public Property CodAnoCurricular As Integer
    Public Property AnoCurricular As String


End Class
