' Stand-in for the maker's EnsinoBasico PrintHelper: the name under which a report is shown, followed by
' the report's code (the short name of the report's class), as in "Lista de candidatos - MLC".
Namespace EnsinoBasico

    Public Class PrintHelper

        ''' <summary>
        ''' tipo is the report button's ToString ("Namespace.Classe" or, for a control, "Namespace.Classe, Text: ...");
        ''' its class name is the report's code. The code is appended to nome unless nome already is or ends
        ''' with it, so calling again on the result gives the same text. An empty nome gives the code alone.
        ''' </summary>
        Public Shared Function DevolveNomeRelatorioComCertificacao(tipo As String, nome As String) As String
            Dim codigo = If(tipo, "")
            If codigo.Contains(",") Then codigo = codigo.Substring(0, codigo.IndexOf(","c))
            codigo = codigo.Substring(codigo.LastIndexOf("."c) + 1).Trim()
            nome = If(nome, "").Trim()
            If nome = "" Then Return codigo
            If codigo = "" OrElse nome = codigo OrElse nome.EndsWith(" - " & codigo) Then Return nome
            Return nome & " - " & codigo
        End Function
    End Class

End Namespace
