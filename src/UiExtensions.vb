Imports System.Runtime.CompilerServices
Imports System.ComponentModel
Imports System.Drawing

Imports Gizmox.WebGUI.Forms
Imports System.Runtime.InteropServices
Imports System.IO
Imports InovarServices.GLOBAL_
Imports System.Linq.Expressions
Imports InovarSiso.Database
Imports System.Reflection
Imports System.Web
Imports Gizmox.WebGUI
Imports ServiceStack.Text
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data

Public Module UiExtensions

#Region " Refactoring "

    <Extension()> Public Sub CheckUncheckAll(ByVal grid As DataGridView, ByVal colSelect As DataGridViewColumn, ByVal checked As Boolean, ByVal ignoreReadonlyRows As Boolean)

        ' Both arguments are required. Nothing raises ArgumentException.
        If grid Is Nothing Then Throw New ArgumentException("Source must have a value")
        If colSelect Is Nothing Then Throw New ArgumentException("Column to select must have a value")

        grid.Visible = False
        For Each row As DataGridViewRow In grid.Rows
            ' When ignoreReadonlyRows is set, read-only rows keep their current check state.
            If ignoreReadonlyRows AndAlso row.ReadOnly = True Then Continue For
            row.Cells(colSelect.Index).Value = checked
        Next
        grid.Visible = True

    End Sub

    ''' <summary>
    ''' Limpa um DataGridView
    ''' </summary>
    <Extension()> Public Sub Clear(ByVal grid As DataGridView)

        grid.Update()
        ' Pending cell edits are committed before the rows are removed.
        grid.EndEdit()
        grid.ClearSelection()
        grid.Rows.Clear()
        grid.Update()

    End Sub

    <Extension()> Public Sub ClearRows(ByRef lv As ListView)

        lv.Items.Clear()
        lv.Update()

    End Sub

    ''' <summary>
    ''' Clona uma lista
    ''' </summary>
    <Extension()> Public Function Clone(Of T)(ByVal list As List(Of T)) As List(Of T)
        ' Shallow copy: the new list holds the same element references.
        Return New List(Of T)(list.ToArray())
    End Function

    <Extension()> Public Function Clone(Of TKey, TValue)(ByVal dic As Dictionary(Of TKey, TValue)) As Dictionary(Of TKey, TValue)

        ' The copy uses the default key comparer, not the source's.
        Dim copy As New Dictionary(Of TKey, TValue)

        For Each item In dic
            copy(item.Key) = item.Value
        Next

        Return copy

    End Function

    <Extension()> Public Sub MoveRow(ByVal DGV As DataGridView, ByVal Origem As Integer, ByVal Destino As Integer)

        ' The current cell is cleared before the row is removed, so the grid is not left pointing
        ' at a detached row.
        DGV.CurrentCell = Nothing
        Dim row As DataGridViewRow = DGV.Rows(Origem)
        DGV.Rows.RemoveAt(Origem)
        ' Destino indexes the rows after the removal. Moving row 2 to 5 leaves it at index 5 in
        ' the new order.
        DGV.Rows.Insert(Destino, row)

    End Sub

    <Extension()> Public Sub MoveRowAndSelect(ByVal DGV As DataGridView, ByVal Origem As Integer, ByVal Destino As Integer)

        ' CurrentRow depends on the CurrentCell set below, so the selection is made after the
        ' move.
        MoveRow(DGV, Origem, Destino)

        'Tive de usar esta forma para, no DGV do novo programa de turmas,
        'passar logo a linha readonly depois e nao ficar a linha totalmente branca
        DGV.CurrentCell = DGV.Rows(Destino).Cells(0)
        DGV.CurrentRow.Selected = True

    End Sub

    <Extension()> Public Sub MoveRowAndSelectWithPagging(ByVal DGV As DataGridView, ByVal Origem As Integer, ByVal Destino As Integer)

        ' The grid returns to page 1 whatever page the moved row lands on.
        MoveRowAndSelect(DGV, Origem, Destino)

        'Cuidado aquando a CurrentCell e' nothing, nao vai ter "Current page";
        'nao garanto que esteja certo, pois a preocupacao era de nao poder
        'estar a turma atual para passar, mas nao vi mais nada a ter de alterar
        DGV.CurrentPage = 1

    End Sub

#End Region

