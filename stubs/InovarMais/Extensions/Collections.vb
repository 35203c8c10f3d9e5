' Stand-in for the maker's InovarMais.Core.Extensions.Collections library: Dictionaries.Try.
Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions.Collections

    Public Module Dictionaries

        ''' <summary>The value under the key; ifCant when the dictionary or the key is missing.</summary>
        <Extension()> Public Function [Try](Of TKey, TValue)(dicionario As Dictionary(Of TKey, TValue), chave As TKey, ifCant As TValue) As TValue
            Dim valor As TValue
            If dicionario IsNot Nothing AndAlso chave IsNot Nothing AndAlso dicionario.TryGetValue(chave, valor) Then Return valor
            Return ifCant
        End Function

    End Module

End Namespace
