' Stand-in for the maker's InovarServices library (GLOBAL_): general helpers - text case and comparison form, age,
' identity-document types, the Portuguese tax number (NIF) check and a tolerant conversion.
Imports System.Globalization
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.[Shared]

Namespace InovarServices.GLOBAL_

    Public Class UtilService

        ''' <summary>Every word with a capital first letter and the rest in small letters.</summary>
        Public Shared Function ToProperCase(s As String) As String
            If String.IsNullOrEmpty(s) Then Return s
            Dim pt = CultureInfo.GetCultureInfo("pt-PT")
            Return pt.TextInfo.ToTitleCase(s.ToLower(pt))
        End Function

        ''' <summary>The text without accents, in capitals, with runs of white space made one space and the ends trimmed.</summary>
        Public Function NormComp(s As String) As String
            If s Is Nothing Then Return ""
            Return String.Join(" ", s.StripAccents().ToUpperInvariant().Split(CType(Nothing, Char()), StringSplitOptions.RemoveEmptyEntries))
        End Function

        ''' <summary>Age in completed years on the date referencia (the birthday counts from its own day).</summary>
        Public Function CalculaIdade(nascimento As Date, referencia As Date) As Integer
            Dim idade = referencia.Year - nascimento.Year
            If referencia.Month < nascimento.Month OrElse (referencia.Month = nascimento.Month AndAlso referencia.Day < nascimento.Day) Then
                idade -= 1
            End If
            Return idade
        End Function

        ''' <summary>
        ''' The identity-document types (D_TipoDocIdent) as a table with the columns PKTipoIdent and TipoIdent, ordered by id.
        ''' Type 0 ("Outro") is listed only when incluirOutro is True, so that 0 means "no type chosen" in a combo.
        ''' </summary>
        Public Function DaTipoIdentificacao(incluirOutro As Boolean) As DataTable
            Return SQL.QP(BdItem.Ident, "SELECT PK_TipoDocIdent AS PKTipoIdent, Descricao AS TipoIdent FROM D_TipoDocIdent " &
                                        "WHERE PK_TipoDocIdent >= @p0 ORDER BY PK_TipoDocIdent", If(incluirOutro, 0, 1))
        End Function

        ''' <summary>
        ''' True when nif is a 9-digit Portuguese tax number whose last digit is its check digit: the first eight digits weighted
        ''' 9, 8, ..., 2 are summed; a remainder (mod 11) of 0 or 1 gives check digit 0, any other remainder r gives 11 - r.
        ''' </summary>
        Public Shared Function ValidaNIF(nif As Integer) As Boolean
            If nif < 100000000 OrElse nif > 999999999 Then Return False
            Dim digitos = nif.ToString(CultureInfo.InvariantCulture)
            Dim soma = 0
            For i = 0 To 7
                soma += (AscW(digitos(i)) - AscW("0"c)) * (9 - i)
            Next
            Dim resto = soma Mod 11
            Dim controlo = If(resto < 2, 0, 11 - resto)
            Return controlo = AscW(digitos(8)) - AscW("0"c)
        End Function

        ''' <summary>v converted to T; ifCant when v is missing (Nothing, DBNull) or cannot be converted.</summary>
        Public Function TryGetValue(Of T)(v As Object, ifCant As T) As T
            Dim r As T
            Return If(Conversao.Tenta(v, r), r, ifCant)
        End Function

    End Class

End Namespace