#Region " Ui "

    ''' <summary>
    ''' Insere uma nova linha na DataTable
    ''' </summary>
    <Extension()> Public Sub InsertInNewRowAtPosition(ByRef DT As DataTable, ByVal Destino As Integer, ByVal ParamArray values As Object())

        ' Values fill the columns by position. Fewer values leave the rest at their defaults.
        Dim Row As DataRow = DT.NewRow

        'Preencher cada coluna da Row obtida pela correspondente Row
        For i = 0 To values.Length - 1
            Row.Item(i) = values(i)
        Next

        'Insere a nova Row na posição pretendida
        DT.Rows.InsertAt(Row, Destino)

        'Aceita as alterações feitas a DT
        DT.AcceptChanges()

    End Sub

    <Extension()> Public Function LastRow(ByVal grid As DataGridView) As DataGridViewRow

        ' Skips the placeholder row for new entries when AllowUserToAddRows is on. The grid must
        ' hold at least one data row.
        Dim rowindex As Integer = grid.Rows.Count - 1
        If grid.AllowUserToAddRows Then rowindex -= 1

        Return grid.Rows(rowindex)

    End Function

    ''' <summary>
    ''' Coloca um texto em formato "ProperCase"
    ''' </summary>
    ''' <param name="text">Texto a ser formatado</param>
    ''' <returns>Texto  formatado</returns>
    <Extension()> Public Function ToProperCase(ByVal text As String) As String

        Return UtilService.ToProperCase(text)

    End Function

    <Extension()> Public Sub SetAutoItensPerPage(ByVal grid As DataGridView)

        Dim itemsheight As Integer = 0
        ' rowscount starts at 1, and the row that crosses the limit is also counted. With 100 px
        ' usable and 22 px rows, the fifth row reaches 110 px and the result is 5. An empty grid
        ' gives 1.
        Dim rowscount As Integer = 1

        ' Usable height is the grid height minus the header and a fixed 26 px.
        Dim gridrowsheight As Integer = grid.Height - grid.ColumnHeadersHeight - 26

        For Each row As DataGridViewRow In grid.Rows

            itemsheight += row.Height
            If itemsheight >= gridrowsheight Then Exit For
            rowscount += 1

        Next

        grid.UseInternalPaging = True
        grid.ItemsPerPage = rowscount

    End Sub

    ''' <summary>
    ''' Itera recursivamente numa coleção de controles para dispor deles (limpeza de mémória)
    ''' </summary>
    ''' <param name="control">Coleção de controls para iterar</param>
    <Extension()> Public Sub DisposeChildren(ByVal control As Control)

        Try

            ' The children are copied into a list before the loop because disposing them can
            ' change control.Controls while it is being walked.
            Dim toremove As List(Of Control) = (From c As Control In control.Controls Select c).ToList()

            For Each ctrl As Control In toremove

                Dim tab As TabControl = TryCast(ctrl, TabControl)
                ' Tab controls lose their SelectedIndexChanged handlers before SelectedIndex is
                ' set to -1. This keeps the reset from running those handlers while the form is
                ' being torn down.
                If tab IsNot Nothing Then
                    RemoveSelectedIndexChangedEventHandlers(tab)
                    tab.SelectedIndex = -1
                End If

                ' Children are disposed depth-first, so each nested control is released before its
                ' parent. A failure on one control is swallowed and the loop moves on to the next.
                If ctrl.HasChildren Then DisposeChildren(ctrl)
                Try
                    ctrl.UnregisterClientAction()
                    ctrl.Dispose()
                    ctrl = Nothing
                Catch
                End Try

            Next

            control.Controls.Clear()
            control.Update()

        Catch
        End Try

    End Sub

    <Extension()> Public Sub RemoveSelectedIndexChangedEventHandlers(ByVal tab As TabControl)
        RemoveEventHandlers(tab, "SelectedIndexChanged")
    End Sub

    ''' <summary>
    ''' Removes every handler from an event by reflection. It looks for a getter method named "get_"
    ''' + eventName + "Handler", matched case-insensitively, and calls it to read the current
    ''' combined delegate. The method returns silently when the object is Nothing, when that getter
    ''' does not exist, when it does not return an EventHandler, or when the event itself cannot be
    ''' found.
    ''' </summary>
    <Extension()> Public Sub RemoveEventHandlers(ByVal obj As Object, ByVal eventName As String)
        If obj Is Nothing Then Return
        Dim eventHandlerGetterName As String = String.Format("get_{0}Handler", eventName)
        Dim flags As BindingFlags = BindingFlags.IgnoreCase Or _
                                    BindingFlags.Public Or _
                                    BindingFlags.NonPublic Or _
                                    BindingFlags.Instance Or _
                                    BindingFlags.[Static]
        Dim type As Type = obj.GetType()
        Dim eventHandlerMethodInfo As MethodInfo = type.GetMethod(eventHandlerGetterName, flags)
        If eventHandlerMethodInfo Is Nothing Then Return
        ' The getter takes no arguments, so an empty argument array is passed. A combined delegate
        ' of any type other than EventHandler makes TryCast return Nothing, and the method then
        ' stops.
        Dim eventHandler As EventHandler = TryCast(eventHandlerMethodInfo.Invoke(obj, New Object(-1) {}), EventHandler)
        If eventHandler Is Nothing Then Return
        ' GetInvocationList returns a separate array. The loop below can therefore remove handlers
        ' from the event without changing the list it is walking.
        Dim handlers() As [Delegate] = eventHandler.GetInvocationList()
        If handlers Is Nothing Then Return
        Dim eventInfo As EventInfo = type.GetEvent(eventName, flags)

        If eventInfo Is Nothing Then Return
        For Each h As [Delegate] In handlers
            eventInfo.RemoveEventHandler(obj, h)
        Next

    End Sub

    ''' <summary>
    ''' Cria um datatable seleccionado(segundo a expressão) numa datatable já existente
    ''' </summary>
    ''' <param name="datatable">Datatable onde será criada a datatable nova</param>
    ''' <param name="selection">Filtro da nova DataTable(Ex:"StudentId = 1")</param>
    ''' <returns>Nova DataTable</returns>
    <Extension()> Public Function SelectToDT(ByVal datatable As DataTable, ByVal selection As String) As DataTable

        'Cria um datatable
        Dim seldt As New DataTable

        ' Only the column names and types are copied. Keys, constraints and expressions are not.
        For Each col As DataColumn In datatable.Columns
            seldt.Columns.Add(col.ColumnName, col.DataType)
        Next

        seldt.AcceptChanges()

        'Para cada linha que coincida com a expressão cria uma linha identica numa DT com a as colunas da que é passada por parametro
        For Each dr As DataRow In datatable.Select(selection)
            seldt.ImportRow(dr)
        Next

        seldt.AcceptChanges()

        Return seldt

    End Function

    <Extension()> Public Function GetMax(Of T)(ByVal source As IEnumerable(Of T), ByVal ifCant As T) As T

        If source Is Nothing Then Return ifCant
        If source.Count = 0 Then Return ifCant

        Return source.Max()

    End Function

    <Extension()> Public Function GetMin(Of T)(ByVal source As IEnumerable(Of T), ByVal ifCant As T) As T

        If source Is Nothing Then Return ifCant
        If source.Count = 0 Then Return ifCant

        Return source.Min()

    End Function

    ''' <summary>
    ''' Compara inteiros que foram armazenados em cells
    ''' </summary>
    <Extension()> Public Sub SortCompareInt(ByVal sender As Object, ByVal e As DataGridViewSortCompareEventArgs)

        Dim cellvalue1 As Integer

        ' If either value does not parse, Handled stays False and the grid keeps its own
        ' comparison for that pair.
        If Not Integer.TryParse(Convert.ToString(e.CellValue1), cellvalue1) Then
            Return
        End If

        Dim cellvalue2 As Integer

        If Not Integer.TryParse(Convert.ToString(e.CellValue2), cellvalue2) Then
            Return
        End If

        'Se for igual, nao entra em circuito
        If cellvalue1 = cellvalue2 Then e.SortResult = 0

        If cellvalue1 > cellvalue2 Then
            e.SortResult = 1
        End If

        If cellvalue1 < cellvalue2 Then
            e.SortResult = -1
        End If

        e.Handled = True

    End Sub

    ''' <summary>
    ''' Compara datas que foram armazenadas em cells
    ''' </summary>
    <Extension()> Public Sub SortCompareDate(ByVal sender As Object, ByVal e As DataGridViewSortCompareEventArgs)

        Dim cellvalue1 As Date

        ' Dates are parsed with the current culture. A pair that does not parse is left to the
        ' grid's own comparison.
        If Not Date.TryParse(Convert.ToString(e.CellValue1), cellvalue1) Then Return

        Dim cellvalue2 As Date

        If Not Date.TryParse(Convert.ToString(e.CellValue2), cellvalue2) Then Return

        e.SortResult = Date.Compare(cellvalue1, cellvalue2)
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Preenche uma datatable com uma DataRow a partir de uma lista de valores
    ''' </summary>
    ''' <param name="row"> Datarow a preencher</param>
    ''' <param name="cell">Valores das células da linha</param>
    <Extension()> Public Sub AddRange(ByVal row As DataRowCollection, ByVal cell As List(Of Object()))

        For Each item As Object() In cell
            row.Add(item)
        Next

    End Sub

    <Extension()> Public Function ToDataTable(Of TKey, TValue)(ByVal dict As IDictionary(Of TKey, TValue)) As DataTable

        ' The cast succeeds only when the instance really is a Dictionary. Other IDictionary types
        ' cannot be converted.
        Return ToDataTable(Of TKey, TValue)(CType(dict, Dictionary(Of TKey, TValue)))

    End Function

    <Extension()> Public Function ToDataTable(Of TKey, TValue)(ByVal dict As Dictionary(Of TKey, TValue)) As DataTable

        Dim dt As New DataTable

        dt.Columns.Add("Key", GetType(TKey))
        dt.Columns.Add("Value", GetType(TValue))
        dt.AcceptChanges()

        For Each item In dict
            dt.Rows.Add(item.Key, item.Value)
        Next

        dt.AcceptChanges()

        Return dt

    End Function

    <Extension()> Public Function ToDataTable(ByVal dict As Dictionary(Of Integer, String)) As DataTable

        Return ToDataTable(Of Integer, String)(dict)

    End Function

    ''' <summary>
    ''' Remove um conjunto de Datarows de uma DataRowCollection
    ''' </summary>
    <Extension()> Public Sub RemoveRange(ByRef rows As DataRowCollection, ByVal toremove() As DataRow)

        Dim c As Integer
        For c = 0 To toremove.Count - 1
            rows.Remove(toremove(c))
        Next

    End Sub

    ''' <summary>
    ''' Removes a value from an array converting elements to the type of value. Any elements of array will be converted to value's type during this operation.
    ''' </summary>
    <Extension()> Public Function Remove(Of T)(ByVal array As [Array], ByVal value As T) As T()

        ' ArrayList.Remove drops only the first element equal to value. value must not be Nothing,
        ' because its runtime type sets the type of the result array.
        Dim list = New ArrayList(array)
        list.Remove(value)

        Return CType(list.ToArray(value.GetType()), T())

    End Function

    ''' <summary>
    ''' Removes a collection of values from an array converting elements to the type of value. Any elements of array will be converted to values' type during this operation.
    ''' </summary>
    <Extension()> Public Sub RemoveAll(Of T)(ByRef array As [Array], ByVal value As T())

        Dim a As [Array] = array

        ' Each listed value removes one occurrence. An item listed once but present twice in the
        ' array survives once.
        For Each item In value
            a = a.Remove(item)
        Next

        array = a

    End Sub

    <Extension()> Public Sub RemoveAll(Of T)(ByRef array() As T, ByVal predicate As Func(Of T, Boolean))

        Dim a As [Array] = array
        ' Where returns every matching element, including repeats, so each matching occurrence is
        ' removed.
        a.RemoveAll(array.Where(predicate).ToArray())
        array = CType(a, T())

    End Sub

#Region " Ordena uma datatable "

    <Extension()> Public Function Sort(ByVal dt As DataTable, ByVal column As String, Optional ByVal orderByAsc As Boolean = True) As DataView

        Dim sortedDT As DataView = New DataView(dt)
        ' column is a DataView sort expression, so a name containing spaces must be bracketed.
        sortedDT.Sort = column & If(orderByAsc, " ASC", " DESC")

        Return sortedDT

    End Function

    <Extension()> Public Sub OrderBy(ByRef dt As DataTable, ByVal column As String, ByVal asc As Boolean)
        ' dt is replaced by a new sorted table. References to the old table keep the old order.
        dt = dt.Sort(column, asc).ToTable()
        dt.AcceptChanges()
    End Sub

#End Region

#End Region

#Region " Controls "

    ''' <summary>
    ''' Devolve o Tag de cada linha
    ''' </summary>
    <Extension()> Public Function GetTags(Of T)(ByVal rows As DataGridViewRowCollection) As List(Of T)

        Dim tags As New List(Of T)

        For Each row As DataGridViewRow In rows
            ' A row with no Tag yields the default of T.
            tags.Add(CType(row.Tag, T))
        Next

        Return tags

    End Function

    ''' <summary>
    ''' Devolve o Tag de cada linha
    ''' </summary>
    <Extension()> Public Function GetTags(Of T)(ByVal cells As DataGridViewSelectedCellCollection) As List(Of T)

        Dim tags As New List(Of T)

        ' One tag is added per selected cell. A row with three selected cells contributes its tag
        ' three times.
        For Each cell As DataGridViewCell In cells
            tags.Add(CType(cell.OwningRow.Tag, T))
        Next

        Return tags

    End Function

#End Region

#Region "-> Is & Contains & etc..."

    <Extension()> Public Function IsIn(Of T)(ByVal val As T, ByVal ParamArray values As T()) As Boolean
        Return values.Contains(val)
    End Function

    <Extension()> Public Function IsIn(Of T)(ByVal val As List(Of T), ByVal ParamArray values As T()) As Boolean
        Return val.Intersect(values).Count > 0
    End Function

    <Extension()> Public Function IsBetween(ByVal int As Integer, ByVal min As Integer, ByVal max As Integer) As Boolean

        If int < min OrElse int > max Then
            Return False
        End If

        Return True

    End Function

    <Extension()> Public Function IsBetween(ByVal int As Double, ByVal min As Double, ByVal max As Double) As Boolean

        If int < min OrElse int > max Then
            Return False
        End If

        Return True

    End Function

    <Extension()> Public Function IsBetween(ByVal int As Long, ByVal min As Long, ByVal max As Long) As Boolean

        If int < min OrElse int > max Then
            Return False
        End If

        Return True

    End Function

    <Extension()> Public Function IsBetween(ByVal int As DateTime, ByVal min As DateTime, ByVal max As DateTime) As Boolean

        If int < min OrElse int > max Then
            Return False
        End If

        Return True

    End Function

    <Extension()> Public Function Contains(Of T)(ByVal list As IEnumerable(Of T), ByVal ParamArray values As T()) As Boolean

        ' Nothing on either side gives False. A match on any single value is enough.
        If IsNothing(list) OrElse IsNothing(values) Then Return False

        Return list.Intersect(values).Count > 0

    End Function

    <Extension()> Public Function ContainsAny(Of T)(ByVal list As IEnumerable(Of T), ByVal values As IEnumerable(Of T)) As Boolean

        If IsNothing(list) OrElse IsNothing(values) Then Return False

        Return list.Intersect(values).Any()

    End Function

    <Extension()> Public Function ContainsAll(Of T)(ByVal list As IEnumerable(Of T), ByVal ParamArray values As T()) As Boolean

        ' Intersect drops duplicates, so values must be distinct for a match. ContainsAll({1, 2},
        ' 1, 1) compares 1 with 2 and returns False.
        Return list.Intersect(values).Count() = values.Count()

    End Function

#End Region

#Region "-> Datatables "

    ''' <summary>
    ''' Devolve uma datarow com default values a partir de uma datatable, se a datatble tiver informação. Devolve a primeira datarow.
    ''' </summary>
    ''' <param name="dt">Datatable de onde vai buscar a primeira datarow</param>
    ''' <returns>Datarow</returns>
    <Extension()> Public Function GetFirstRow(ByVal dt As DataTable) As DataRow

        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)
        End If

        ' On an empty table this returns a new row that is not added to the table and holds the
        ' column defaults.
        Return dt.NewRow()

    End Function

