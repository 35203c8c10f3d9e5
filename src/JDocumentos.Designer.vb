<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JDocumentos
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DG = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtNivel = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtPdf = New Gizmox.WebGUI.Forms.DataGridViewImageColumn()
        Me.dgtExcel = New Gizmox.WebGUI.Forms.DataGridViewImageColumn()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DG
        '
        Me.DG.AllowDrag = false
        Me.DG.AllowUserToAddRows = false
        Me.DG.AllowUserToDeleteRows = false
        Me.DG.AllowUserToResizeColumns = false
        Me.DG.AllowUserToResizeRows = false
        Me.DG.Anchor = CType((((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right),Gizmox.WebGUI.Forms.AnchorStyles)
        Me.DG.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtNivel, Me.dgtPdf, Me.dgtExcel})
        Me.DG.CustomTemplate = "TemporarioNovoStyle"
        Me.DG.Location = New System.Drawing.Point(9, 8)
        Me.DG.Name = "DG"
        Me.DG.ReadOnly = true
        Me.DG.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DG.SelectionMode = Gizmox.WebGUI.Forms.DataGridViewSelectionMode.FullColumnSelect
        Me.DG.Size = New System.Drawing.Size(388, 140)
        Me.DG.TabIndex = 0
        '
        'dgtNivel
        '
        Me.dgtNivel.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgtNivel.HeaderText = "Ano"
        Me.dgtNivel.Name = "dgtNivel"
        Me.dgtNivel.ReadOnly = true
        '
        'dgtPdf
        '
        Me.dgtPdf.HeaderText = " "
        Me.dgtPdf.Name = "dgtPdf"
        Me.dgtPdf.ReadOnly = true
        Me.dgtPdf.Width = 30
        '
        'dgtExcel
        '
        Me.dgtExcel.HeaderText = " "
        Me.dgtExcel.Name = "dgtExcel"
        Me.dgtExcel.ReadOnly = true
        Me.dgtExcel.Width = 30
        '
        'JDocumentos
        '
        Me.Controls.Add(Me.DG)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(406, 157)
        Me.Text = "Ficheiros de colocados"
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents DG As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtNivel As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtPdf As Gizmox.WebGUI.Forms.DataGridViewImageColumn
    Friend WithEvents dgtExcel As Gizmox.WebGUI.Forms.DataGridViewImageColumn
End Class
