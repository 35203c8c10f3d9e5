' Stand-in for the SubSonic 2 data-access library the maker's InovarDal is generated with: the table and column
' descriptions (TableSchema) and the comparisons of the collections' Where.
Imports System.Globalization
Imports InovarMais.Core.[Shared]

Namespace SubSonic

    Public Enum Comparison
        Equals
        NotEquals
        [In]
    End Enum

    Public Class TableSchema

        ''' <summary>A table: its physical name, the database holding it and its columns (the first is the primary key).</summary>
        Public Class Table
            Public ReadOnly Property Name As String
            Friend ReadOnly Property Bd As BdItem
            Friend ReadOnly Property Columns As New List(Of TableColumn)

            ''' <summary>columnsAndTypes: name, type, name, type ...</summary>
            Friend Sub New(name As String, bd As BdItem, ParamArray columnsAndTypes() As Object)
                Me.Name = name
                Me.Bd = bd
                For i = 0 To columnsAndTypes.Length - 2 Step 2
                    Columns.Add(New TableColumn(Me, CStr(columnsAndTypes(i)), CType(columnsAndTypes(i + 1), Type)))
                Next
            End Sub

            Friend ReadOnly Property PrimaryKey As TableColumn
                Get
                    Return Columns(0)
                End Get
            End Property

            ''' <summary>The column with that name (any letter case), or Nothing.</summary>
            Friend Function GetColumn(columnName As String) As TableColumn
                Return Columns.FirstOrDefault(Function(c) String.Equals(c.ColumnName, columnName, StringComparison.OrdinalIgnoreCase))
            End Function
        End Class

        ''' <summary>A column of a table.</summary>
        Public Class TableColumn
            Friend ReadOnly Property Table As Table
            Friend ReadOnly Property ColumnName As String
            Friend ReadOnly Property DataType As Type

            Friend Sub New(table As Table, columnName As String, dataType As Type)
                Me.Table = table
                Me.ColumnName = columnName
                Me.DataType = dataType
            End Sub

            ''' <summary>"Table.Column", as it can be spliced into the SQL the program writes.</summary>
            Public ReadOnly Property QualifiedName As String
                Get
                    Return Table.Name & "." & ColumnName
                End Get
            End Property
        End Class

    End Class

    ''' <summary>Conversion of database values to the types of columns and properties.</summary>
    Friend Module Conversor

        ''' <summary>The value converted to the type (Nothing for a null); throws when it does not convert.</summary>
        Friend Function Para(valor As Object, tipo As Type) As Object
            If valor Is Nothing OrElse TypeOf valor Is DBNull Then Return Nothing
            Dim alvo = If(Nullable.GetUnderlyingType(tipo), tipo)
            If alvo Is GetType(Object) OrElse alvo.IsInstanceOfType(valor) Then Return valor
            If alvo Is GetType(Boolean) Then
                If TypeOf valor Is String Then
                    Dim t = CStr(valor).Trim()
                    If t.Equals("true", StringComparison.OrdinalIgnoreCase) OrElse t.Equals("S", StringComparison.OrdinalIgnoreCase) Then Return True
                    If t.Equals("false", StringComparison.OrdinalIgnoreCase) OrElse t.Equals("N", StringComparison.OrdinalIgnoreCase) Then Return False
                End If
                Return Convert.ToDecimal(valor, CultureInfo.InvariantCulture) <> 0
            End If
            If alvo.IsEnum Then Return [Enum].ToObject(alvo, Convert.ToInt64(valor, CultureInfo.InvariantCulture))
            If TypeOf valor Is Boolean AndAlso alvo IsNot GetType(String) Then valor = If(CBool(valor), 1, 0)
            Return Convert.ChangeType(valor, alvo, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The value converted to the column's type when it converts, else as it is (SQLite compares it by affinity).</summary>
        Friend Function ParaColuna(valor As Object, coluna As TableSchema.TableColumn) As Object
            If coluna Is Nothing Then Return valor
            Try
                Return Para(valor, coluna.DataType)
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                Return valor
            End Try
        End Function

    End Module

End Namespace