#End Region

#Region "-> String Utils"

    <Extension()> Public Sub ChangeToChar(ByRef str As String, ByVal replacement As String, ByVal ParamArray find As String())

        ' Replacements run in sequence, so a replacement text that contains a later find string is
        ' replaced again.
        For Each item In find
            str = Replace(str, item, replacement)
        Next

    End Sub

    <Extension()> Public Function ReplaceMany(ByVal str As String, ByVal replacement As String, ByVal ParamArray find As String()) As String

        ' str is this method's own copy, so the caller's string is not changed.
        str.ChangeToChar(replacement, find)
        Return str

    End Function


    ''' <summary>
    ''' Remove os caracteres de acentuação de um texto, coloca todas as letras em MAIÚSCULAS e remove espaços supérfluos
    ''' </summary>
    ''' <param name="text">Texto a comprimir</param>
    ''' <returns>Texto comprimido</returns>
    <Extension()> Public Function NormComp(ByVal text As String) As String

        Return New UtilService().NormComp(text)

    End Function

    ''' <summary>
    ''' Adapta um texto para ser usado num script na base de dados
    ''' </summary>
    ''' <param name="text">Texto a adaptar</param>
    ''' <param name="ComPlicas">para incluir as plicas em torno do texto</param>
    ''' <returns>Texto adaptado</returns>
    <Extension()> Public Function ToCrystal(ByVal text As String, Optional ByVal ComPlicas As Boolean = True) As String

        ' Nothing and the empty string give '' with quotes, or "" without them.
        If String.IsNullOrEmpty(text) Then
            If Not ComPlicas Then Return ""
            Return "''"
        End If

        Dim result As String = text

        ' Each quote character closes the single-quoted literal and is rejoined as a chr() call.
        ' For example, O'Neil becomes 'O' + chr(39) + 'Neil' when the outer quotes are added.
        result = Replace(result, "'", "' + chr(39) + '")
        result = Replace(result, """", "' + chr(34) + '")

        ' The order of these replacements matters. A space followed by a line feed collapses to a
        ' single space first. CrLf is handled before the lone Cr and Lf, so a pair becomes one
        ' chr(13) + chr(10) segment and is not split into two.
        result = Replace(result, " " & ControlChars.Lf, " ")
        result = Replace(result, ControlChars.CrLf, "' + chr(13) + chr(10) + '")
        result = Replace(result, ControlChars.Cr, "' + chr(13) + '")
        result = Replace(result, ControlChars.Lf, "' + chr(10) + '")

        If Not ComPlicas Then Return result

        Return "'" & result & "'"

    End Function

#End Region

#Region "-> DataTables"

    ''' <summary>
    ''' Adiciona uma coluna a uma dt onde a coluna recebe o valor de Value em todas as suas linhas.
    ''' </summary>
    ''' <typeparam name="T">Tipo de Dados da Coluna a adicionar</typeparam>
    ''' <param name="dt">DataTable Alvo</param>
    ''' <param name="columnName">Nome da coluna</param>
    ''' <param name="value">Valor a introduzir em todas as Linhas</param>
    <Extension()> Public Sub AddColumn(Of T)(ByRef dt As DataTable, ByVal columnName As String, ByVal value As T)

        dt.Columns.Add(columnName, GetType(T))
        dt.AcceptChanges()
        ' Existing rows receive value. Rows added later get the column default.
        dt.SetValue(columnName, value)

    End Sub

    ''' <summary>
    ''' Preenche todas as células da coluna indicada de uma datatable com um valor fornecido
    ''' </summary>
    ''' <param name="dt">datatable a afectar</param>
    ''' <param name="column">nome da coluna</param>
    ''' <param name="value">valor a inserir</param>
    <Extension()> Public Sub SetValue(ByRef dt As DataTable, ByVal column As String, ByVal value As Object)

        If dt Is Nothing Then Exit Sub

        For Each row As DataRow In dt.Rows
            row(column) = value
        Next

        dt.AcceptChanges()

    End Sub

    ''' <summary>
    ''' Preenche as células da coluna indicada de uma datatable seleccionada(segundo uma expressão) com um valor fornecido
    ''' </summary>
    ''' <param name="dt">datatable a afectar</param>
    ''' <param name="column">nome da coluna</param>
    ''' <param name="value">valor a inserir</param>
    <Extension()> Public Sub SetValue(ByRef dt As DataTable, ByVal column As String, ByVal value As Object, ByVal filter As String)

        If dt Is Nothing Then Exit Sub

        For Each row As DataRow In dt.Select(filter)
            row(column) = value
        Next

        dt.AcceptChanges()

    End Sub

#End Region

#Region "-> DataGrid "

    ''' <summary>
    ''' Seleciona uma página num datagrid relativa à linha que é passada por parametro
    ''' </summary>
    ''' <param name="dg">Datagrid a afectar</param>
    ''' <param name="line">Linha</param>
    <Extension()> Public Sub SetPage(ByRef dg As DataGridView, ByVal line As Integer)

        ' Without internal paging there are no pages, so nothing is changed.
        If Not dg.UseInternalPaging Then Exit Sub

        dg.CurrentPage = line \ dg.ItemsPerPage + 1
        dg.Update()

    End Sub

    ''' <summary>
    ''' Seleciona uma cell num datagrid através dos seus indices
    ''' </summary>
    ''' <param name="dg">datagrid a afectar</param>
    ''' <param name="column">id da coluna</param>
    ''' <param name="row">id da linha</param>
    <Extension()> Public Sub CellSelect(ByRef dg As DataGridView, ByVal column As Integer, ByVal row As Integer)

        Dim rowsc As Integer = dg.Rows.Count - 1
        Dim colsc As Integer = dg.Columns.Count - 1

        If rowsc < 0 Then Exit Sub
        If colsc < 0 Then Exit Sub

        If column > colsc Then Exit Sub
        If row > rowsc Then Exit Sub

        dg.CurrentCell = dg(column, row)

    End Sub

    ''' <summary>
    ''' Indica se uma datatable tem linhas
    ''' </summary>
    <Extension()> Public Function HasRows(ByVal dt As DataTable) As Boolean

        If dt Is Nothing Then Return False

        Return dt.Rows.Count > 0

    End Function

    ''' <summary>
    ''' Indica se uma MaskedTextBox não tem texto para além dos caracteres da máscara
    ''' </summary>
    <Extension()> Public Function IsEmpty(ByVal masked As MaskedTextBox) As Boolean

        Dim text As String = masked.Text

        ' Every character that appears anywhere in the mask is stripped from the text, including
        ' characters the user typed. With mask "00/00", the text "10/05" is reduced to "15" and
        ' counts as not empty.
        For Each ch As Char In masked.Mask
            text = Replace(text, ch.ToString(), "")
        Next

        Return Trim(text) = ""

    End Function

    ''' <summary>
    ''' Indica se o evento SelectedValueChanged de um combobox deve ser ignorado
    ''' </summary>
    <Extension()> Public Function SkipSelectedValueChanged(Of T)(ByRef combo As ComboBox, Optional ByVal canRepeatEvent As Boolean = False) As Boolean

        ' A disabled combo, an empty selection, or a value that is not of type T always skips, and
        ' Tag is left unchanged.
        If Not combo.Enabled Then Return True
        If combo.SelectedItem Is Nothing Then Return True
        If Not TypeOf combo.SelectedValue Is T Then Return True

        ' Tag holds the value seen on the previous call. When there is no previous value, or
        ' repeats are allowed, the "-100" placeholder is compared instead.
        Dim lastValue As Object = combo.Tag
        If lastValue Is Nothing OrElse canRepeatEvent Then lastValue = "-100"

        ' The comparison uses Equals, so the same value read again is skipped. Tag is overwritten
        ' on every call that gets this far.
        Dim skip As Boolean = combo.SelectedValue.Equals(lastValue)
        combo.Tag = combo.SelectedValue

        Return skip

    End Function

    ''' <summary>
    ''' Devolve o índice da última linha visível na página atual do datagrid
    ''' </summary>
    <Extension()> Public Function LastDisplayedRowIndex(ByVal dgv As DataGridView) As Integer

        Dim lastIndex As Integer = dgv.Rows.Count - 1
        ' Last index on the current one-based page. With 10 per page on page 3, this is 29. With
        ' only 25 rows, the Min below returns 24.
        Dim pageLastIndex As Integer = dgv.ItemsPerPage * dgv.CurrentPage - 1

        Return New Integer() {lastIndex, pageLastIndex}.Min()

    End Function

    ''' <summary>
    ''' Indica se um clique numa cell deve ser ignorado
    ''' </summary>
    <Extension()> Public Function SkipCellClick(ByVal dg As DataGridView, ByVal e As DataGridViewCellEventArgs) As Boolean

        ' A RowIndex of -1, or one past the last row, counts as out of range and is skipped.
        Dim outOfRange As Boolean = Not IsBetween(e.RowIndex, 0, dg.Rows.Count - 1)
        Dim noCurrentRow As Boolean = dg.CurrentRow Is Nothing
        Dim noRows As Boolean = dg.Rows.Count = 0

        If outOfRange OrElse noCurrentRow OrElse noRows Then Return True

        Return False

    End Function

    ''' <summary>
    ''' Adiciona uma datatable a um datagrid
    ''' </summary>
    ''' <param name="dt">Datatable</param>
    ''' <param name="grid">DataGridView</param>
    <Extension()> Public Sub ToDataGrid(ByVal dt As DataTable, ByRef grid As DataGridView)

        'Limpa as colunas do grid 
        grid.Columns.Clear()
        'Limpa o grid
        grid.Clear()

        ' Grid width is split evenly. A 600 px grid with 4 table columns gives 150 px per column.
        Dim colWid As Double = grid.Width / dt.Columns.Count

        For Each col As DataColumn In dt.Columns

            Dim Coll As New DataGridViewTextBoxColumn
            Coll.AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
            Coll.DefaultHeaderCellType = GetType(DataGridViewColumnHeaderCell)
            Coll.Frozen = False
            Coll.HeaderText = col.ColumnName
            Coll.Name = "dgt" & Replace(col.ColumnName, " ", "")
            Coll.ReadOnly = True
            Coll.Resizable = DataGridViewTriState.[False]
            Coll.SortMode = DataGridViewColumnSortMode.NotSortable

            Coll.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Coll.Width = CInt(colWid)

            grid.Columns.Add(Coll)

        Next

        grid.Update()

        For Each row As DataRow In dt.Rows
            grid.Rows.Add(row.ItemArray)
        Next

    End Sub

    <Extension()> Public Sub DisableItAWhile(ByRef ctrl As Control, Optional ByVal timeout As Integer = 5000)

        ' Returns at once. The control is hidden, not disabled, for timeout milliseconds on a
        ' separate thread.
        Dim t As New Threading.Thread(AddressOf DisableItAWhile_Run)
        t.Start(New Object() {ctrl, timeout})

    End Sub

    <Extension()> Private Sub DisableItAWhile_Run(ByVal args As Object())

        Dim ctrl As Control = DirectCast(args(0), Control)
        Dim timeout As Integer = CInt(args(1))

        ctrl.Visible = False
        ctrl.Update()

        Threading.Thread.Sleep(timeout)

        ctrl.Visible = True
        ctrl.Update()

    End Sub

    ''' <summary>
    ''' Outra forma de definir as larguras: Não dá mais trabalho mas funciona para qualquer quantidade de alterações
    ''' </summary>
    <Extension()> Public Sub SetColumnsAutoSize(ByRef dgv As DataGridView, ByVal ParamArray columns As Integer())

        'Não há colunas para dar autosize
        If columns.Count = 0 Then Exit Sub

        'Guarda a largura da grid
        Dim width As Integer = dgv.Width

        'Para cada coluna menos as escolhidas, vai subtraindo a sua largura ao total da grid
        For Each col As DataGridViewColumn In dgv.Columns
            ' Hidden columns take no space, so their width is not subtracted.
            If Not col.Visible Then Continue For

            'Para as colunas que não foram escolhidas
            If Not columns.Contains(col.Index) Then
                width -= col.Width
            End If

        Next

        ' Space left for the chosen columns is shared equally. On a 600 px grid with two other
        ' visible columns of 100 px each and two chosen columns, each chosen column gets 200 px.
        Dim w As Integer = CInt(width / columns.Count)

        'Para cada coluna escolhida, altera a largura para uma parte igual do espaço que sobrou
        For Each col As DataGridViewColumn In dgv.Columns

            If Not col.Visible Then Continue For

            If columns.Contains(col.Index) Then
                col.Width = w
            End If

        Next

        dgv.Update(True)

    End Sub

