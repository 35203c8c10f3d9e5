' Stand-in for the maker's EnsinoBasico library: Utils (a module, so CInteger is also called unqualified).
Imports System.Globalization

Namespace EnsinoBasico

    Public Module Utils

        ''' <summary>
        ''' Tolerant whole number: numbers, numeric text ("12", " 12 ", "12.0"), enums and booleans (1/0);
        ''' 0 for Nothing, null, empty or non-numeric text.
        ''' </summary>
        Public Function CInteger(valor As Object) As Integer
            If valor Is Nothing OrElse TypeOf valor Is DBNull Then Return 0
            If TypeOf valor Is Integer Then Return DirectCast(valor, Integer)
            If TypeOf valor Is Boolean Then Return If(DirectCast(valor, Boolean), 1, 0)
            If TypeOf valor Is [Enum] Then Return Convert.ToInt32(valor, CultureInfo.InvariantCulture)
            Dim texto = TryCast(valor, String)
            Try
                If texto Is Nothing Then Return Convert.ToInt32(valor, CultureInfo.InvariantCulture)
                texto = texto.Trim()
                Dim n As Integer
                If Integer.TryParse(texto, NumberStyles.Integer, CultureInfo.InvariantCulture, n) Then Return n
                Dim d As Double
                If Double.TryParse(texto, NumberStyles.Float, CultureInfo.InvariantCulture, d) OrElse
                   Double.TryParse(texto, NumberStyles.Float, CultureInfo.CurrentCulture, d) Then Return Convert.ToInt32(d)
                Return 0
            Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
                Return 0
            End Try
        End Function

    End Module

End Namespace
