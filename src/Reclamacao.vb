''' <summary>
''' Describes a complaint by one school and cluster against another, and each side keeps its codes
''' and names. ReclamacaoController sends Id to the server and uses it to remove the complaint from
''' its list once it is accepted or refused. The class also keeps the complaint's status and status
''' date and links to an application through IDCandidatura.
''' </summary>
Public Class Reclamacao
    Public Property Id As Integer
    Public Property NumeroDeIdentificacao As String
    Public Property Nome As String

    Public Property CodigoAgrupamentoReclama As Integer

    Public Property CodigoEscolaReclama As Integer
    Public Property NomeEscolaReclama As String
    Public Property NomeAgrupamentoReclama As String

    ''' <summary>
    ''' Código de Agrupamento da Reclamada
    ''' </summary>
    Public Property CodigoAgrupamentoReclamado As Integer
    Public Property CodigoEscolaReclamada As Integer
    Public Property NomeEscolaReclamada As String
    Public Property NomeAgrupamentoReclamado As String

    Public Property MoradaReclamada As String
    Public Property DataReclamacao As Date
    Public Property Estado As EstadoReclamacao
    Public Property DataEstado As Date
    Public Property AnoLetivo As Integer
    Public Property CodigoMunicipio As Integer
    Public Property IDCandidatura As Integer
End Class
