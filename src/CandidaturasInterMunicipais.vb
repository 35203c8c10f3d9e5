''' <summary>
''' Holds six text fields for an inter-municipal application, with the preference order stored as a
''' string too.
''' </summary>
Public Class CandidaturasInterMunicipais

    Public Property NrsIdetificacao As String
    Public Property NomeAluno As String
    Public Property NomeEncarregado As String
    Public Property OrdemPreferencia As String
    Public Property MunicipioFora As String
    Public Property AgrupamentoFora As String
End Class