#End Region

#Region "-> Combos"

    ''' <summary>
    ''' Define o data source de um combobox
    ''' </summary>
    ''' <param name="cmb">combo box</param>
    ''' <param name="source">collection to be the data source</param>
    ''' <param name="value">key</param>
    ''' <param name="display">value</param>
    <Extension()> Public Sub SetDataSource(ByVal cmb As ComboBox, ByVal source As Object, Optional ByVal value As String = "Key", Optional ByVal display As String = "Value")

        ' The members are set before DataSource, so the binding made when DataSource is assigned
        ' already uses them.
        cmb.DisplayMember = display
        cmb.ValueMember = value
        cmb.DataSource = source

    End Sub

    ''' <summary>
    ''' Define o data source de um combobox de DataGrid
    ''' </summary>
    ''' <param name="cmb">combo box</param>
    ''' <param name="source">collection to be the data source</param>
    ''' <param name="value">key</param>
    ''' <param name="display">value</param>
    <Extension()> Public Sub SetDataSource(ByVal cmb As DataGridViewComboBoxColumn, ByVal source As Object, Optional ByVal value As String = "Key", Optional ByVal display As String = "Value")

        cmb.DisplayMember = display
        cmb.ValueMember = value
        cmb.DataSource = source

    End Sub

    ''' <summary>
    ''' Define o data source de um chklist
    ''' </summary>
    ''' <param name="chklst">check list box</param>
    ''' <param name="source">collection de data source</param>
    ''' <param name="value">chave</param>
    ''' <param name="display">valor</param>
    <Extension()> Public Sub SetDataSource(ByRef chklst As CheckedListBox, ByVal source As Object, Optional ByVal value As String = "Key", Optional ByVal display As String = "Value")

        chklst.DisplayMember = display
        chklst.ValueMember = value
        chklst.DataSource = source

    End Sub

    ''' <summary>
    ''' Devolve o selected item, caso exista, de um combobox
    ''' </summary>
    ''' <param name="cmb">combo box</param>
    ''' <param name="column">column</param>
    <Extension()> Public Function GetSelectedItem(ByVal cmb As ComboBox, ByVal column As String) As String

        Return GetSelectedItem(Of String)(cmb, column, "")

    End Function

    ''' <summary>
    ''' Devolve o selected value, caso exista, de um combobox(Com DataType Int32)
    ''' </summary>
    ''' <param name="cmb">combo box</param>
    <Extension()> Public Function GetSelectedItem(ByVal cmb As ComboBox) As Integer

        Return GetSelectedItem(Of Integer)(cmb, "Key", 0)

    End Function

    ''' <summary>
    ''' Devolve o selected item, caso exista, de um combobox, SE EXISTIR
    ''' </summary>
    ''' <typeparam name="T">Tipo de retorno</typeparam>
    ''' <param name="cmb">combo box</param>
    ''' <param name="column">coluna da datasource do combobox</param>
    ''' <param name="ifnot">valor em caso de não existir</param>
    ''' <returns>valor do selected item</returns>
    <Extension()> Public Function GetSelectedItem(Of T)(ByVal cmb As ComboBox, ByVal column As String, ByVal ifnot As T) As T

        ' Only DataRow and DataRowView items are read. Any other item type, or any conversion
        ' error, returns ifnot.
        Try

            Dim row As DataRow = TryCast(cmb.SelectedItem, DataRow)
            If row IsNot Nothing AndAlso Not row Is DBNull.Value Then Return CType(row(column), T)

            Dim drw As DataRowView = TryCast(cmb.SelectedItem, DataRowView)
            If drw IsNot Nothing AndAlso Not drw Is DBNull.Value Then Return CType(drw(column), T)

        Catch
        End Try


        Return ifnot

    End Function

    ''' <summary>
    ''' Devolve um valor de uma collection a partir de uma coluna de uma combobox
    ''' </summary>
    ''' <param name="row">row</param>
    ''' <param name="cmb">combo box</param>
    ''' <param name="column">nome da coluna</param>
    ''' <param name="ifnot">em caso de não existir</param>
    ''' <remarks>Para poder passar uma DBCombo associada diretamente a uma VIEW, foi alterado</remarks>
    <Extension()> Public Function GetSelectedItem(Of T)(ByVal row As DataGridViewRow, ByVal cmb As DataGridViewComboBoxColumn, ByVal column As String, ByVal ifnot As T) As T

        ' The column's DataSource is read as a DataTable first and then as a DataView.
        Dim dt As DataTable = TryCast(cmb.DataSource, DataTable)
        If dt Is Nothing Then dt = TryCast(cmb.DataSource, DataView)?.ToTable
        If dt Is Nothing Then Return ifnot

        Dim value As Object = row.Cells(cmb.Index).Value
        If value Is Nothing OrElse IsDBNull(value) Then Return ifnot

        ' The filter is built as text from the cell value. For example, ValueMember "Id" with
        ' value 7 gives "Id = 7", and a string column "Code" with value O'Neil gives
        ' "Code = 'O''Neil'". Only the first matching row is read.
        Dim expression As String = "{0} = {1}"
        If dt.Columns(cmb.ValueMember).DataType Is GetType(String) Then
            expression = "{0} = '{1}'"
            value = value.ToString.Replace("'", "''")
        End If

        Dim result() As DataRow = dt.Select(expression.FormatWith(cmb.ValueMember, value))

        If result.Length = 0 Then Return ifnot
        Return CType(result(0)(column), T)

    End Function

    ''' <summary>
    ''' Devolve um valor de uma collection a partir de um valor de uma combobox
    ''' </summary>
    ''' <typeparam name="TValue">Tipo do valor</typeparam>
    ''' <typeparam name="TDisplay">Tipo do display</typeparam>
    ''' <param name="cmb">Combobox</param>
    ''' <param name="value">Valor</param>
    ''' <param name="ifCant">valor a dar em caso de NotFound</param>
    ''' <returns>display correspondente ao valor</returns>
    <Extension()> Public Function GetDisplayValue(Of TValue, TDisplay)(ByVal cmb As ComboBox, ByVal value As TValue, ByVal ifCant As TDisplay) As TDisplay

        Dim dt As DataTable = TryCast(cmb.DataSource, DataTable)
        If dt Is Nothing Then dt = TryCast(cmb.DataSource, DataView)?.ToTable
        If dt Is Nothing Then Return ifCant

        For Each row As DataRow In dt.Rows

            ' Object.Equals compares boxed values, so value must have the column's exact type. A
            ' Long 5 never matches an Int32 column holding 5, and in that case ifCant is returned.
            If Not Object.Equals(row(cmb.ValueMember), value) Then Continue For

            Return CType(row(cmb.DisplayMember), TDisplay)

        Next

        Return ifCant

    End Function

#End Region

#Region " Grids/DataSources "

    ''' <summary>
    ''' Transforma um DataGrid num DataTable
    ''' </summary>
    ''' <param name="dgv">DataGridView</param>
    ''' <returns>Um Novo DataTable</returns>
    <Extension()> Public Function ToDataTable(ByVal dgv As DataGridView, Optional ByVal hiddenColumnsToo As Boolean = True) As DataTable

        'Cria a datatable a partir das colunas da datagridview
        Dim dt As New DataTable
        Dim cols As New Dictionary(Of String, Integer)

        For Each col As DataGridViewColumn In dgv.Columns

            'Se não quisermos as colunas ocultas continue à próxima coluna
            If Not hiddenColumnsToo AndAlso Not col.Visible Then Continue For

            Dim name As String = col.Name

            If cols.ContainsKey(name) Then
                cols(name) += 1
            Else
                cols(name) = 1
            End If

            ' Repeated names get a numeric suffix. "Nome", "Nome", "Nome" become "Nome", "Nome_2",
            ' "Nome_3".
            If cols(name) > 1 Then
                name += "_" & cols(name)
            End If

            ' A column with no ValueType is typed as String.
            dt.Columns.Add(name, If(col.ValueType Is Nothing, GetType(String), col.ValueType))

        Next

        dt.AcceptChanges()

        'Preenche as linhas. Optimizar?
        For Each row As DataGridViewRow In dgv.Rows

            Dim lstvalues As New List(Of Object)

            ' Values are taken in column order from the cells of the columns kept above.
            For Each cell As DataGridViewCell In row.Cells
                If Not hiddenColumnsToo AndAlso Not cell.OwningColumn.Visible Then Continue For
                lstvalues.Add(cell.Value)
            Next

            dt.Rows.Add(lstvalues.ToArray())

        Next

        dt.AcceptChanges()


        Return dt

    End Function

    ''' <summary>
    ''' Transforma um DataGrid num DataTable utilizando o headertext como nome das colunas do DataTable
    ''' </summary>
    ''' <param name="dgv">DataGridView</param>
    ''' <returns>Um Novo DataTable</returns>
    <Extension()> Public Function ToDataTableByHeaderText(ByVal dgv As DataGridView, Optional ByVal hiddenColumnsToo As Boolean = True, Optional ByVal toExcludeColumnNames As List(Of String) = Nothing) As DataTable

        'Cria a datatable a partir das colunas da datagridview
        Dim dt As New DataTable
        Dim cols As New Dictionary(Of String, Integer)

        ' The same name, visibility and image filters are applied to the columns here and to the
        ' cells below. This keeps each row's values lined up with the table's columns, and both
        ' loops must keep matching.
        If toExcludeColumnNames Is Nothing Then toExcludeColumnNames = New List(Of String)

        For Each col As DataGridViewColumn In dgv.Columns

            'Se não quisermos as colunas ocultas continue à próxima coluna
            If Not hiddenColumnsToo AndAlso Not col.Visible Then Continue For
            If toExcludeColumnNames.Contains(col.Name) Then Continue For

            'Não incluir as collunas do tipo imagens
            If TypeOf col Is DataGridViewImageColumn Then Continue For


            Dim name As String = col.HeaderText

            If cols.ContainsKey(name) Then
                cols(name) += 1
            Else
                cols(name) = 1
            End If

            If cols(name) > 1 Then
                name += "_" & cols(name)
            End If

            dt.Columns.Add(name, If(col.ValueType Is Nothing, GetType(String), col.ValueType))

        Next

        dt.AcceptChanges()

        'Preenche as linhas. Optimizar?
        For Each row As DataGridViewRow In dgv.Rows

            Dim lstvalues As New List(Of Object)

            For Each cell As DataGridViewCell In row.Cells

                'Se a coluna for do tipo imagem não incluie valor
                If TypeOf cell Is DataGridViewImageCell Then Continue For

                Dim currcol As DataGridViewColumn = dgv.Columns(cell.ColumnIndex)

                If Not hiddenColumnsToo AndAlso Not currcol.Visible Then Continue For
                If toExcludeColumnNames.Contains(currcol.Name) Then Continue For

                lstvalues.Add(cell.Value)

            Next

            dt.Rows.Add(lstvalues.ToArray())

        Next

        dt.AcceptChanges()

        Return dt

    End Function

    ''' <summary>
    ''' Transforma um ListView num DataTable
    ''' </summary>
    ''' <param name="lstv">ListView</param>
    ''' <returns>Um Novo DataTable</returns>
    <Extension()> Public Function ToDataTable(ByVal lstv As ListView) As DataTable

        'Cria a datatable a partir das colunas do listview
        Dim dt As New DataTable

        Dim cols As New Dictionary(Of String, Integer)

        For Each col As ColumnHeader In lstv.Columns

            Dim name As String = col.Text

            If cols.ContainsKey(name) Then
                cols(name) += 1
            Else
                cols(name) = 1
            End If

            If cols(name) > 1 Then
                name += "_" & cols(name)
            End If

            ' Every column is a String column. An item with fewer subitems than columns leaves the
            ' remaining fields DBNull.
            dt.Columns.Add(name, GetType(String))

        Next

        dt.AcceptChanges()

        'Preenche as linhas. Optimizar?
        For Each row As ListViewItem In lstv.Items

            Dim lstvalues As New List(Of String)

            For Each item As ListViewItem.ListViewSubItem In row.SubItems
                lstvalues.Add(item.Text)
            Next

            dt.Rows.Add(lstvalues.ToArray())

        Next

        dt.AcceptChanges()


        Return dt

    End Function

    <Extension()> Public Function TryCastObjectPanelTo(Of T As Control)(ByVal item As ListViewItem) As T

        ' Items that are not panel items give Nothing, as does a panel that is not of type T.
        Dim lvpi As ListViewPanelItem = TryCast(item, ListViewPanelItem)

        If lvpi Is Nothing Then Return Nothing

        Return TryCast(lvpi.Panel, T)

    End Function

