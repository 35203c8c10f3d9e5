<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JPesquisaIrmaos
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JPesquisaIrmaos))
        Me.Label7 = New Gizmox.WebGUI.Forms.Label()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.txtAluno = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label2 = New Gizmox.WebGUI.Forms.Label()
        Me.Label3 = New Gizmox.WebGUI.Forms.Label()
        Me.txtEE = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label4 = New Gizmox.WebGUI.Forms.Label()
        Me.Label5 = New Gizmox.WebGUI.Forms.Label()
        Me.txtEscola = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label6 = New Gizmox.WebGUI.Forms.Label()
        Me.Label8 = New Gizmox.WebGUI.Forms.Label()
        Me.txtIDAluno = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label9 = New Gizmox.WebGUI.Forms.Label()
        Me.Label10 = New Gizmox.WebGUI.Forms.Label()
        Me.txtProcesso = New Gizmox.WebGUI.Forms.TextBox()
        Me.DG = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtSelect = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.dgtProcesso = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtNome = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtTurma = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtInfo = New Gizmox.WebGUI.Forms.DataGridViewImageColumn()
        Me.btAdd = New Gizmox.WebGUI.Forms.Button()
        Me.btnAreaInfluencia = New Gizmox.WebGUI.Forms.Button()
        Me.TextBox5 = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label11 = New Gizmox.WebGUI.Forms.Label()
        Me.Label12 = New Gizmox.WebGUI.Forms.Label()
        Me.txtIDEE = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label13 = New Gizmox.WebGUI.Forms.Label()
        Me.Label14 = New Gizmox.WebGUI.Forms.Label()
        Me.txtPai = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label15 = New Gizmox.WebGUI.Forms.Label()
        Me.Label16 = New Gizmox.WebGUI.Forms.Label()
        Me.txtMae = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label17 = New Gizmox.WebGUI.Forms.Label()
        Me.Label18 = New Gizmox.WebGUI.Forms.Label()
        Me.Panel1 = New Gizmox.WebGUI.Forms.Panel()
        Me.Label19 = New Gizmox.WebGUI.Forms.Label()
        Me.Label1.SuspendLayout()
        Me.Label3.SuspendLayout()
        Me.Label5.SuspendLayout()
        Me.Label8.SuspendLayout()
        Me.Label10.SuspendLayout()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Label12.SuspendLayout()
        Me.Label14.SuspendLayout()
        Me.Label16.SuspendLayout()
        Me.Label18.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(778, 91)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 23)
        Me.Label7.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Controls.Add(Me.Label7)
        Me.Label1.CustomTemplate = "TemporarioLegendas"
        Me.Label1.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 26)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Aluno"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAluno
        '
        Me.txtAluno.AllowDrag = False
        Me.txtAluno.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.txtAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtAluno.Enabled = False
        Me.txtAluno.Location = New System.Drawing.Point(77, 99)
        Me.txtAluno.Name = "txtAluno"
        Me.txtAluno.Size = New System.Drawing.Size(452, 20)
        Me.txtAluno.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(778, 91)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 23)
        Me.Label2.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Controls.Add(Me.Label2)
        Me.Label3.CustomTemplate = "TemporarioLegendas"
        Me.Label3.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label3.Location = New System.Drawing.Point(0, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(62, 26)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "EE"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEE
        '
        Me.txtEE.AllowDrag = False
        Me.txtEE.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.txtEE.CustomTemplate = "TemporarioTextBox"
        Me.txtEE.Enabled = False
        Me.txtEE.Location = New System.Drawing.Point(77, 125)
        Me.txtEE.Name = "txtEE"
        Me.txtEE.Size = New System.Drawing.Size(452, 20)
        Me.txtEE.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(778, 91)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 23)
        Me.Label4.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Controls.Add(Me.Label4)
        Me.Label5.CustomTemplate = "TemporarioLegendas"
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label5.Location = New System.Drawing.Point(31, 207)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(50, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Escola"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEscola
        '
        Me.txtEscola.AllowDrag = False
        Me.txtEscola.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.txtEscola.CustomTemplate = "TemporarioTextBox"
        Me.txtEscola.Enabled = False
        Me.txtEscola.Location = New System.Drawing.Point(77, 203)
        Me.txtEscola.Name = "txtEscola"
        Me.txtEscola.Size = New System.Drawing.Size(452, 20)
        Me.txtEscola.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(778, 91)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 23)
        Me.Label6.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Controls.Add(Me.Label6)
        Me.Label8.CustomTemplate = "TemporarioLegendas"
        Me.Label8.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label8.Location = New System.Drawing.Point(538, 103)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(50, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "NIF/Cód. interno"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIDAluno
        '
        Me.txtIDAluno.AllowDrag = False
        Me.txtIDAluno.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.txtIDAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtIDAluno.Enabled = False
        Me.txtIDAluno.Location = New System.Drawing.Point(635, 99)
        Me.txtIDAluno.Name = "txtIDAluno"
        Me.txtIDAluno.Size = New System.Drawing.Size(118, 20)
        Me.txtIDAluno.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(778, 91)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(100, 23)
        Me.Label9.TabIndex = 0
        '
        'Label10
        '
        Me.Label10.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.Label10.AutoSize = True
        Me.Label10.Controls.Add(Me.Label9)
        Me.Label10.CustomTemplate = "TemporarioLegendas"
        Me.Label10.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label10.Location = New System.Drawing.Point(18, 238)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(50, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Processo"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtProcesso
        '
        Me.txtProcesso.AllowDrag = False
        Me.txtProcesso.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.txtProcesso.CustomTemplate = "TemporarioTextBox"
        Me.txtProcesso.Location = New System.Drawing.Point(77, 234)
        Me.txtProcesso.Name = "txtProcesso"
        Me.txtProcesso.Size = New System.Drawing.Size(118, 20)
        Me.txtProcesso.TabIndex = 1
        '
        'DG
        '
        Me.DG.AllowDrag = False
        Me.DG.AllowUserToAddRows = False
        Me.DG.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.DG.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtSelect, Me.dgtProcesso, Me.dgtNome, Me.dgtTurma, Me.dgtInfo})
        Me.DG.CustomTemplate = "TemporarioNovoStyle"
        Me.DG.Location = New System.Drawing.Point(9, 262)
        Me.DG.Name = "DG"
        Me.DG.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DG.Size = New System.Drawing.Size(745, 180)
        Me.DG.TabIndex = 2
        '
        'dgtSelect
        '
        Me.dgtSelect.HeaderText = " "
        Me.dgtSelect.Name = "dgtSelect"
        Me.dgtSelect.Width = 30
        '
        'dgtProcesso
        '
        DataGridViewCellStyle1.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtProcesso.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgtProcesso.HeaderText = "Processo"
        Me.dgtProcesso.Name = "dgtProcesso"
        '
        'dgtNome
        '
        Me.dgtNome.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgtNome.HeaderText = "Nome"
        Me.dgtNome.Name = "dgtNome"
        '
        'dgtTurma
        '
        DataGridViewCellStyle2.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtTurma.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgtTurma.HeaderText = "Turma"
        Me.dgtTurma.Name = "dgtTurma"
        Me.dgtTurma.Width = 120
        '
        'dgtInfo
        '
        Me.dgtInfo.HeaderText = " "
        Me.dgtInfo.Name = "dgtInfo"
        Me.dgtInfo.ToolTipText = "Informação adicional"
        Me.dgtInfo.Width = 30
        '
        'btAdd
        '
        Me.btAdd.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btAdd.CustomTemplate = "BtAdicionar_Style"
        Me.btAdd.Location = New System.Drawing.Point(203, 232)
        Me.btAdd.Name = "btAdd"
        Me.btAdd.Size = New System.Drawing.Size(25, 25)
        Me.btAdd.TabIndex = 3
        Me.btAdd.Text = "+"
        '
        'btnAreaInfluencia
        '
        Me.btnAreaInfluencia.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnAreaInfluencia.CustomTemplate = "BTFlatFundoAzulClaro"
        Me.btnAreaInfluencia.Location = New System.Drawing.Point(589, 451)
        Me.btnAreaInfluencia.Name = "btnAreaInfluencia"
        Me.btnAreaInfluencia.Size = New System.Drawing.Size(167, 23)
        Me.btnAreaInfluencia.TabIndex = 35
        Me.btnAreaInfluencia.Text = "Aplicar"
        '
        'TextBox5
        '
        Me.TextBox5.AllowDrag = False
        Me.TextBox5.CustomTemplate = "TemporarioTextBox"
        Me.TextBox5.Enabled = False
        Me.TextBox5.Location = New System.Drawing.Point(636, 38)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(118, 20)
        Me.TextBox5.TabIndex = 1
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(778, 91)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(100, 23)
        Me.Label11.TabIndex = 0
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Controls.Add(Me.Label11)
        Me.Label12.CustomTemplate = "TemporarioLegendas"
        Me.Label12.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label12.Location = New System.Drawing.Point(603, 42)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(50, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "NIF"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIDEE
        '
        Me.txtIDEE.AllowDrag = False
        Me.txtIDEE.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.txtIDEE.CustomTemplate = "TemporarioTextBox"
        Me.txtIDEE.Enabled = False
        Me.txtIDEE.Location = New System.Drawing.Point(635, 125)
        Me.txtIDEE.Name = "txtIDEE"
        Me.txtIDEE.Size = New System.Drawing.Size(118, 20)
        Me.txtIDEE.TabIndex = 1
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(778, 91)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(100, 23)
        Me.Label13.TabIndex = 0
        '
        'Label14
        '
        Me.Label14.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.Label14.AutoSize = True
        Me.Label14.Controls.Add(Me.Label13)
        Me.Label14.CustomTemplate = "TemporarioLegendas"
        Me.Label14.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label14.Location = New System.Drawing.Point(567, 128)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(50, 13)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Doc. ident."
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPai
        '
        Me.txtPai.AllowDrag = False
        Me.txtPai.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.txtPai.CustomTemplate = "TemporarioTextBox"
        Me.txtPai.Enabled = False
        Me.txtPai.Location = New System.Drawing.Point(77, 151)
        Me.txtPai.Name = "txtPai"
        Me.txtPai.Size = New System.Drawing.Size(452, 20)
        Me.txtPai.TabIndex = 1
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(778, 91)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(100, 23)
        Me.Label15.TabIndex = 0
        '
        'Label16
        '
        Me.Label16.Controls.Add(Me.Label15)
        Me.Label16.CustomTemplate = "TemporarioLegendas"
        Me.Label16.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.Label16.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label16.Location = New System.Drawing.Point(0, 40)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(62, 26)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Pai"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMae
        '
        Me.txtMae.AllowDrag = False
        Me.txtMae.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.txtMae.CustomTemplate = "TemporarioTextBox"
        Me.txtMae.Enabled = False
        Me.txtMae.Location = New System.Drawing.Point(77, 177)
        Me.txtMae.Name = "txtMae"
        Me.txtMae.Size = New System.Drawing.Size(452, 20)
        Me.txtMae.TabIndex = 1
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(778, 91)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(100, 23)
        Me.Label17.TabIndex = 0
        '
        'Label18
        '
        Me.Label18.Controls.Add(Me.Label17)
        Me.Label18.CustomTemplate = "TemporarioLegendas"
        Me.Label18.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.Label18.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label18.Location = New System.Drawing.Point(0, 60)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(62, 26)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "Mãe"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.Label18)
        Me.Panel1.Controls.Add(Me.Label16)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(6, 96)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(62, 105)
        Me.Panel1.TabIndex = 36
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.Bisque
        Me.Label19.CustomTemplate = "already_styled"
        Me.Label19.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(9, 8)
        Me.Label19.Name = "Label19"
        Me.Label19.Padding = New Gizmox.WebGUI.Forms.Padding(5)
        Me.Label19.Size = New System.Drawing.Size(744, 77)
        Me.Label19.TabIndex = 37
        Me.Label19.Text = resources.GetString("Label19.Text")
        '
        'JPesquisaIrmaos
        '
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.txtMae)
        Me.Controls.Add(Me.txtPai)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtIDEE)
        Me.Controls.Add(Me.btnAreaInfluencia)
        Me.Controls.Add(Me.btAdd)
        Me.Controls.Add(Me.DG)
        Me.Controls.Add(Me.txtProcesso)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtIDAluno)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtEscola)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtEE)
        Me.Controls.Add(Me.txtAluno)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(765, 483)
        Me.Text = "Procurar irmãos"
        Me.Label1.ResumeLayout(False)
        Me.Label3.ResumeLayout(False)
        Me.Label5.ResumeLayout(False)
        Me.Label8.ResumeLayout(False)
        Me.Label10.ResumeLayout(False)
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Label12.ResumeLayout(False)
        Me.Label14.ResumeLayout(False)
        Me.Label16.ResumeLayout(False)
        Me.Label18.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents Label7 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label2 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label3 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label4 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label5 As Gizmox.WebGUI.Forms.Label
    Private WithEvents txtEscola As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents Label6 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label8 As Gizmox.WebGUI.Forms.Label
    Private WithEvents txtIDAluno As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents Label9 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label10 As Gizmox.WebGUI.Forms.Label
    Private WithEvents txtProcesso As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents DG As Gizmox.WebGUI.Forms.DataGridView
    Private WithEvents dgtSelect As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Private WithEvents dgtNome As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Private WithEvents dgtTurma As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Private WithEvents btAdd As Gizmox.WebGUI.Forms.Button
    Private WithEvents btnAreaInfluencia As Gizmox.WebGUI.Forms.Button
    Private WithEvents TextBox5 As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents Label11 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label12 As Gizmox.WebGUI.Forms.Label
    Private WithEvents txtIDEE As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents Label13 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label14 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label15 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label16 As Gizmox.WebGUI.Forms.Label
    Private WithEvents txtMae As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents Label17 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label18 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Panel1 As Gizmox.WebGUI.Forms.Panel
    Private WithEvents txtAluno As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents txtEE As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents txtPai As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents dgtProcesso As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtInfo As Gizmox.WebGUI.Forms.DataGridViewImageColumn
    Friend WithEvents Label19 As Gizmox.WebGUI.Forms.Label
End Class
