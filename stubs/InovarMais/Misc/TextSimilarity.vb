' Stand-in for the maker's InovarMais.Core library: TextSimilarity, the Levenshtein comparison of two texts.

Namespace InovarMais.Core

    Public NotInheritable Class TextSimilarity

        Private Sub New()
        End Sub

        ''' <summary>
        ''' How alike two texts are, from the Levenshtein edit distance normalised by the longer text:
        ''' 1 - distance / max(length), so 1 = identical (both empty included) and 0 = nothing in common.
        ''' Case is ignored. The importer's rule "value &lt; 0.75 ⇒ the guardian lives elsewhere" needs this
        ''' direction: the same address gives 1 (lives with the pupil), a different one a low value.
        ''' </summary>
        Public Shared Function LevenshteinDistance(a As String, b As String) As Double
            a = If(a, "").ToUpperInvariant()
            b = If(b, "").ToUpperInvariant()
            Dim maior = Math.Max(a.Length, b.Length)
            If maior = 0 Then Return 1.0
            Return 1.0 - Distancia(a, b) / CDbl(maior)
        End Function

        ''' <summary>The fewest insertions, deletions and substitutions that turn a into b.</summary>
        Private Shared Function Distancia(a As String, b As String) As Integer
            Dim anterior(b.Length) As Integer
            Dim atual(b.Length) As Integer
            For j = 0 To b.Length
                anterior(j) = j
            Next
            For i = 1 To a.Length
                atual(0) = i
                For j = 1 To b.Length
                    Dim custo = If(a(i - 1) = b(j - 1), 0, 1)
                    atual(j) = Math.Min(Math.Min(atual(j - 1) + 1, anterior(j) + 1), anterior(j - 1) + custo)
                Next
                Dim troca = anterior : anterior = atual : atual = troca
            Next
            Return anterior(b.Length)
        End Function

    End Class

End Namespace