#End Region

#Region " DataTables "
    ''' <summary>
    ''' Une 2 ou + dictionaries
    ''' </summary>
    ''' <param name="dic">dictionary principal</param>
    ''' <param name="dics">Params that define secondary dictionaries</param>
    <Extension()> Public Function Union(Of TKey, TValue)(ByVal dic As Dictionary(Of TKey, TValue), ByVal ParamArray dics As Dictionary(Of TKey, TValue)()) As Dictionary(Of TKey, TValue)

        ' Later dictionaries overwrite earlier ones, and the main dictionary is applied last, so
        ' its values win. For example, dic {1:"a"} with dics {1:"b", 2:"c"} gives {1:"a", 2:"c"}.
        Dim rtn As New Dictionary(Of TKey, TValue)

        For Each item In dics
            For Each i In item
                rtn(i.Key) = i.Value
            Next
        Next

        For Each item In dic
            rtn(item.Key) = item.Value
        Next

        Return rtn

    End Function

    Public Function BuildDataTable(ByVal pairValues As Object()) As DataTable

        Dim dt As New DataTable

        ' Expects alternating name and type, as in {"Id", GetType(Integer), "Nome",
        ' GetType(String)}. An odd count fails on the last index.
        For i = 0 To pairValues.Count - 1 Step 2

            dt.Columns.Add(pairValues(i).ToString, DirectCast(pairValues(i + 1), Type))

        Next

        dt.AcceptChanges()

        Return dt

    End Function

    <Extension()> Public Function ToDataTable(ByVal pairs As IEnumerable(Of Tuple(Of String, Type))) As DataTable
        Dim dt As New DataTable

        For Each item In pairs
            dt.Columns.Add(item.Item1, item.Item2)
        Next

        dt.AcceptChanges()
        Return dt
    End Function
#End Region

#Region "-> Controls "
    ''' <summary>
    ''' Devolve uma lista de obejcto a partir de um chckbox
    ''' </summary>
    ''' <typeparam name="T">Tipo de objecto a adicionar na Lista</typeparam>
    ''' <param name="chkListBox">CheckListBox</param>
    ''' <param name="column">coluna</param>
    <Extension()> Public Function GetCheckedItemsValue(Of T)(ByVal chkListBox As CheckedListBox, ByVal column As String) As List(Of T)

        Dim selectedvalues As New List(Of T)

        ' The checked items must be DataRowView, which means the list is bound to a DataTable or
        ' DataView.
        For Each value As DataRowView In chkListBox.CheckedItems
            selectedvalues.Add(CType(value(column), T))
        Next

        Return selectedvalues

    End Function

    ''' <summary>
    ''' Tenta ir buscar um DataRowVire a partir de uma coluna
    ''' </summary>
    ''' <param name="drv">drv target</param>
    ''' <param name="column">coluna</param>
    ''' <param name="ifCant">valor em caso de não existir</param>
    <Extension()> Public Function [Try](Of T)(ByVal drv As DataRowView, ByVal column As String, ByVal ifCant As T) As T

        If drv Is Nothing Then Return ifCant
        ' Both Nothing and DBNull give ifCant.
        If drv(column) Is Nothing Then Return ifCant
        If drv(column) Is DBNull.Value Then Return ifCant

        Return CType(drv(column), T)

    End Function

    <Extension()> Public Function GetValue(Of T)(ByVal cmb As ComboBox, ByVal ifCant As T) As T

        ' Checks SelectedItem, then converts SelectedValue.
        If cmb.SelectedItem Is Nothing Then Return ifCant

        Return CType(cmb.SelectedValue, T)

    End Function

    ''' <summary>
    ''' Utilizado para ConvertBool to Int(0,1)
    ''' </summary>
    <Extension()> Public Function ToInt(ByVal bool As Boolean) As Integer

        If Not bool Then Return 0
        Return 1

    End Function

    ''' <summary>
    ''' Remove os arquivos temporários utilizados para enviar mails
    ''' </summary>
    <Extension()> Public Sub Clean(ByRef list As List(Of Stream))

        For Each stream As Stream In list
            ' Every stream is closed and disposed before the list is emptied.
            stream.Close()
            stream.Dispose()
        Next

        list.Clear()

    End Sub

    <Extension()> Public Sub AddValue(ByRef dg As DataGridView, ByVal row As Integer, ByVal column As Integer, ByVal value As Object)

        dg(column, row).Value = value

    End Sub

    <Extension()> Public Sub SetValue(ByRef dg As DataGridView, ByVal column As Integer, ByVal value As Object)

        For Each drw As DataGridViewRow In dg.Rows
            drw.Cells(column).Value = value
        Next

    End Sub

    ''' <summary>
    '''   Devolve o conteúdo da linha seleccionada
    ''' </summary>
    <Extension()> Public Function GetSelectedItem(Of T)(ByVal lb As ListBox, ByVal column As String, ByVal ifnot As T) As T

        ' Unlike the combo version, conversion errors here are not caught.
        Dim row As DataRow = TryCast(lb.SelectedItem, DataRow)

        If Not row Is Nothing Then Return CType(row(column), T)

        Dim drw As DataRowView = TryCast(lb.SelectedItem, DataRowView)

        If Not drw Is Nothing Then Return CType(drw(column), T)

        Return ifnot

    End Function

