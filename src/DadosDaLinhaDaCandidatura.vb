''' <summary>
''' Carries one line of an application, linked to its header through Fk_CandidaturasCab, with
''' school, course, option subject and sibling data. Disciplinas starts as an empty list, but
''' ProcessosDosIrmaos stays Nothing until it is assigned. Callers must check ProcessosDosIrmaos
''' before using it, and sibling names and years are single strings.
''' </summary>
Public Class DadosDaLinhaDaCandidatura
    Public Property Fk_CandidaturasCab As Integer

    Public Property AnoLetivo As Integer
    Public Property AnoCurricular As Integer

    Public Property CodigoMunicipio As Integer
    Public Property CodigoEscola As Integer
    Public Property CodigoEscolaAntiga As Integer
    Public Property CodigoAgrupamento As Integer

    Public Property CodigoCurso As Integer
    Public Property NomeCurso As String

    Public Property Disciplinas As New List(Of String)

    Public Property IPSS As Boolean

#Region "Irmãos"
    Public Property TemIrmaoNaEscola As Boolean
    Public Property AnosEscolariedadeDosIrmaos As String
    Public Property NomeDosIrmaos As String
    Public Property ProcessosDosIrmaos As List(Of Integer)
#End Region


    Public Property DisciplinasDeOpcaoSuportadas As Boolean
    Public Property MudancaCurso As Boolean

    Public Property IntegraUnidadeELI As Boolean
End Class
