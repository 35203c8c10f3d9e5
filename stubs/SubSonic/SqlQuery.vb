' Stand-in for the SubSonic 2 data-access library the maker's InovarDal is generated with: the query builder
' (DB.Select(...).From(...).InnerJoin(...).Where(...)...) that writes the SQL and runs it with InovarMais.Core.SQL
' on the database of the FROM table, taking the values as parameters.
Imports System.Reflection
Imports System.Text
Imports InovarMais.Core

Namespace SubSonic

    Public Class SqlQuery

        Private Class Condicao
            Public Coluna As String
            Public Operador As String   ' "=", "<>", "IN", "IS NULL"
            Public Valores As List(Of Object)
        End Class

        Private ReadOnly selecao As String()
        Private tabela As TableSchema.Table
        Private ReadOnly juncoes As New List(Of Tuple(Of TableSchema.TableColumn, TableSchema.TableColumn))
        Private ReadOnly condicoes As New List(Of Condicao)

        ''' <summary>columns: column names (written qualified), or any other select item (an alias, an expression) as it is.</summary>
        Public Sub New(ParamArray columns() As String)
            selecao = If(columns, New String() {})
        End Sub

        Public Function From(table As TableSchema.Table) As SqlQuery
            tabela = table
            Return Me
        End Function

        ''' <summary>INNER JOIN the table of joinedColumn ON existingColumn = joinedColumn.</summary>
        Public Function InnerJoin(joinedColumn As TableSchema.TableColumn, existingColumn As TableSchema.TableColumn) As SqlQuery
            juncoes.Add(Tuple.Create(joinedColumn, existingColumn))
            Return Me
        End Function

        Public Function Where(columnName As String) As Constraint
            Return New Constraint(Me, columnName)
        End Function

        Public Function [And](columnName As String) As Constraint
            Return New Constraint(Me, columnName)
        End Function

        Friend Function Acrescenta(coluna As String, operador As String, valores As IEnumerable(Of Object)) As SqlQuery
            condicoes.Add(New Condicao With {.Coluna = coluna, .Operador = operador, .Valores = valores.ToList()})
            Return Me
        End Function

        ''' <summary>The SQL text, ending in a new line (the program appends its own clauses to it).</summary>
        Public Function BuildSqlStatement() As String
            Return Monta(New List(Of Object))
        End Function

        Public Function ExecuteDataSet() As DataSet
            Dim ds As New DataSet()
            ds.Tables.Add(Executa())
            Return ds
        End Function

        ''' <summary>The rows as records of a collection type (e.g. Escolas_MisiCollection).</summary>
        Public Function ExecuteAsCollection(Of TList As {New, IAbstractList})() As TList
            Dim lista As New TList()
            lista.Load(Executa())
            Return lista
        End Function

        ''' <summary>The rows as objects of T, each column set to the property of the same name (any letter case).</summary>
        Public Function ExecuteTypedList(Of T As New)() As List(Of T)
            Dim lista As New List(Of T)
            For Each linha As DataRow In Executa().Rows
                lista.Add(Objeto(Of T)(linha))
            Next
            Return lista
        End Function

        ''' <summary>The first row as a T (a record is loaded from it), or Nothing when there is none.</summary>
        Public Function ExecuteSingle(Of T As New)() As T
            Dim dt = Executa()
            If dt.Rows.Count = 0 Then Return Nothing
            Return Objeto(Of T)(dt.Rows(0))
        End Function

        Private Shared Function Objeto(Of T As New)(linha As DataRow) As T
            Dim item As New T()
            Dim registo = TryCast(item, IAbstractRecord)
            If registo IsNot Nothing Then
                registo.Load(linha)
                Return item
            End If
            For Each coluna As DataColumn In linha.Table.Columns
                Dim p = GetType(T).GetProperty(coluna.ColumnName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If p Is Nothing OrElse Not p.CanWrite OrElse TypeOf linha(coluna) Is DBNull Then Continue For
                p.SetValue(item, Conversor.Para(linha(coluna), p.PropertyType))
            Next
            Return item
        End Function

        Private Function Executa() As DataTable
            Dim valores As New List(Of Object)
            Dim texto = Monta(valores)
            Return SQL.QP(tabela.Bd, texto, valores.ToArray())
        End Function

        ''' <summary>The column of that name in the FROM or a joined table (the first that has it), or Nothing.</summary>
        Private Function Coluna(nome As String) As TableSchema.TableColumn
            For Each t In {tabela}.Concat(juncoes.Select(Function(j) j.Item1.Table))
                Dim c = t.GetColumn(nome.Trim())
                If c IsNot Nothing Then Return c
            Next
            Return Nothing
        End Function

        Private Function Monta(valores As List(Of Object)) As String
            If tabela Is Nothing Then Throw New InvalidOperationException("The query has no From table.")
            Dim nl = Environment.NewLine
            Dim sb As New StringBuilder("SELECT ")
            If selecao.Length = 0 Then
                sb.Append(String.Join(", ", tabela.Columns.Select(Function(c) c.QualifiedName)))
            Else
                sb.Append(String.Join(", ", selecao.Select(Function(s)
                                                               Dim c = Coluna(s)
                                                               Return If(c Is Nothing, s, c.QualifiedName)
                                                           End Function)))
            End If
            sb.Append(nl).Append("FROM ").Append(tabela.Name).Append(nl)
            For Each j In juncoes
                sb.Append("INNER JOIN ").Append(j.Item1.Table.Name).Append(" ON ").Append(j.Item2.QualifiedName).Append(" = ").Append(j.Item1.QualifiedName).Append(nl)
            Next
            For i = 0 To condicoes.Count - 1
                Dim cond = condicoes(i)
                Dim c = Coluna(cond.Coluna)
                sb.Append(If(i = 0, "WHERE ", "AND ")).Append(If(c Is Nothing, cond.Coluna, c.QualifiedName))
                Select Case cond.Operador
                    Case "IS NULL"
                        sb.Append(" IS NULL")
                    Case "IN"
                        If cond.Valores.Count = 0 Then
                            sb.Append(" IN (NULL)")
                        Else
                            Dim nomes As New List(Of String)
                            For Each v In cond.Valores
                                nomes.Add(Parametro(valores, Conversor.ParaColuna(v, c)))
                            Next
                            sb.Append(" IN (").Append(String.Join(", ", nomes)).Append(")")
                        End If
                    Case Else
                        sb.Append(" ").Append(cond.Operador).Append(" ").Append(Parametro(valores, Conversor.ParaColuna(cond.Valores(0), c)))
                End Select
                sb.Append(nl)
            Next
            Return sb.ToString()
        End Function

        Private Shared Function Parametro(valores As List(Of Object), valor As Object) As String
            valores.Add(valor)
            Return "@p" & (valores.Count - 1).ToString(Globalization.CultureInfo.InvariantCulture)
        End Function

    End Class

    ''' <summary>The condition on one column, started by Where or And.</summary>
    Public Class Constraint
        Private ReadOnly consulta As SqlQuery
        Private ReadOnly coluna As String

        Friend Sub New(query As SqlQuery, columnName As String)
            consulta = query
            coluna = columnName
        End Sub

        Public Function IsEqualTo(value As Object) As SqlQuery
            Return consulta.Acrescenta(coluna, "=", {value})
        End Function

        ''' <summary>IN the values of a list (a lone text is one value).</summary>
        Public Function [In](values As IEnumerable) As SqlQuery
            If values Is Nothing Then Return consulta.Acrescenta(coluna, "IN", {})
            If TypeOf values Is String Then Return consulta.Acrescenta(coluna, "IN", {values})
            Return consulta.Acrescenta(coluna, "IN", values.Cast(Of Object)())
        End Function

        Public Function [In](ParamArray values() As Object) As SqlQuery
            Return consulta.Acrescenta(coluna, "IN", If(values, New Object() {}))
        End Function

        Public Function IsNull() As SqlQuery
            Return consulta.Acrescenta(coluna, "IS NULL", {})
        End Function
    End Class

End Namespace
