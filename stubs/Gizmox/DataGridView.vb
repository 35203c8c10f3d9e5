' Stand-in for the Visual WebGUI framework (Gizmox.WebGUI.Forms): DataGridView, its columns, rows,
' cell style and cell event arguments.
' The designers add columns as `New Gizmox.WebGUI.Forms.DataGridViewColumn() {...}`, so the four
' column kinds derive from this namespace's DataGridViewColumn and get their cells from the Windows
' Forms cell of their kind. Rows and cell-click arguments that the grid itself creates are made of
' this namespace's types, because the files name them so.
Imports System.Drawing
Imports SWF = System.Windows.Forms

Namespace Gizmox.WebGUI.Forms

    Public Class DataGridView
        Inherits SWF.DataGridView
        Implements ICustomTemplate

        Public Sub New()
            RowTemplate = New DataGridViewRow()
        End Sub

        Public Property CustomTemplate As String = "" Implements ICustomTemplate.CustomTemplate
        Public Property AllowDrag As Boolean

        ' Visual WebGUI can page the rows; a Windows Forms grid shows them all and scrolls.
        Public Property UseInternalPaging As Boolean
        Public Property ItemsPerPage As Integer = 20
        Public Property CurrentPage As Integer = 1

        ''' <summary>Updates the grid; with redraw it is repainted whole.</summary>
        Public Overloads Sub Update(redraw As Boolean)
            If redraw Then Refresh() Else Update()
        End Sub

        ''' <summary>Visual WebGUI selects rows when told FullColumnSelect (Windows Forms refuses it with sortable columns).</summary>
        Public Shadows Property SelectionMode As SWF.DataGridViewSelectionMode
            Get
                Return MyBase.SelectionMode
            End Get
            Set(value As SWF.DataGridViewSelectionMode)
                If value = SWF.DataGridViewSelectionMode.FullColumnSelect Then value = SWF.DataGridViewSelectionMode.FullRowSelect
                MyBase.SelectionMode = value
            End Set
        End Property

        ' Clicks on the header row do not reach the cell-click handlers, as in Visual WebGUI.
        Protected Overrides Sub OnCellClick(e As SWF.DataGridViewCellEventArgs)
            If e.RowIndex < 0 Then Return
            MyBase.OnCellClick(New DataGridViewCellEventArgs(e.ColumnIndex, e.RowIndex))
        End Sub

        Protected Overrides Sub OnCellDoubleClick(e As SWF.DataGridViewCellEventArgs)
            If e.RowIndex < 0 Then Return
            MyBase.OnCellDoubleClick(New DataGridViewCellEventArgs(e.ColumnIndex, e.RowIndex))
        End Sub

        ' A ticked check box counts at once, as in Visual WebGUI (not only when the cell is left).
        Protected Overrides Sub OnCellContentClick(e As SWF.DataGridViewCellEventArgs)
            MyBase.OnCellContentClick(e)
            If IsCurrentCellInEditMode AndAlso TypeOf CurrentCell Is SWF.DataGridViewCheckBoxCell Then EndEdit()
        End Sub
    End Class

    Public Class DataGridViewCellEventArgs
        Inherits SWF.DataGridViewCellEventArgs

        Public Sub New(columnIndex As Integer, rowIndex As Integer)
            MyBase.New(columnIndex, rowIndex)
        End Sub
    End Class

    Public Class DataGridViewRow
        Inherits SWF.DataGridViewRow

        ' Every row the grid makes from its template has a style of its own, so colouring one row leaves the others
        ' as they are (Mono's Windows Forms hands the template's style object itself to each row it clones).
        Public Overrides Function Clone() As Object
            Dim linha = CType(MyBase.Clone(), SWF.DataGridViewRow)
            If HasDefaultCellStyle Then linha.DefaultCellStyle = New SWF.DataGridViewCellStyle(DefaultCellStyle)
            Return linha
        End Function
    End Class

    Public Class DataGridViewCellStyle
        Inherits SWF.DataGridViewCellStyle
    End Class

    Public Class DataGridViewColumn
        Inherits SWF.DataGridViewColumn

        Protected Sub New(cellTemplate As SWF.DataGridViewCell)
            MyBase.New(cellTemplate)
        End Sub
    End Class

    Public Class DataGridViewTextBoxColumn
        Inherits DataGridViewColumn

        Public Sub New()
            MyBase.New(New SWF.DataGridViewTextBoxCell())
            SortMode = SWF.DataGridViewColumnSortMode.Automatic
        End Sub
    End Class

    Public Class DataGridViewCheckBoxColumn
        Inherits DataGridViewColumn

        Public Sub New()
            MyBase.New(New SWF.DataGridViewCheckBoxCell())
            DefaultCellStyle.Alignment = SWF.DataGridViewContentAlignment.MiddleCenter
        End Sub
    End Class

    Public Class DataGridViewImageColumn
        Inherits DataGridViewColumn

        Public Sub New()
            MyBase.New(New SWF.DataGridViewImageCell())
            DefaultCellStyle.Alignment = SWF.DataGridViewContentAlignment.MiddleCenter
        End Sub
    End Class

    Public Class DataGridViewLinkColumn
        Inherits DataGridViewColumn

        Public Sub New()
            MyBase.New(New SWF.DataGridViewLinkCell())
        End Sub

        ''' <summary>True would follow Url in the browser; False (the only value used) raises the grid's CellClick.</summary>
        Public Property ClientMode As Boolean
        Public Property Url As String = ""

        Private ReadOnly Property Celula As SWF.DataGridViewLinkCell
            Get
                Return DirectCast(CellTemplate, SWF.DataGridViewLinkCell)
            End Get
        End Property

        ' The link colours and visited tracking go to the cells of the rows added later; an empty
        ' colour keeps the default one, as in Visual WebGUI.
        Public Property LinkColor As Color
            Get
                Return Celula.LinkColor
            End Get
            Set(value As Color)
                If Not value.IsEmpty Then Celula.LinkColor = value
            End Set
        End Property

        Public Property ActiveLinkColor As Color
            Get
                Return Celula.ActiveLinkColor
            End Get
            Set(value As Color)
                If Not value.IsEmpty Then Celula.ActiveLinkColor = value
            End Set
        End Property

        Public Property VisitedLinkColor As Color
            Get
                Return Celula.VisitedLinkColor
            End Get
            Set(value As Color)
                If Not value.IsEmpty Then Celula.VisitedLinkColor = value
            End Set
        End Property

        Public Property TrackVisitedState As Boolean
            Get
                Return Celula.TrackVisitedState
            End Get
            Set(value As Boolean)
                Celula.TrackVisitedState = value
            End Set
        End Property
    End Class

End Namespace
