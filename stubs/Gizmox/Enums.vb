' Stand-in for the Visual WebGUI framework (Gizmox.WebGUI.Forms): its enumerations.
' Enumerations cannot be inherited, so each one is declared again with the values of its
' System.Windows.Forms namesake; with Option Strict Off the callers' values convert to the
' Windows Forms type when they are assigned to a Windows Forms property.
Imports SWF = System.Windows.Forms

Namespace Gizmox.WebGUI.Forms

    <Flags>
    Public Enum AnchorStyles
        None = SWF.AnchorStyles.None
        Top = SWF.AnchorStyles.Top
        Bottom = SWF.AnchorStyles.Bottom
        Left = SWF.AnchorStyles.Left
        Right = SWF.AnchorStyles.Right
    End Enum

    Public Enum BorderStyle
        None = SWF.BorderStyle.None
        FixedSingle = SWF.BorderStyle.FixedSingle
        ' Visual WebGUI's plain line border: a single line in Windows Forms.
        Solid = SWF.BorderStyle.FixedSingle
    End Enum

    Public Enum CheckState
        Checked = SWF.CheckState.Checked
    End Enum

    Public Enum ComboBoxStyle
        DropDownList = SWF.ComboBoxStyle.DropDownList
    End Enum

    Public Enum DataGridViewAutoSizeColumnMode
        NotSet = SWF.DataGridViewAutoSizeColumnMode.NotSet
        None = SWF.DataGridViewAutoSizeColumnMode.None
        Fill = SWF.DataGridViewAutoSizeColumnMode.Fill
    End Enum

    Public Enum DataGridViewAutoSizeRowsMode
        AllCells = SWF.DataGridViewAutoSizeRowsMode.AllCells
    End Enum

    Public Enum DataGridViewColumnHeadersHeightSizeMode
        AutoSize = SWF.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    End Enum

    Public Enum DataGridViewColumnSortMode
        NotSortable = SWF.DataGridViewColumnSortMode.NotSortable
        Automatic = SWF.DataGridViewColumnSortMode.Automatic
    End Enum

    Public Enum DataGridViewContentAlignment
        MiddleLeft = SWF.DataGridViewContentAlignment.MiddleLeft
        MiddleCenter = SWF.DataGridViewContentAlignment.MiddleCenter
    End Enum

    Public Enum DataGridViewSelectionMode
        FullRowSelect = SWF.DataGridViewSelectionMode.FullRowSelect
        FullColumnSelect = SWF.DataGridViewSelectionMode.FullColumnSelect
    End Enum

    Public Enum DataGridViewTriState
        [True] = SWF.DataGridViewTriState.True
        [False] = SWF.DataGridViewTriState.False
    End Enum

    Public Enum DockStyle
        Top = SWF.DockStyle.Top
        Bottom = SWF.DockStyle.Bottom
        Right = SWF.DockStyle.Right
        Fill = SWF.DockStyle.Fill
    End Enum

    Public Enum FlatStyle
        Flat = SWF.FlatStyle.Flat
    End Enum

    Public Enum FormBorderStyle
        FixedDialog = SWF.FormBorderStyle.FixedDialog
        Sizable = SWF.FormBorderStyle.Sizable
        FixedToolWindow = SWF.FormBorderStyle.FixedToolWindow
    End Enum

    Public Enum ImageLayout
        Stretch = SWF.ImageLayout.Stretch
    End Enum

    Public Enum RightToLeft
        No = SWF.RightToLeft.No
    End Enum

    Public Enum ScrollBars
        Vertical = SWF.ScrollBars.Vertical
    End Enum

End Namespace
