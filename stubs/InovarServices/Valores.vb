' Stand-in for the maker's InovarServices library: reading of database cells shared by the services below.
Namespace InovarServices

    Friend Module Valores

        ''' <summary>The cell as text; "" for a missing value.</summary>
        Friend Function Texto(v As Object) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The cell as a number; 0 for a missing value.</summary>
        Friend Function Inteiro(v As Object) As Integer
            If v Is Nothing OrElse IsDBNull(v) Then Return 0
            Return Convert.ToInt32(v, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The cell as a flag (BIT or a non-zero number); False for a missing value.</summary>
        Friend Function Sim(v As Object) As Boolean
            If v Is Nothing OrElse IsDBNull(v) Then Return False
            Return Convert.ToInt32(v, Globalization.CultureInfo.InvariantCulture) <> 0
        End Function

    End Module

End Namespace
