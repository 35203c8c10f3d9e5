<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MunicipiosCentralMatriculas
    Inherits InovarMais.Core.Web.UserControlBase

    'UserControl overrides dispose to clean up the component list.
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
        Dim ckbNaoValidadas As Gizmox.WebGUI.Forms.CheckBox
        Dim DataGridViewCellStyle11 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle
        Me.dgMatriculas = New Gizmox.WebGUI.Forms.DataGridView
        Me.dgtPortal = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtNome = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgProcesso = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtDocIdent = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtEscola = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtCurso = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtDiscOpcao = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtApagar = New Gizmox.WebGUI.Forms.DataGridViewImageColumn
        Me.dgtEditar = New Gizmox.WebGUI.Forms.DataGridViewImageColumn
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip
        Me.btExcel = New Gizmox.WebGUI.Forms.Button
        Me.Label6 = New Gizmox.WebGUI.Forms.Label
        Me.btnNovasCandidaturas = New Gizmox.WebGUI.Forms.Button
        Me.lblAviso = New Gizmox.WebGUI.Forms.Label
        Me.cmbFiltros = New Gizmox.WebGUI.Forms.ComboBox
        ckbNaoValidadas = New Gizmox.WebGUI.Forms.CheckBox
        CType(Me.dgMatriculas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ckbNaoValidadas
        '
        ckbNaoValidadas.CustomTemplate = "TemporarioCheckBox"
        ckbNaoValidadas.Location = New System.Drawing.Point(720, 22)
        ckbNaoValidadas.Name = "ckbNaoValidadas"
        ckbNaoValidadas.Size = New System.Drawing.Size(230, 17)
        ckbNaoValidadas.TabIndex = 12
        ckbNaoValidadas.Text = "Mostrar candidaturas não validadas"
        ckbNaoValidadas.Visible = False
        AddHandler ckbNaoValidadas.CheckedChanged, AddressOf Me.ckbNaoValidadas_CheckedChanged
        '
        'dgMatriculas
        '
        Me.dgMatriculas.AllowDrag = False
        Me.dgMatriculas.AllowUserToAddRows = False
        Me.dgMatriculas.AllowUserToDeleteRows = False
        Me.dgMatriculas.AllowUserToResizeRows = False
        Me.dgMatriculas.Anchor = CType((((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
                    Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
                    Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.dgMatriculas.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgMatriculas.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtPortal, Me.dgtNome, Me.dgProcesso, Me.dgtDocIdent, Me.dgtEscola, Me.dgtCurso, Me.dgtDiscOpcao, Me.dgtApagar, Me.dgtEditar})
        Me.dgMatriculas.CustomTemplate = "TemporarioNovoStyle"
        Me.dgMatriculas.Location = New System.Drawing.Point(7, 39)
        Me.dgMatriculas.Name = "dgMatriculas"
        Me.dgMatriculas.ReadOnly = True
        Me.dgMatriculas.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgMatriculas.SelectionMode = Gizmox.WebGUI.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgMatriculas.Size = New System.Drawing.Size(982, 452)
        Me.dgMatriculas.TabIndex = 1
        Me.dgMatriculas.UseInternalPaging = False
        '
        'dgtPortal
        '
        Me.dgtPortal.HeaderText = "ID portal"
        Me.dgtPortal.Name = "dgtPortal"
        Me.dgtPortal.ReadOnly = True
        Me.dgtPortal.Width = 70
        '
        'dgtNome
        '
        Me.dgtNome.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgtNome.HeaderText = "Nome"
        Me.dgtNome.Name = "dgtNome"
        Me.dgtNome.ReadOnly = True
        '
        'dgProcesso
        '
        DataGridViewCellStyle11.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgProcesso.DefaultCellStyle = DataGridViewCellStyle11
        Me.dgProcesso.HeaderText = "Processo"
        Me.dgProcesso.Name = "dgProcesso"
        Me.dgProcesso.ReadOnly = True
        Me.dgProcesso.Width = 60
        '
        'dgtDocIdent
        '
        Me.dgtDocIdent.HeaderText = "N.º ID"
        Me.dgtDocIdent.Name = "dgtDocIdent"
        Me.dgtDocIdent.ReadOnly = True
        Me.dgtDocIdent.Width = 70
        '
        'dgtEscola
        '
        Me.dgtEscola.HeaderText = "1ª Escola do agrupamento"
        Me.dgtEscola.Name = "dgtEscola"
        Me.dgtEscola.ReadOnly = True
        Me.dgtEscola.Width = 185
        '
        'dgtCurso
        '
        Me.dgtCurso.HeaderText = "1º Curso"
        Me.dgtCurso.Name = "dgtCurso"
        Me.dgtCurso.ReadOnly = True
        Me.dgtCurso.Width = 140
        '
        'dgtDiscOpcao
        '
        Me.dgtDiscOpcao.HeaderText = "Disciplina(s) de opção"
        Me.dgtDiscOpcao.Name = "dgtDiscOpcao"
        Me.dgtDiscOpcao.ReadOnly = True
        Me.dgtDiscOpcao.Width = 135
        '
        'dgtApagar
        '
        Me.dgtApagar.HeaderText = " "
        Me.dgtApagar.Name = "dgtApagar"
        Me.dgtApagar.ReadOnly = True
        Me.dgtApagar.Visible = False
        Me.dgtApagar.Width = 20
        '
        'dgtEditar
        '
        Me.dgtEditar.HeaderText = " "
        Me.dgtEditar.Name = "dgtEditar"
        Me.dgtEditar.ReadOnly = True
        Me.dgtEditar.Width = 20
        '
        'btExcel
        '
        Me.btExcel.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btExcel.BackColor = System.Drawing.Color.White
        Me.btExcel.CustomTemplate = "BtExcel_Style"
        Me.btExcel.ForeColor = System.Drawing.Color.Blue
        Me.btExcel.Location = New System.Drawing.Point(964, 9)
        Me.btExcel.Name = "btExcel"
        Me.btExcel.Size = New System.Drawing.Size(25, 25)
        Me.btExcel.TabIndex = 5
        Me.btExcel.Text = "Limpar"
        Me.ToolTip1.SetToolTip(Me.btExcel, "Exportar para excel")
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.CustomTemplate = "TemporarioLegendas"
        Me.Label6.Location = New System.Drawing.Point(6, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(38, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "N.º de candidatos: "
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnNovasCandidaturas
        '
        Me.btnNovasCandidaturas.CustomTemplate = "BTFlatFundoAzulClaro"
        Me.btnNovasCandidaturas.Location = New System.Drawing.Point(436, 10)
        Me.btnNovasCandidaturas.Name = "btnNovasCandidaturas"
        Me.btnNovasCandidaturas.Size = New System.Drawing.Size(274, 23)
        Me.btnNovasCandidaturas.TabIndex = 13
        Me.btnNovasCandidaturas.Text = "Inserir aluno (mudança de curso - secundário)"
        '
        'lblAviso
        '
        Me.lblAviso.ForeColor = System.Drawing.Color.DarkRed
        Me.lblAviso.Location = New System.Drawing.Point(177, 5)
        Me.lblAviso.Name = "lblAviso"
        Me.lblAviso.Size = New System.Drawing.Size(259, 23)
        Me.lblAviso.TabIndex = 8
        Me.lblAviso.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbFiltros
        '
        Me.cmbFiltros.CustomTemplate = "TemporarioComboBox"
        Me.cmbFiltros.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbFiltros.FormattingEnabled = True
        Me.cmbFiltros.Location = New System.Drawing.Point(720, 7)
        Me.cmbFiltros.Name = "cmbFiltros"
        Me.cmbFiltros.Size = New System.Drawing.Size(230, 21)
        Me.cmbFiltros.TabIndex = 14
        '
        'MunicipiosCentralMatriculas
        '
        Me.Controls.Add(Me.cmbFiltros)
        Me.Controls.Add(Me.lblAviso)
        Me.Controls.Add(Me.btnNovasCandidaturas)
        Me.Controls.Add(ckbNaoValidadas)
        Me.Controls.Add(Me.dgMatriculas)
        Me.Controls.Add(Me.btExcel)
        Me.Controls.Add(Me.Label6)
        Me.CustomStyle = "PopUpMove"
        Me.CustomTemplate = "PopUpMove"
        Me.Size = New System.Drawing.Size(1000, 500)
        CType(Me.dgMatriculas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgMatriculas As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtNome As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgProcesso As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtDocIdent As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtEscola As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtCurso As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtDiscOpcao As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents dgtApagar As Gizmox.WebGUI.Forms.DataGridViewImageColumn
    Friend WithEvents Label6 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents btExcel As Gizmox.WebGUI.Forms.Button
    Friend WithEvents btnNovasCandidaturas As Gizmox.WebGUI.Forms.Button
    Friend WithEvents dgtEditar As Gizmox.WebGUI.Forms.DataGridViewImageColumn
    Friend WithEvents lblAviso As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cmbFiltros As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents dgtPortal As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn

End Class
