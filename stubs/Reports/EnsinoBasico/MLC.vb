' Stand-in for the maker's EnsinoBasico report MLC, "Lista de candidatos por oferta": for each offer of the
' school group (school and course), the candidates who chose it, ordered by the pupil's name, optionally
' with a column marking late applications.
Imports InovarSisoDal.CentralCandidaturas

Namespace EnsinoBasico

    Public Class MLC
        Inherits BotaoListaCandidatos

        Private Const Titulo As String = "Lista de candidatos por oferta"
        Private ReadOnly _incluirColunaTardia As Boolean

        ''' <param name="l">The candidates, each with the preferences to list (the caller has already filtered them).</param>
        ''' <param name="codAgrupamento">The school group: only preferences for its schools are listed.</param>
        ''' <param name="nomeAno">The curricular year's name, shown in the titles.</param>
        ''' <param name="incluirColunaTardia">Adds the "Candidatura tardia" column (Sim/Não).</param>
        Public Sub New(l As List(Of CandidaturaCab), codAgrupamento As Integer, nomeAno As String, incluirColunaTardia As Boolean)
            MyBase.New("MLC", Titulo, l, codAgrupamento, nomeAno)
            _incluirColunaTardia = incluirColunaTardia
        End Sub

        ''' <summary>
        ''' One page per offer (school, then course, in name order); one row per candidate's preference for
        ''' that offer, in the pupil's name order. Candidates with no preference in the group are not listed.
        ''' </summary>
        Protected Overrides Function Paginas() As List(Of Global.Telerik.Reporting.Report)
            Dim linhas = Candidaturas.SelectMany(
                Function(c) c.LinhasCandidatura.Where(Function(x) x.CodigoAgrupamento = CodAgrupamento).
                                                Select(Function(x) New With {.Cab = c, .Linha = x})).ToList

            Dim colunas As New List(Of String) From {"Aluno", "N.º de identificação", "Processo", "Preferência", "Origem"}
            If _incluirColunaTardia Then colunas.Add("Candidatura tardia")

            Dim lista As New List(Of Global.Telerik.Reporting.Report)
            Dim ofertas = linhas.GroupBy(Function(x) New With {Key .Escola = x.Linha.CodigoEscola, Key .Curso = x.Linha.CodigoCurso}).
                                 Select(Function(g) New With {.Escola = NomeEscola(g.First.Linha), .Curso = If(g.First.Linha.NomeCurso, "").Trim, .Itens = g}).
                                 OrderBy(Function(o) o.Escola, StringComparer.CurrentCulture).
                                 ThenBy(Function(o) o.Curso, StringComparer.CurrentCulture)
            For Each oferta In ofertas
                Dim nomeOferta = oferta.Escola & If(oferta.Curso = "", "", " - " & oferta.Curso)
                Dim p = NovaPagina(Titulo & " - " & NomeAno & " - " & nomeOferta, colunas)
                Dim dt As DataTable = p.DataSource
                For Each x In oferta.Itens.OrderBy(Function(y) y.Cab.NomeAluno, StringComparer.CurrentCulture).ThenBy(Function(y) y.Linha.OrdemPreferencia)
                    Dim valores As New List(Of Object) From {x.Cab.NomeAluno, x.Cab.NumeroDeIdentificacao, Processo(x.Cab), Preferencia(x.Linha),
                                                             If(x.Cab.ImportadaDoPortal, "Portal", "Continuação")}
                    If _incluirColunaTardia Then valores.Add(If(x.Cab.CandidaturaTardia, "Sim", "Não"))
                    dt.Rows.Add(valores.ToArray)
                Next
                lista.Add(p)
            Next
            Return lista
        End Function
    End Class

End Namespace
