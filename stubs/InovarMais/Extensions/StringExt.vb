' Stand-in for the maker's InovarMais.Core.Extensions library: the string helpers the program calls
' (StripAccents, FormatWith, ToCsv).
Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports System.Text

Namespace InovarMais.Core.Extensions

    Public Module StringExt

        ''' <summary>Removes the diacritics (ç → c, ã → a, É → E) and keeps the case and every other character.</summary>
        <Extension()> Public Function StripAccents(texto As String) As String
            If String.IsNullOrEmpty(texto) Then Return texto
            Dim decomposto = texto.Normalize(NormalizationForm.FormD)
            Dim sb As New StringBuilder(decomposto.Length)
            For Each c In decomposto
                If CharUnicodeInfo.GetUnicodeCategory(c) <> UnicodeCategory.NonSpacingMark Then sb.Append(c)
            Next
            Return sb.ToString().Normalize(NormalizationForm.FormC)
        End Function

        ''' <summary>String.Format of the text with the arguments.</summary>
        <Extension()> Public Function FormatWith(formato As String, ParamArray args As Object()) As String
            Return String.Format(formato, args)
        End Function

        ''' <summary>The items joined by commas, as they are (the callers quote SQL text items themselves).</summary>
        <Extension()> Public Function ToCsv(itens As List(Of String)) As String
            If itens Is Nothing Then Return ""
            Return String.Join(",", itens)
        End Function

        ''' <summary>The numbers joined by commas.</summary>
        <Extension()> Public Function ToCsv(itens As List(Of Integer)) As String
            If itens Is Nothing Then Return ""
            Return String.Join(",", itens.Select(Function(i) i.ToString(CultureInfo.InvariantCulture)))
        End Function

    End Module

End Namespace
