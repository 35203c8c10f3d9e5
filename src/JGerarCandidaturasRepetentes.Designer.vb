<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JGerarCandidaturasRepetentes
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
        Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.DG = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtNome = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgProcesso = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtDocIdent = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtRepetente = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtAno = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.ckbSelect = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.btnGuardar = New Gizmox.WebGUI.Forms.Button()
        Me.txtFiltro = New Gizmox.WebGUI.Forms.TextBox()
        Me.btnLimpar = New Gizmox.WebGUI.Forms.Button()
        Me.btnFiltro = New Gizmox.WebGUI.Forms.Button()
        Me.ckbAll = New Gizmox.WebGUI.Forms.CheckBox()
        Me.Label16 = New Gizmox.WebGUI.Forms.Label()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DG
        '
        Me.DG.AllowDrag = False
        Me.DG.AllowUserToAddRows = False
        Me.DG.AllowUserToDeleteRows = False
        Me.DG.AllowUserToResizeRows = False
        Me.DG.Anchor = CType((((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.DG.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtNome, Me.dgProcesso, Me.dgtDocIdent, Me.dgtRepetente, Me.dgtAno, Me.ckbSelect})
        Me.DG.CustomTemplate = "TemporarioNovoStyle"
        Me.DG.Location = New System.Drawing.Point(9, 42)
        Me.DG.Name = "DG"
        Me.DG.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DG.SelectionMode = Gizmox.WebGUI.Forms.DataGridViewSelectionMode.FullColumnSelect
        Me.DG.Size = New System.Drawing.Size(883, 248)
        Me.DG.TabIndex = 1
        Me.DG.UseInternalPaging = False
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
        DataGridViewCellStyle1.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgProcesso.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgProcesso.HeaderText = "Processo"
        Me.dgProcesso.Name = "dgProcesso"
        Me.dgProcesso.ReadOnly = True
        Me.dgProcesso.Width = 80
        '
        'dgtDocIdent
        '
        Me.dgtDocIdent.HeaderText = "NIF"
        Me.dgtDocIdent.Name = "dgtDocIdent"
        Me.dgtDocIdent.ReadOnly = True
        Me.dgtDocIdent.Width = 80
        '
        'dgtRepetente
        '
        DataGridViewCellStyle2.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtRepetente.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgtRepetente.HeaderText = "Repetente"
        Me.dgtRepetente.Name = "dgtRepetente"
        Me.dgtRepetente.Width = 70
        '
        'dgtAno
        '
        Me.dgtAno.HeaderText = "Ano da candidatura"
        Me.dgtAno.Name = "dgtAno"
        Me.dgtAno.ReadOnly = True
        Me.dgtAno.Width = 150
        '
        'ckbSelect
        '
        Me.ckbSelect.HeaderText = " "
        Me.ckbSelect.Name = "ckbSelect"
        Me.ckbSelect.Width = 30
        '
        'btnGuardar
        '
        Me.btnGuardar.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnGuardar.CustomTemplate = "BTFlatFundoVermelho"
        Me.btnGuardar.Location = New System.Drawing.Point(725, 299)
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(167, 23)
        Me.btnGuardar.TabIndex = 35
        Me.btnGuardar.Text = "Criar candidaturas"
        '
        'txtFiltro
        '
        Me.txtFiltro.AllowDrag = False
        Me.txtFiltro.CustomTemplate = "TemporarioTextBox"
        Me.txtFiltro.Location = New System.Drawing.Point(8, 12)
        Me.txtFiltro.Name = "txtFiltro"
        Me.txtFiltro.Size = New System.Drawing.Size(473, 20)
        Me.txtFiltro.TabIndex = 3
        Me.txtFiltro.Text = "Procurar por nome, processo ou NIF (se vários itens, separar por espaço)"
        '
        'btnLimpar
        '
        Me.btnLimpar.BackColor = System.Drawing.Color.White
        Me.btnLimpar.CustomTemplate = "BtLimpar"
        Me.btnLimpar.ForeColor = System.Drawing.Color.Blue
        Me.btnLimpar.Location = New System.Drawing.Point(509, 9)
        Me.btnLimpar.Name = "btnLimpar"
        Me.btnLimpar.Size = New System.Drawing.Size(25, 25)
        Me.btnLimpar.TabIndex = 5
        Me.btnLimpar.Text = "Limpar"
        '
        'btnFiltro
        '
        Me.btnFiltro.BackColor = System.Drawing.Color.White
        Me.btnFiltro.CustomTemplate = "btPesquisar"
        Me.btnFiltro.ForeColor = System.Drawing.Color.Blue
        Me.btnFiltro.Location = New System.Drawing.Point(484, 9)
        Me.btnFiltro.Name = "btnFiltro"
        Me.btnFiltro.Size = New System.Drawing.Size(25, 25)
        Me.btnFiltro.TabIndex = 5
        Me.btnFiltro.Text = "Filtrar"
        '
        'ckbAll
        '
        Me.ckbAll.Location = New System.Drawing.Point(552, 6)
        Me.ckbAll.Name = "ckbAll"
        Me.ckbAll.Size = New System.Drawing.Size(340, 33)
        Me.ckbAll.TabIndex = 36
        Me.ckbAll.Text = "Marcar/desmarcar todos os alunos"
        '
        'Label16
        '
        Me.Label16.ForeColor = System.Drawing.Color.Maroon
        Me.Label16.Location = New System.Drawing.Point(9, 293)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(704, 33)
        Me.Label16.TabIndex = 33
        Me.Label16.Text = "Apenas alunos com averbamento preenchido serão apresentados nesta janela. Garanta" & _
    " que os averbamentos estão devidamente calculados antes de gerar a candidatura."
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'JGerarCandidaturasRepetentes
        '
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.ckbAll)
        Me.Controls.Add(Me.btnFiltro)
        Me.Controls.Add(Me.btnLimpar)
        Me.Controls.Add(Me.txtFiltro)
        Me.Controls.Add(Me.btnGuardar)
        Me.Controls.Add(Me.DG)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(901, 331)
        Me.Text = "Criar candidaturas de continuação"
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DG As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtNome As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgProcesso As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtDocIdent As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtAno As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ckbSelect As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents btnGuardar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents txtFiltro As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents btnLimpar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents btnFiltro As Gizmox.WebGUI.Forms.Button
    Friend WithEvents dgtRepetente As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ckbAll As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents Label16 As Gizmox.WebGUI.Forms.Label
End Class
