' Stand-in for the maker's InovarServices library (DALDTOs): plain data objects handed out by the services.
Namespace InovarServices.DALDTOs

    ''' <summary>A pupil's guardian, with the postal code of the residence.</summary>
    Public Class DTOEncEducacao
        Public Property PK_EncarregadoEducacao As Integer
        Public Property Nome As String = ""
        Public Property Nif As String = ""
        Public Property Residencia As String = ""
        Public Property CP4 As String = ""
        Public Property CP3 As String = ""
        Public Property Localidade As String = ""
    End Class

    ''' <summary>A school of the group.</summary>
    Public Class DTOEscolasAgrup
        Public Property PK_EscolaAgrupamento As Integer
        Public Property NomeEscola As String = ""
    End Class

End Namespace
