' Stand-in for the SubSonic 2 data-access library the maker's InovarDal is generated with: records (one row of a
' table, loaded by key or by a column's value) and their collections (Where ... Load).
Imports System.IO
Imports System.Xml.Serialization

Namespace SubSonic

    ''' <summary>A record that can be loaded from a row (what ExecuteAsCollection and ExecuteSingle fill).</summary>
    Public Interface IAbstractRecord
        Sub Load(row As DataRow)
    End Interface

    ''' <summary>A collection that can be loaded from a table's rows.</summary>
    Public Interface IAbstractList
        Sub Load(table As DataTable)
    End Interface

    Public MustInherit Class RecordBase(Of T As {New, RecordBase(Of T)})
        Implements IAbstractRecord

        Private ReadOnly valores As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private _isNew As Boolean = True

        ''' <summary>The table this record type reads: the Shared Schema of the entity class.</summary>
        Friend ReadOnly Property Tabela As TableSchema.Table
            Get
                Return CType(GetType(T).GetProperty("Schema").GetValue(Nothing), TableSchema.Table)
            End Get
        End Property

        ''' <summary>True until the record is loaded from the database.</summary>
        Public ReadOnly Property IsNew As Boolean
            Get
                Return _isNew
            End Get
        End Property

        Protected Function GetColumnValue(Of TValor)(columnName As String) As TValor
            Dim valor As Object = Nothing
            If Not valores.TryGetValue(columnName, valor) Then Return Nothing
            Dim convertido = Conversor.Para(valor, GetType(TValor))
            If convertido Is Nothing Then Return Nothing
            Return CType(convertido, TValor)
        End Function

        Protected Sub SetColumnValue(columnName As String, value As Object)
            valores(columnName) = value
        End Sub

        ''' <summary>Loads the row whose primary key is keyValue; IsNew stays True when there is none.</summary>
        Protected Sub LoadByKey(keyValue As Object)
            LoadByParam(Tabela.PrimaryKey.ColumnName, keyValue)
        End Sub

        ''' <summary>Loads the first row whose column equals the value; IsNew stays True when there is none.</summary>
        Protected Sub LoadByParam(columnName As String, value As Object)
            Dim dt = New SqlQuery().From(Tabela).Where(columnName).IsEqualTo(value).ExecuteDataSet().Tables(0)
            If dt.Rows.Count > 0 Then CarregaLinha(dt.Rows(0))
        End Sub

        Private Sub CarregaLinha(row As DataRow) Implements IAbstractRecord.Load
            For Each coluna As DataColumn In row.Table.Columns
                valores(coluna.ColumnName) = row(coluna)
            Next
            _isNew = False
        End Sub

        ''' <summary>A new record of this type read from its XML form (as XmlSerializer writes it).</summary>
        Public Function NewFromXML(xml As String) As Object
            Using leitor As New StringReader(xml)
                Return New XmlSerializer(GetType(T)).Deserialize(leitor)
            End Using
        End Function

    End Class

    ''' <summary>A list of records; Where adds conditions (joined with AND) and Load reads the rows that meet them.</summary>
    Public MustInherit Class ActiveList(Of T As {New, RecordBase(Of T)}, TList As {New, ActiveList(Of T, TList)})
        Inherits List(Of T)
        Implements IAbstractList

        Private ReadOnly condicoes As New List(Of Tuple(Of String, Comparison, Object))

        Public Function Where(columnName As String, value As Object) As TList
            Return Where(columnName, Comparison.Equals, value)
        End Function

        Public Function Where(columnName As String, comparison As Comparison, value As Object) As TList
            condicoes.Add(Tuple.Create(columnName, comparison, value))
            Return DirectCast(CObj(Me), TList)
        End Function

        ''' <summary>Replaces the contents with the rows that meet the conditions.</summary>
        Public Function Load() As TList
            Dim q = New SqlQuery().From(New T().Tabela)
            For Each c In condicoes
                Select Case c.Item2
                    Case Comparison.In
                        Dim lista = TryCast(c.Item3, IEnumerable)
                        q.Acrescenta(c.Item1, "IN", If(lista Is Nothing OrElse TypeOf c.Item3 Is String, {c.Item3}, lista.Cast(Of Object)()))
                    Case Comparison.NotEquals
                        q.Acrescenta(c.Item1, "<>", {c.Item3})
                    Case Else
                        q.Acrescenta(c.Item1, "=", {c.Item3})
                End Select
            Next
            Clear()
            CarregaTabela(q.ExecuteDataSet().Tables(0))
            Return DirectCast(CObj(Me), TList)
        End Function

        Private Sub CarregaTabela(table As DataTable) Implements IAbstractList.Load
            For Each linha As DataRow In table.Rows
                Dim registo As New T()
                DirectCast(registo, IAbstractRecord).Load(linha)
                Add(registo)
            Next
        End Sub

    End Class

End Namespace
