' Stand-in for the maker's InovarMais.Core.Extensions.Data library: reading DataRow / DataTable
' values with conversion (DataRows.Try, DataTables.Distinct, FirstCell, ColumnNames).
Imports System.Globalization
Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions.Data

    Public Module DataRows

        ''' <summary>
        ''' The column's value as text; "" when the row or the column is missing or the value is null.
        ''' A bit comes out as 1 or 0, as SQL Server writes it as text.
        ''' </summary>
        <Extension()> Public Function [Try](linha As DataRow, coluna As String) As String
            Dim valor As Object = Nothing
            If Not Le(linha, coluna, valor) Then Return ""
            If TypeOf valor Is Boolean Then Return If(CBool(valor), "1", "0")
            Return Convert.ToString(valor, CultureInfo.CurrentCulture)
        End Function

        ''' <summary>
        ''' The column's value converted to T (text to numbers, dates and booleans, numbers and bits to one
        ''' another); ifCant when the row or the column is missing, the value is null or does not convert.
        ''' </summary>
        <Extension()> Public Function [Try](Of T)(linha As DataRow, coluna As String, ifCant As T) As T
            Dim valor As Object = Nothing
            Dim resultado As T
            If Le(linha, coluna, valor) AndAlso Conversao.Tenta(valor, resultado) Then Return resultado
            Return ifCant
        End Function

        ''' <summary>As Try with a default, the default being Nothing.</summary>
        <Extension()> Public Function [Try](Of T)(linha As DataRow, coluna As String) As T
            Return [Try](linha, coluna, CType(Nothing, T))
        End Function

        Private Function Le(linha As DataRow, coluna As String, ByRef valor As Object) As Boolean
            If linha Is Nothing OrElse linha.Table Is Nothing OrElse String.IsNullOrEmpty(coluna) Then Return False
            If Not linha.Table.Columns.Contains(coluna) Then Return False
            If linha.RowState = DataRowState.Deleted OrElse linha.RowState = DataRowState.Detached Then Return False
            valor = linha(coluna)
            Return valor IsNot Nothing AndAlso Not TypeOf valor Is DBNull
        End Function

    End Module

    Public Module DataTables

        ''' <summary>The distinct values of the column as numbers, in the order first seen (nulls and non-numbers left out).</summary>
        <Extension()> Public Function Distinct(tabela As DataTable, coluna As String) As List(Of Integer)
            If tabela Is Nothing Then Return New List(Of Integer)
            Return Distinct(tabela.Rows.Cast(Of DataRow)(), coluna)
        End Function

        ''' <summary>The same over some rows (e.g. the result of DataTable.Select).</summary>
        <Extension()> Public Function Distinct(linhas As IEnumerable(Of DataRow), coluna As String) As List(Of Integer)
            Dim vistos As New HashSet(Of Integer)
            Dim lista As New List(Of Integer)
            If linhas Is Nothing Then Return lista
            For Each linha In linhas
                Dim n As Integer
                If Not linha.Table.Columns.Contains(coluna) Then Continue For
                If Conversao.Tenta(linha(coluna), n) AndAlso vistos.Add(n) Then lista.Add(n)
            Next
            Return lista
        End Function

        ''' <summary>The first row's first cell converted to T; ifCant when there is none, it is null or does not convert.</summary>
        <Extension()> Public Function FirstCell(Of T)(tabela As DataTable, ifCant As T) As T
            Dim resultado As T
            If tabela Is Nothing OrElse tabela.Rows.Count = 0 OrElse tabela.Columns.Count = 0 Then Return ifCant
            If Conversao.Tenta(tabela.Rows(0)(0), resultado) Then Return resultado
            Return ifCant
        End Function

        ''' <summary>The names of the table's columns, in order.</summary>
        <Extension()> Public Function ColumnNames(tabela As DataTable) As IEnumerable(Of String)
            Return tabela.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).ToList()
        End Function

    End Module

    ''' <summary>Conversion of a database or spreadsheet value to the type a caller asks for.</summary>
    Friend Module Conversao

        Friend Function Tenta(Of T)(valor As Object, ByRef resultado As T) As Boolean
            If valor Is Nothing OrElse TypeOf valor Is DBNull Then Return False
            If TypeOf valor Is T Then
                resultado = DirectCast(valor, T)
                Return True
            End If
            Dim destino = GetType(T)
            destino = If(Nullable.GetUnderlyingType(destino), destino)
            Try
                Dim convertido = Converte(valor, destino)
                If convertido Is Nothing Then Return False
                resultado = DirectCast(convertido, T)
                Return True
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse
                                       TypeOf ex Is OverflowException OrElse TypeOf ex Is ArgumentException
                Return False
            End Try
        End Function

        Private Function Converte(valor As Object, destino As Type) As Object
            If destino Is GetType(Object) Then Return valor
            If destino Is GetType(String) Then Return Convert.ToString(valor, CultureInfo.CurrentCulture)

            Dim texto = TryCast(valor, String)
            If texto IsNot Nothing Then
                texto = texto.Trim()
                If texto = "" Then Return Nothing
            End If

            If destino.IsEnum Then
                If texto IsNot Nothing Then Return [Enum].Parse(destino, texto, True)
                Return [Enum].ToObject(destino, Convert.ToInt64(valor, CultureInfo.InvariantCulture))
            End If

            If destino Is GetType(Boolean) Then
                If texto Is Nothing Then Return Convert.ToBoolean(valor, CultureInfo.InvariantCulture)
                Dim b As Boolean
                If Boolean.TryParse(texto, b) Then Return b
                Dim n As Double
                If Numero(texto, n) Then Return n <> 0
                Return Nothing
            End If

            If destino Is GetType(DateTime) Then
                If texto Is Nothing Then Return Convert.ToDateTime(valor, CultureInfo.InvariantCulture)
                Dim d As DateTime
                If DateTime.TryParse(texto, CultureInfo.CurrentCulture, DateTimeStyles.None, d) OrElse
                   DateTime.TryParse(texto, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
                Return Nothing
            End If

            If texto IsNot Nothing Then
                ' numbers written as text: "12", "12.0", "12,5"
                Try
                    Return Convert.ChangeType(texto, destino, CultureInfo.InvariantCulture)
                Catch ex As FormatException
                    Dim n As Double
                    If Not Numero(texto, n) Then Return Nothing
                    Return Convert.ChangeType(n, destino, CultureInfo.InvariantCulture)
                End Try
            End If

            Return Convert.ChangeType(valor, destino, CultureInfo.InvariantCulture)
        End Function

        Private Function Numero(texto As String, ByRef n As Double) As Boolean
            Return Double.TryParse(texto, NumberStyles.Float, CultureInfo.InvariantCulture, n) OrElse
                   Double.TryParse(texto, NumberStyles.Float, CultureInfo.CurrentCulture, n)
        End Function

    End Module

End Namespace
