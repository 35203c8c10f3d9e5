' Stand-in for the maker's EnsinoBasico report MLR, "Lista de candidatos redutores": the candidates whose
' special needs reduce the class size, grouped by school and ordered by the pupil's name.
Imports InovarSisoDal.CentralCandidaturas

Namespace EnsinoBasico

    Public Class MLR
        Inherits BotaoListaCandidatos

        Private Const Titulo As String = "Lista de candidatos redutores"

        ''' <param name="l">The candidates to list (the caller has already chosen them).</param>
        ''' <param name="codAgrupamento">The school group: a candidate is listed under the school of his best preference in it.</param>
        ''' <param name="nomeAno">The curricular year's name, shown in the titles.</param>
        Public Sub New(l As List(Of CandidaturaCab), codAgrupamento As Integer, nomeAno As String)
            MyBase.New("MLR", Titulo, l, codAgrupamento, nomeAno)
        End Sub

        ''' <summary>
        ''' One page per school, schools in name order; one row per candidate, in name order. A candidate
        ''' goes under the school of his best-ranked preference in the school group; one with no preference
        ''' in the group goes under the school of his best-ranked preference anywhere, one with no preference
        ''' at all under "Sem escola indicada".
        ''' </summary>
        Protected Overrides Function Paginas() As List(Of Global.Telerik.Reporting.Report)
            Dim linhas = Candidaturas.Select(
                Function(c)
                    Dim ordenadas = c.LinhasCandidatura.OrderBy(Function(x) x.OrdemPreferencia).ToList
                    Dim linha = If(ordenadas.FirstOrDefault(Function(x) x.CodigoAgrupamento = CodAgrupamento), ordenadas.FirstOrDefault)
                    Return New With {.Cab = c, .Linha = linha,
                                     .Escola = If(linha Is Nothing, "Sem escola indicada", NomeEscola(linha))}
                End Function).ToList

            Dim lista As New List(Of Global.Telerik.Reporting.Report)
            For Each escola In linhas.GroupBy(Function(x) x.Escola).OrderBy(Function(g) g.Key, StringComparer.CurrentCulture)
                Dim p = NovaPagina(Titulo & " - " & NomeAno & " - " & escola.Key, {"Aluno", "N.º de identificação", "Processo", "Preferência"})
                Dim dt As DataTable = p.DataSource
                For Each x In escola.OrderBy(Function(y) y.Cab.NomeAluno, StringComparer.CurrentCulture)
                    dt.Rows.Add(x.Cab.NomeAluno, x.Cab.NumeroDeIdentificacao, Processo(x.Cab), If(x.Linha Is Nothing, "", Preferencia(x.Linha)))
                Next
                lista.Add(p)
            Next
            Return lista
        End Function
    End Class

End Namespace
