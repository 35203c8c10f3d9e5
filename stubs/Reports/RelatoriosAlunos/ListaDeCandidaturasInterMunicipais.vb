' Stand-in for the maker's Relatorios.Alunos report ListaDeCandidaturasInterMunicipais (a Telerik report in
' the original): the candidates of this school group with a preference in another municipality. Here it
' only holds its title and rows (a DataTable), which ButtonTelerik.AddPage takes as one page.
Namespace Relatorios.Alunos

    Public Class ListaDeCandidaturasInterMunicipais
        Inherits Global.Telerik.Reporting.Report

        ''' <summary>One row of the list.</summary>
        Public Class Formula
            Public Property MunicipioFora As String
            Public Property AgrupamentoFora As String
            Public Property NomeAluno As String
            Public Property NomeEncarregado As String
            Public Property NrsIdetificacao As String
            Public Property OrdemPreferencia As String
        End Class

        ''' <summary>
        ''' Sets the page's rows, in the order given. saida True: candidates leaving for another municipality
        ''' (outgoing); False: candidates coming from another municipality (incoming).
        ''' </summary>
        Public Sub SetFormula(linhas As List(Of Formula), saida As Boolean)
            DocumentName = If(saida, "Candidatos para outros municípios", "Candidatos de outros municípios")
            Dim dt As New DataTable
            For Each c In {"Município", "Agrupamento", "Aluno", "Encarregado de educação", "N.º de identificação", "Preferência"}
                dt.Columns.Add(c, GetType(String))
            Next
            For Each f In linhas
                dt.Rows.Add(f.MunicipioFora, f.AgrupamentoFora, f.NomeAluno, f.NomeEncarregado, f.NrsIdetificacao, f.OrdemPreferencia)
            Next
            DataSource = dt
        End Sub
    End Class

End Namespace