#End Region

#Region "-> Collections"

    ''' <summary>
    ''' Efectua uma determinada acção sobre cada elemento de uma collection
    ''' </summary>
    ''' <typeparam name="T">tipo de objecto da collection</typeparam>
    ''' <param name="list">collection</param>
    ''' <param name="action">acção para cada elemento da collection</param>
    <Extension()> Public Sub ForEach(Of T)(ByVal list As IEnumerable(Of T), ByVal action As Action(Of T))

        Using enumerator As IEnumerator(Of T) = list.GetEnumerator
            While enumerator.MoveNext
                action.Invoke(enumerator.Current)
            End While
        End Using

        action = Nothing
    End Sub

    ''' <summary>
    ''' Converte as variáveis passadas em forma de array em pares(string->object) e coloca-os num Dictionary(string,object) 
    ''' </summary>
    ''' <param name="pairValues">Array em forma de pares(string->object)</param>
    ''' <returns>Dictionary(string,object)</returns>
    <Extension()> Public Function ToDictionary(Of TKey, TValue)(ByVal pairValues As Object()) As Dictionary(Of TKey, TValue)

        Dim result As New Dictionary(Of TKey, TValue)

        ' Same alternating layout, key then value. A repeated key keeps its last value.
        For i = 0 To pairValues.Count - 1 Step 2
            result(CType(pairValues(i), TKey)) = CType(pairValues(i + 1), TValue)
        Next

        Return result

    End Function

    ''' <summary>
    ''' Devolve uma datatable vazia baseada na estrutura da datatble passada
    ''' </summary>
    ''' <param name="dt">datatable</param>
    ''' <returns>datatable</returns>
    <Extension()> Public Function GetSchema(ByVal dt As DataTable) As DataTable

        Dim clone As DataTable = dt.Clone
        clone.Rows.Clear()
        clone.AcceptChanges()
        Return clone

    End Function

    ''' <summary>
    ''' Devolve a última datarow da datatable
    ''' </summary>
    ''' <param name="dt">datatable target</param>
    ''' <returns>datarow</returns>
    <Extension()> Public Function GetLastRow(ByRef dt As DataTable) As DataRow

        ' The table must have at least one row.
        Return dt.Rows(dt.Rows.Count - 1)

    End Function


    ''' <summary>
    ''' Faz o merge de varias datatables dentro de um dataset
    ''' </summary>
    ''' <param name="dt">Target datatable</param>
    ''' <param name="ds">dataset</param>
    <Extension()> Public Sub Merge(ByRef dt As DataTable, ByVal ds As DataSet, Optional ByVal ignoreEmptys As Boolean = True)

        For Each d As DataTable In ds.Tables
            ' Tables with no rows are skipped unless ignoreEmptys is False. DataTable.Merge
            ' matches rows by primary key where one is defined.
            If ignoreEmptys AndAlso Not d.HasRows Then Continue For
            dt.Merge(d)
        Next

    End Sub

    ''' <summary>
    '''   Acrescenta um item a um combo
    ''' </summary>
    <Extension()>
    Public Sub AddItem(ByRef combo As ComboBox, ByVal item As String)

        combo.Items.Add(item)

    End Sub

#Region " Auto Set Height of ... "

    ''' <summary>
    ''' Define a altura de um datagrid de modo a que as linhas todas fiquem visíveis
    ''' </summary>
    ''' <param name="dg">datagrid a ser afectado</param>
    <Extension()> Public Sub SetAutoHeight(ByRef dg As DataGridView)

        Dim height As Integer = 0

        If dg.Rows.Count > 0 Then
            height = dg.Rows(0).Height
        End If

        ' Every row is assumed to be as tall as the first, plus the header and 5 px. Ten 22 px
        ' rows under a 25 px header give 250 px.
        dg.Height = dg.Rows.Count * height + dg.ColumnHeadersHeight + 5
        dg.Update()

    End Sub

    ''' <summary>
    ''' Define a altura de um FlowLayoutPanel de modo a que os controles que contém fiquem visíveis
    ''' </summary>
    ''' <param name="fpnl">FlowLayoutPanel a ser afectado</param>
    <Extension()> Public Sub SetAutoHeight(ByRef fpnl As FlowLayoutPanel)

        Dim height As Integer = 0

        For Each ctrl As Control In fpnl.Controls
            height += ctrl.Height
        Next

        fpnl.Height = height
        fpnl.Update()

    End Sub

    <Extension()> Public Sub SetAutoHeight(ByRef pnl As Panel)

        Dim height As Integer = 0

        For Each ctrl As Control In pnl.Controls
            height += ctrl.Height
        Next

        pnl.Height = height
        pnl.Update()

    End Sub

    ''' <summary>
    ''' Define a largura de um FlowLayoutPanel de modo a que o maior controlo que contém fique visível
    ''' </summary>
    ''' <param name="fpnl">FlowLayoutPanel a ser afectado</param>
    <Extension()> Public Sub SetAutoWidth(ByRef fpnl As FlowLayoutPanel)

        Dim widths As New List(Of Integer)

        For Each ctrl As Control In fpnl.Controls
            widths.Add(ctrl.Width)
        Next

        ' With no child controls the width is left unchanged.
        If Not widths.Any Then Exit Sub

        fpnl.Width = widths.Max()
        fpnl.Update()

    End Sub

    ''' <summary>
    ''' Define a altura de um FlowLayoutPanel de modo a que os controles VISÍVEIS que contém fiquem visíveis
    ''' </summary>
    ''' <param name="fpnl">FlowLayoutPanel a ser afectado</param>
    <Extension()> Public Sub SetAutoHeightControlsVisibles(ByRef fpnl As FlowLayoutPanel)

        Dim height As Integer = 0

        For Each ctrl As Control In fpnl.Controls
            ' Each visible control adds its height, its top and bottom margins, and 6 px. Hidden
            ' controls add nothing.
            If ctrl.Visible Then height += ctrl.Height + 2
            If ctrl.Visible Then height += ctrl.Margin.Top + 2
            If ctrl.Visible Then height += ctrl.Margin.Bottom + 2
        Next

        fpnl.Height = height
        fpnl.Update()

    End Sub

#End Region

    <Extension()> Public Function ToTuple(Of TKey, TValue)(ByVal dict As Dictionary(Of TKey, TValue)) As List(Of Tuple(Of TKey, TValue))

        Dim list As New List(Of Tuple(Of TKey, TValue))

        For Each item In dict
            list.Add(Tuple.Create(Of TKey, TValue)(item.Key, item.Value))
        Next

        Return list

    End Function

    ''' <summary>
    ''' Devolve uma string vazia se o int for 0, caso contrário devolve o seu valor
    ''' </summary>
    ''' <param name="val">To check</param>
    ''' <returns>String with an integer value</returns>
    <Extension()> Public Function IfZeroReturnEmpty(ByVal val As Integer) As String
        If val = 0 Then Return ""
        Return CStr(val)
    End Function

    <Extension()> Public Function LightenColor(ByVal c As Color) As Color

        ' Each channel is raised by 50 and capped at 255. The result is opaque, and the source
        ' alpha is not kept. For example, (230, 100, 0) becomes (255, 150, 50).
        Dim red As Integer = Math.Min(c.R + 50, 255)
        Dim green As Integer = Math.Min(c.G + 50, 255)
        Dim blue As Integer = Math.Min(c.B + 50, 255)
        Return Color.FromArgb(red, green, blue)
    End Function

    ''' <summary>
    '''   Mostra o primeiro item (separar) visivel numa tab control
    ''' </summary>
    <Extension()>
    Public Sub SelectedFirstVisibleItem(ByRef tab As TabControl)

        For Each tp As TabPage In tab.TabPages
            If Not tp.Visible Then Continue For
            tab.SelectedItem = tp
            Exit Sub
        Next

    End Sub

    <Extension()> Public Sub SelectedFirstEnabledItem(ByRef tab As TabControl)

        For Each tp As TabPage In tab.TabPages
            If Not tp.Enabled Then Continue For
            tab.SelectedItem = tp
            Exit Sub
        Next

    End Sub

    <Extension()>
    Public Function To_ddmmyyyyhhmmss(ByVal data As Date?) As String

        If Not data.HasValue Then Return ""

        Dim d As Date

        ' The value is converted to a string and parsed back with the current culture. If that
        ' fails, d stays at its default.
        Date.TryParse(CStr(data), d)

        Return Dates.To_ddmmyyyyhhmmss(d)

    End Function

    ''' <summary>
    ''' Devolve uma string vazia se o DateTime for a data 01/01/1900, caso contrário devolve o seu valor
    ''' </summary>
    ''' <param name="data">To check</param>
    ''' <returns>String with an Date value</returns>
    <Extension()>
    Public Function IfDefaultDateReturnEmpty(ByVal data As Date) As String

        If Not Dates.IsDate(CStr(data)) Then Return ""

        Dim d As Date

        Date.TryParse(CStr(data), d)

        ' Only the date part is compared, so 01/01/1900 at any time returns "".
        Dim d2 = New DateTime(d.Year, d.Month, d.Day)
        Dim DefaultDate = New DateTime(1900, 01, 01)

        If d2 = DefaultDate Then Return ""

        Return d.To_ddmmyyyy_ZeroPadded

    End Function

    <Extension()> Public Function GetMax(Of TSource)(ByVal source As IEnumerable(Of TSource), ByVal selector As Func(Of TSource, Integer)) As Integer
        ' An empty source gives 0. A Nothing source throws.
        If source.Count = 0 Then Return 0
        Return source.Max(selector)
    End Function

    ''' <summary>
    ''' Repete um valor 'counter' vezes, adicinando o seu valor à string original
    ''' </summary>
    ''' <param name="value">valor a ser repetido</param>
    ''' <param name="counter">número de vezes que deve ser repetido</param>
    <Extension()> Public Function Repeat(ByVal value As String, ByVal counter As Integer) As String

        ' The result starts with one copy and then adds counter more. Repeat("ab", 2) gives
        ' "ababab", and a counter of 0 returns value once.
        Dim result As String = value

        For i = 1 To counter
            result += value
        Next

        Return result

    End Function

    <Extension()> _
    Public Function TryFirstCell(Of T)(ByVal dr As IEnumerable(Of DataRow), ByVal column As String, ByVal ifCant As T) As T

        ' An empty sequence gives ifCant. Count walks the whole sequence, and only the first row
        ' is read.
        If dr.Count = 0 Then Return ifCant
        Dim row As DataRow = dr.First

        If row.IsNull(column) Then Return ifCant

        Return CType(row(column), T)

    End Function

    <Extension()> Public Sub SetStructure(ByRef dt As DataTable)
        SetStructure(Of Integer, String)(dt)
    End Sub

    <Extension()> Public Sub SetStructure(Of TKey, TValue)(ByRef dt As DataTable)

        ' Same Key/Value column names as ToDataTable for dictionaries and the SetDataSource
        ' defaults.
        dt.Columns.Add("Key", GetType(TKey))
        dt.Columns.Add("Value", GetType(TValue))
        dt.AcceptChanges()

    End Sub

    <Extension()> Public Sub ColumnsAsReadOnly(ByRef dt As DataTable, Optional ByVal [readOnly] As Boolean = True)

        For Each name In dt.ColumnNames
            dt.Columns(name).ReadOnly = [readOnly]
        Next

        dt.AcceptChanges()

    End Sub

    <Extension()> Public Function CurrentTag(Of T)(ByVal dg As DataGridView, Optional ByVal rowIndex As Integer = -1) As T

        ' For a value type T, Nothing returns its default, such as 0 for Integer.
        If dg.Rows.Count = 0 Then Return Nothing
        If Not IsBetween(rowIndex, -1, dg.Rows.Count - 1) Then Return Nothing

        Dim currentrow As DataGridViewRow = dg.CurrentRow
        ' A rowIndex of -1 means the current row.
        If rowIndex >= 0 Then currentrow = dg.Rows(rowIndex)


        If currentrow Is Nothing Then Return Nothing
        If currentrow.Tag Is Nothing Then Return Nothing
        Return CType(currentrow.Tag, T)

    End Function

    <Extension()> Public Sub FromXML(Of T As {New, SubSonic.RecordBase(Of T)})(ByRef table As SubSonic.RecordBase(Of T), ByVal xml As String)
        table = CType(table.NewFromXML(xml), SubSonic.RecordBase(Of T))
    End Sub

    <Extension()> Public Function TryMid(ByVal str As String, ByVal start As Integer, ByVal lenght As Integer) As String

        ' start is one-based, as in Mid. Any length greater than the whole string returns "", even
        ' when start is in range. TryMid("abc", 1, 4) gives "", while TryMid("abcdef", 5, 4) gives
        ' "ef".
        If start < 1 Then Return ""
        If lenght > str.Length Then Return ""

        Return Mid(str, start, lenght)

    End Function

    <Extension()> Public Function ToStack(Of T)(ByVal values As IEnumerable(Of T)) As Stack(Of T)

        Dim result As New Generic.Stack(Of T)

        ' Elements are pushed from last to first, so the first element ends on top. {1, 2, 3} pops
        ' as 1, 2, 3.
        For i = values.Count - 1 To 0 Step -1
            result.Push(values(i))
        Next

        Return result

    End Function

    <Extension()> Public Function Pop(Of T)(ByRef stack As Stack(Of T), Optional ByVal length As Integer = 1) As IEnumerable(Of T)

        Dim result As New List(Of T)

        ' Stops early when the stack runs out, so fewer than length items can be returned.
        For i = 1 To length
            If stack.Count = 0 Then Exit For
            result.Add(stack.Pop)
        Next

        Return result

    End Function

    <Extension()> Public Sub IfCustomPostBackDo(ByVal page As Web.UI.Page, ByVal postBackId As String, ByVal work As Action)

        ' __EVENTARGUMENT and __EVENTTARGET are the ASP.NET postback fields. A missing field reads
        ' as "".
        If GetPostBackEventArgument(page) <> postBackId Then Exit Sub
        If work Is Nothing Then Exit Sub
        work.Invoke()

    End Sub

    <Extension()> Public Sub IfCustomPostBackDo(ByVal page As Web.UI.Page, ByVal postBackSource As String, ByVal work As Action(Of String))

        ' Matches on the postback target and then hands the argument to work.
        If GetPostBackEventTarget(page) <> postBackSource Then Exit Sub
        If work Is Nothing Then Exit Sub
        work.Invoke(GetPostBackEventArgument(page))

    End Sub

    <Extension()> Public Function GetPostBackEventArgument(ByVal page As Web.UI.Page) As String
        Return If(page.Request("__EVENTARGUMENT") Is Nothing, "", page.Request("__EVENTARGUMENT"))
    End Function

    <Extension()> Public Function GetPostBackEventTarget(ByVal page As Web.UI.Page) As String
        Return If(page.Request("__EVENTTARGET") Is Nothing, "", page.Request("__EVENTTARGET"))
    End Function

    <Extension()> Public Function GetOfNextWeek(ByVal value As DateTime, ByVal weekDay As DayOfWeek) As DateTime

        ' When value already falls on weekDay, the search starts from the next day.
        If value.DayOfWeek = weekDay Then Return value.AddDays(1).GetNext(weekDay)
        Return value.GetNext(weekDay)

    End Function

    <Extension()> Public Function GetName(Of T)(ByVal item As T) As String

        ' T must be an enum type. A value that is not defined gives Nothing.
        Return [Enum].GetName(GetType(T), item)

    End Function

    <Extension()> Public Sub Remove(ByRef row As DataGridViewRow)

        If row Is Nothing Then Exit Sub
        Dim dgv As DataGridView = row.DataGridView
        dgv.Rows.Remove(row)
        dgv.Update()

    End Sub

    <Extension()> Public Sub SetHeaderFontStyle(ByRef dg As DataGridView, ByVal style As FontStyle)

        Dim font As Font = dg.ColumnHeadersDefaultCellStyle.Font
        ' The style replaces the current one rather than adding to it. Family, size and unit are
        ' kept.
        dg.ColumnHeadersDefaultCellStyle.Font = New Font(font.FontFamily, font.Size, style, font.Unit)
        dg.Update()

    End Sub

    <Extension()> Public Sub ShowToast(ByRef ctrl As Control, ByVal message As String)

        ctrl.Text = message
        ctrl.Visible = True

        ' Each call starts its own 3 s timer, so an earlier timer can hide a newer message.
        Dim t As New Threading.Thread(AddressOf HideToast)
        t.Start(ctrl)

    End Sub

    <Extension()> Private Sub HideToast(ByVal ctrl As Control)
        System.Threading.Thread.Sleep(3000)
        ctrl.Text = ""
        ctrl.Visible = False
    End Sub

    <Extension()> Public Function ToASCII(ByVal value As String) As String
        ' Character codes are joined with no separator. "AB" gives "6566", so different strings
        ' can give the same result.
        Return String.Join("", value.Select(Function(x) Convert.ToInt32(x)))
    End Function

    <Extension()> Public Sub Merge(Of Tkey, TValue)(ByRef item1 As Dictionary(Of Tkey, TValue), ByVal item2 As Dictionary(Of Tkey, TValue))

        ' Keys from item2 overwrite those already in item1.
        For Each item In item2
            item1(item.Key) = item.Value
        Next

    End Sub

    <Extension()> Public Sub RemoveCurrentRow(ByVal dg As DataGridView)

        If dg.CurrentRow Is Nothing Then Exit Sub
        dg.Rows.Remove(dg.CurrentRow)
        dg.Update()

    End Sub

    ''' <summary>
    ''' Divide um texto enorme por vários itens de uma lista de textos. Mantêm, caso possível, o input como sendo palavras completas.
    ''' </summary>
    ''' <param name="text">O texto a dividir</param>
    ''' <param name="charsCountLimitForEachItem">O numero máximo de caracteres por item</param>
    ''' <returns>A lista de itens de texto</returns>
    <Extension>
    Public Function MidToList(ByVal text As String, ByVal charsCountLimitForEachItem As Integer) As List(Of String)

        Dim strLen As Integer = text.Length

        'Não existe a necessidade de fazer todas as verificações, se apenas é necessário um intem na lista, então devolve logo isso
        If strLen <= charsCountLimitForEachItem Then Return New String() {text}.ToList

        ' Number of pieces returned, always equal to the number of loop passes. For example, 250
        ' chars with a limit of 100 give Ceiling(2.5) = 3 pieces, at i = 0, 100 and 200.
        Dim maxItensCount As Double = System.Math.Ceiling(strLen / charsCountLimitForEachItem)
        Dim lastIndex As Integer = 0

        Dim list As New List(Of String)

        For i = 0 To (strLen - 1) Step charsCountLimitForEachItem

            Dim item As String = text.TryMid(lastIndex + 1, charsCountLimitForEachItem)
            ' idx counts from the start of the current window, not of the whole text. It is 0 when
            ' the window holds no '!', '?' or '.'. The window is cut there only when the rest of the
            ' text still fits in the pieces left.
            Dim idx As Integer = (item.LastIndexOfAny(New Char() {"!"c, "?"c, "."c}) + 1)

            If idx > 0 AndAlso strLen - lastIndex - idx <= (maxItensCount - list.Count - 1) * charsCountLimitForEachItem AndAlso (list.Count + 1 < maxItensCount) Then

                'Então consegui-se isolar mais uma palavra, vamos fazer com isso
                list.Add(text.TryMid(lastIndex + 1, idx))
                lastIndex += idx

            Else

                'Então não foi possivel
                list.Add(item)
                lastIndex += charsCountLimitForEachItem

            End If

        Next

        Return list

    End Function

    <Extension()> Public Sub ApplyStyle(ByRef lv As ListView)

        For Each item As ListViewItem In lv.Items

            ' Change the row's background color depending on a parity of its Index.

            Dim newColor As Color = If(item.Index Mod 2 = 0, _
                                        Color.White, _
                                        Color.FromArgb(240, 240, 240))

            item.BackColor = newColor
            item.ForeColor = Color.DimGray
            item.Font = New Font(lv.Font, FontStyle.Regular)

        Next

    End Sub

    <Extension()> Public Function WithIndex(Of T)(ByVal values As IEnumerable(Of T)) As List(Of Tuple(Of Integer, T))

        Dim result As New List(Of Tuple(Of Integer, T))

        Dim index As Integer = 0
        For Each item In values
            ' Indexes start at 0.
            result.Add(Tuple.Create(index, item))
            index += 1
        Next

        Return result

    End Function

    <Extension()> Public Sub TrySetAutoDropDownWidth(ByVal cmb As ComboBox)

        Dim dt As DataTable = TryCast(cmb.DataSource, DataTable)
        ' Only DataTable and DataView sources are measured. Any other source leaves the drop-down
        ' width unchanged.
        If dt Is Nothing Then
            Dim dv As DataView = TryCast(cmb.DataSource, DataView)
            If dv IsNot Nothing Then dt = dv.ToTable
        End If

        If dt Is Nothing Then Exit Sub

        Dim maxlenght As Integer = 0
        For Each r As DataRow In dt.Rows
            Dim value As String = r(cmb.DisplayMember).ToString.Trim
            If value.Length > maxlenght Then maxlenght = value.Length
            If maxlenght >= 170 Then Exit For
        Next

        ' Estimates 6 px per character and caps the width at 1000 px. The scan stops at 170
        ' characters, which already gives 1020 px, above the cap. A longest entry of 40 chars
        ' gives 240 px.
        Dim width As Integer = maxlenght * 6
        If width > 1000 Then width = 1000

        'Se o drop width não for maior que a width do combo, então não definem isso
        If width <= cmb.Width Then
            cmb.DropDownWidth = cmb.Width
        Else
            'A width é limitada a 1000
            cmb.DropDownWidth = width
        End If

    End Sub

    <Extension()> Public Sub SetFormatText(ByVal ctrl As Control, ByVal ParamArray args As String())
        ctrl.Text = ctrl.Text.FormatWith(CType(args, Object()))
    End Sub

    <Extension()> Public Sub SetFormatText(ByVal ctrl As DataGridViewColumn, ByVal ParamArray args As String())
        ctrl.HeaderText = ctrl.HeaderText.FormatWith(CType(args, Object()))
    End Sub

    <Extension()> Public Function ExtractProps(Of T)(ByVal obj As T) As Dictionary(Of String, PropertyInfo)
        Return obj.GetType.GetProperties.ToDictionary(Function(p) p.Name, Function(p) p)
    End Function

    ''' <summary>
    ''' Check if a combobox has any item
    ''' </summary>
    ''' <param name="objCol">The datasource collection</param>
    ''' <returns>True if there are any item, false if not</returns>
    <Extension()> Public Function Any(ByVal objCol As ComboBox.ObjectCollection) As Boolean

        Try
            ' An empty collection throws here and is caught, giving False. A Nothing first item
            ' also gives False.
            Return objCol.Item(0) IsNot Nothing
        Catch
            Return False
        End Try

    End Function

    <Extension()> Public Sub ToolTipText(ByRef row As DataGridViewRow, ByVal text As String)

        For Each cell As DataGridViewCell In row.Cells
            cell.ToolTipText = text
        Next

    End Sub

    <Extension()> Public Sub HideAll(ByRef tc As TabControl)

        For Each page As TabPage In tc.TabPages
            page.Hide()
        Next
        tc.Update()

    End Sub

    <Extension()> Public Sub ForceApplyCustomTemplate(ByVal control As Control, Optional ByVal ApplyToChildControls As Boolean = True)

        For Each ctrl As Control In control.Controls

            ' Children are styled before the control itself.
            If ctrl.HasChildren AndAlso ApplyToChildControls Then ForceApplyCustomTemplate(ctrl, True)
            If ctrl.CustomTemplate.Trim() <> "" Then InovarMais.Core.Web.Style.Styler.ForceApply(ctrl)

        Next

        If control.CustomTemplate <> "" Then InovarMais.Core.Web.Style.Styler.ForceApply(control)

    End Sub

    <Extension()> Public Function ToNullableDate(ByVal source As String) As Date?
        ToNullableDate = New Date?
        Dim parsed As Date
        ' Parsing uses the current culture. Unparsable text or Nothing gives no value.
        If Date.TryParse(source, parsed) Then ToNullableDate = parsed
    End Function

    ''' <summary>
    ''' Devolve o controlo de um determinado tipo T embebido num listview numa zona (linha, coluna) do listview
    ''' </summary>
    ''' <param name="lv">ListView</param>
    ''' <param name="rowIndex">Linha do item a devolver</param>
    ''' <param name="columnIndex">Coluna do item a devolver</param>
    ''' <returns>Controlo do tipo T ou vazio caso não exista</returns>
    <Extension()> Public Function GetControlAt(Of T As Control)(ByVal lv As ListView, ByVal rowIndex As Integer, ByVal columnIndex As Integer) As T

        ' An index outside the items or columns returns Nothing.
        If Not rowIndex.IsBetween(0, lv.Items.Count - 1) OrElse Not columnIndex.IsBetween(0, lv.Columns.Count - 1) Then Return Nothing

        Dim item As ListViewItem = lv.Items(rowIndex)
        Dim subitem As ListViewItem.ListViewSubItem = item.SubItems(columnIndex)
        ' The cell must hold a ListViewSubControlItem, or this cast throws.
        Dim lisViewSubControlItem As ListViewItem.ListViewSubControlItem = DirectCast(subitem, ListViewItem.ListViewSubControlItem)

        Return TryCast(lisViewSubControlItem.Control, T)


    End Function


    ''' <summary>
    ''' Extract NAME of the SCHOOL of the NAME of the MUNICIPALITY of that SCHOOL
    ''' </summary>
    ''' <param name="nomeEscola">SCHOOL NAME</param>
    ''' <param name="nomeMunicipio">MUNICIPALITY of the SCHOOL's NAME </param>
    ''' <returns>SCHOOL NAME without the name of the Municipality</returns>
    <Extension()>
    Public Function ReduzNomeEscolaMunicipio(ByVal nomeEscola As String, ByVal nomeMunicipio As String) As String

        ' Both capitalisations of the kindergarten prefix are handled, since StartsWith is
        ' case-sensitive.
        If nomeEscola.StartsWith("Jardim de infância") Then
            nomeEscola = nomeEscola.Replace("Jardim de infância", "JI")
        End If

        If nomeEscola.StartsWith("Jardim de Infância") Then
            nomeEscola = nomeEscola.Replace("Jardim de Infância", "JI")
        End If

        ' The integrated-school prefix is checked before the shorter "Escola Básica" prefix, so it
        ' becomes "EBI" and not "EB Integrada". Replace changes every occurrence, not only the
        ' prefix.
        If nomeEscola.StartsWith("Escola Básica Integrada") Then
            nomeEscola = nomeEscola.Replace("Escola Básica Integrada", "EBI")
        End If

        If nomeEscola.StartsWith("Escola Básica") Then
            nomeEscola = nomeEscola.Replace("Escola Básica", "EB")
        End If

        If nomeEscola.StartsWith("Escola Secundária") Then
            nomeEscola = nomeEscola.Replace("Escola Secundária", "ES")
        End If

        ' The municipality suffix is removed only when it follows ", ". For example, "Escola
        ' Básica Integrada da Vila, Norte" with municipality "Norte" gives "EBI da Vila".
        If nomeEscola.EndsWith(", " & nomeMunicipio) Then
            nomeEscola = nomeEscola.Replace(", " & nomeMunicipio, "")
        End If

        Return nomeEscola

    End Function

    ''' <summary>
    ''' Reduz o NOME do CURSO, retirando os prefixos e sufixos "Ensino"
    ''' </summary>
    ''' <param name="nomeCurso">Course NAME</param>
    ''' <returns>Course NAME without the "Ensino" prefixes and suffix</returns>
    <Extension()>
    Public Function ReduzNomeCursoMunicipio(ByVal nomeCurso As String) As String

        ' The longer "Ensino Secundário, " prefix is tried first. "Ensino Secundário, Ciências"
        ' gives "Ciências".
        If nomeCurso.StartsWith("Ensino Secundário, ") Then
            nomeCurso = nomeCurso.Replace("Ensino Secundário, ", "")
        End If

        ' Only the leading "Ensino " is removed. "Ensino Recorrente do Ensino Básico" becomes
        ' "Recorrente do Ensino Básico", and the suffix check below then gives "Recorrente".
        If nomeCurso.StartsWith("Ensino ") Then
            nomeCurso = nomeCurso.Substring("Ensino ".Length)
        End If

        If nomeCurso.EndsWith(" do Ensino Básico") Then
            nomeCurso = nomeCurso.Replace(" do Ensino Básico", "")
        End If

        Return nomeCurso

    End Function

    ''' <summary>
    ''' True when the agrupamento is one of those the central manages (SharedFunctions.ListaAgrupamentos).
    ''' </summary>
    Public Function EscolaCentral(ByVal codigoAgrupamento As Integer) As Boolean
        Return SharedFunctions.ListaAgrupamentos().Contains(codigoAgrupamento)
    End Function
#End Region

End Module
