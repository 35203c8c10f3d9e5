' Stand-in for the maker's EnsinoBasico library: Utils (a module, so CInteger is also called unqualified).
Imports InovarMais.Core.Extensions.Data

Namespace EnsinoBasico

    Public Module Utils

        ''' <summary>
        ''' Tolerant whole number: numbers, numeric text ("12", " 12 ", "12.0"), enums and booleans (1/0);
        ''' 0 for Nothing, null, empty or non-numeric text.
        ''' </summary>
        Public Function CInteger(valor As Object) As Integer
            Dim n As Integer
            Return If(Conversao.Tenta(valor, n), n, 0)
        End Function

    End Module

End Namespace
