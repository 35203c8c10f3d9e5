' Stand-in for the maker's InovarSisoDal library (central candidatures): the small bodies exchanged with the
' municipality's central server (JSON, property names as on the wire).
Imports System.Net

Namespace InovarSisoDal.CentralCandidaturas

    ' The reply of a central call.
    Public Class MyResponse
        Public Property Status As HttpStatusCode
        Public Property Mensagem As String
    End Class

    ' Body of ApagaCandidaturaDaEscola.
    Public Class ApagaCandidatura
        Public Property NumeroIdentificacao As String
        Public Property AnoLetivo As Integer
        Public Property AnoCurricular As Integer
        Public Property CodigoAgrupamento As Integer
        Public Property LoginInovar As String
    End Class

    ' Body of UpdateAnotacoes: one property value of a candidatura.
    Public Class UpdatePropCandidatura
        Public Property IdCandidatura As Integer
        Public Property Propvalue As String
    End Class

End Namespace

Namespace InovarSisoDal.CentralMatriculas

    ' Body of the comparador: the pupils of one school and curricular year to compare.
    Public Class DadosComparador
        Public Property AnoLetivo As Integer
        Public Property AnoCurricular As Integer
        Public Property CodigoEscola As Integer
        Public Property CodigoMunicipio As Integer
        Public Property Alunos As New List(Of AlunosComparador)
    End Class

    Public Class AlunosComparador
        Public Property CodigoInterno As String
        Public Property NIF As String
    End Class

End Namespace
