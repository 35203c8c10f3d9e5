<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class JIrmaosGeral
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.Label17 = New Gizmox.WebGUI.Forms.Label()
        Me.Label18 = New Gizmox.WebGUI.Forms.Label()
        Me.Label15 = New Gizmox.WebGUI.Forms.Label()
        Me.Label16 = New Gizmox.WebGUI.Forms.Label()
        Me.Label2 = New Gizmox.WebGUI.Forms.Label()
        Me.Label3 = New Gizmox.WebGUI.Forms.Label()
        Me.Label7 = New Gizmox.WebGUI.Forms.Label()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.Panel1 = New Gizmox.WebGUI.Forms.Panel()
        Me.txtMae = New Gizmox.WebGUI.Forms.TextBox()
        Me.txtPai = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label13 = New Gizmox.WebGUI.Forms.Label()
        Me.Label14 = New Gizmox.WebGUI.Forms.Label()
        Me.txtIDEE = New Gizmox.WebGUI.Forms.TextBox()
        Me.btnAreaInfluencia = New Gizmox.WebGUI.Forms.Button()
        Me.btAdd = New Gizmox.WebGUI.Forms.Button()
        Me.DG = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtSelect = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.dgtProcesso = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtNome = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtTurma = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtInfo = New Gizmox.WebGUI.Forms.DataGridViewImageColumn()
        Me.txtProcesso = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label9 = New Gizmox.WebGUI.Forms.Label()
        Me.Label10 = New Gizmox.WebGUI.Forms.Label()
        Me.txtIDAluno = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label6 = New Gizmox.WebGUI.Forms.Label()
        Me.Label8 = New Gizmox.WebGUI.Forms.Label()
        Me.txtEscola = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label4 = New Gizmox.WebGUI.Forms.Label()
        Me.Label5 = New Gizmox.WebGUI.Forms.Label()
        Me.txtEE = New Gizmox.WebGUI.Forms.TextBox()
        Me.txtAluno = New Gizmox.WebGUI.Forms.TextBox()
        Me.Panel2 = New Gizmox.WebGUI.Forms.Panel()
        Me.lblCandAtual = New Gizmox.WebGUI.Forms.Label()
        Me.btDepois = New Gizmox.WebGUI.Forms.Button()
        Me.btAntes = New Gizmox.WebGUI.Forms.Button()
        Me.Panel3 = New Gizmox.WebGUI.Forms.Panel()
        Me.Label18.SuspendLayout()
        Me.Label16.SuspendLayout()
        Me.Label3.SuspendLayout()
        Me.Label1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Label14.SuspendLayout()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Label10.SuspendLayout()
        Me.Label8.SuspendLayout()
        Me.Label5.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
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
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label18)
        Me.Panel1.Controls.Add(Me.Label16)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(14, 11)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(62, 105)
        Me.Panel1.TabIndex = 36
        '
        'txtMae
        '
        Me.txtMae.AllowDrag = False
        Me.txtMae.CustomTemplate = "TemporarioTextBox"
        Me.txtMae.Enabled = False
        Me.txtMae.Location = New System.Drawing.Point(85, 92)
        Me.txtMae.Name = "txtMae"
        Me.txtMae.Size = New System.Drawing.Size(452, 20)
        Me.txtMae.TabIndex = 1
        '
        'txtPai
        '
        Me.txtPai.AllowDrag = False
        Me.txtPai.CustomTemplate = "TemporarioTextBox"
        Me.txtPai.Enabled = False
        Me.txtPai.Location = New System.Drawing.Point(85, 66)
        Me.txtPai.Name = "txtPai"
        Me.txtPai.Size = New System.Drawing.Size(452, 20)
        Me.txtPai.TabIndex = 1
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
        Me.Label14.AutoSize = True
        Me.Label14.Controls.Add(Me.Label13)
        Me.Label14.CustomTemplate = "TemporarioLegendas"
        Me.Label14.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label14.Location = New System.Drawing.Point(587, 43)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(60, 13)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Doc. ident."
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIDEE
        '
        Me.txtIDEE.AllowDrag = False
        Me.txtIDEE.CustomTemplate = "TemporarioTextBox"
        Me.txtIDEE.Enabled = False
        Me.txtIDEE.Location = New System.Drawing.Point(655, 40)
        Me.txtIDEE.Name = "txtIDEE"
        Me.txtIDEE.Size = New System.Drawing.Size(106, 20)
        Me.txtIDEE.TabIndex = 1
        '
        'btnAreaInfluencia
        '
        Me.btnAreaInfluencia.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right)), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnAreaInfluencia.CustomTemplate = "BTFlatFundoAzulClaro"
        Me.btnAreaInfluencia.Location = New System.Drawing.Point(594, 393)
        Me.btnAreaInfluencia.Name = "btnAreaInfluencia"
        Me.btnAreaInfluencia.Size = New System.Drawing.Size(167, 23)
        Me.btnAreaInfluencia.TabIndex = 35
        Me.btnAreaInfluencia.Text = "Aplicar"
        '
        'btAdd
        '
        Me.btAdd.CustomTemplate = "BtAdicionar_Style"
        Me.btAdd.Location = New System.Drawing.Point(211, 145)
        Me.btAdd.Name = "btAdd"
        Me.btAdd.Size = New System.Drawing.Size(25, 25)
        Me.btAdd.TabIndex = 3
        Me.btAdd.Text = "+"
        '
        'DG
        '
        Me.DG.AllowDrag = False
        Me.DG.AllowUserToAddRows = False
        Me.DG.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtSelect, Me.dgtProcesso, Me.dgtNome, Me.dgtTurma, Me.dgtInfo})
        Me.DG.CustomTemplate = "TemporarioNovoStyle"
        Me.DG.Location = New System.Drawing.Point(17, 180)
        Me.DG.Name = "DG"
        Me.DG.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DG.Size = New System.Drawing.Size(744, 207)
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
        'txtProcesso
        '
        Me.txtProcesso.AllowDrag = False
        Me.txtProcesso.CustomTemplate = "TemporarioTextBox"
        Me.txtProcesso.Location = New System.Drawing.Point(85, 147)
        Me.txtProcesso.Name = "txtProcesso"
        Me.txtProcesso.Size = New System.Drawing.Size(118, 20)
        Me.txtProcesso.TabIndex = 1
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
        Me.Label10.AutoSize = True
        Me.Label10.Controls.Add(Me.Label9)
        Me.Label10.CustomTemplate = "TemporarioLegendas"
        Me.Label10.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label10.Location = New System.Drawing.Point(26, 151)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(50, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Processo"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIDAluno
        '
        Me.txtIDAluno.AllowDrag = False
        Me.txtIDAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtIDAluno.Enabled = False
        Me.txtIDAluno.Location = New System.Drawing.Point(655, 14)
        Me.txtIDAluno.Name = "txtIDAluno"
        Me.txtIDAluno.Size = New System.Drawing.Size(106, 20)
        Me.txtIDAluno.TabIndex = 1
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
        Me.Label8.AutoSize = True
        Me.Label8.Controls.Add(Me.Label6)
        Me.Label8.CustomTemplate = "TemporarioLegendas"
        Me.Label8.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label8.Location = New System.Drawing.Point(546, 18)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "N.º ID/Cód. interno"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEscola
        '
        Me.txtEscola.AllowDrag = False
        Me.txtEscola.CustomTemplate = "TemporarioTextBox"
        Me.txtEscola.Enabled = False
        Me.txtEscola.Location = New System.Drawing.Point(85, 118)
        Me.txtEscola.Name = "txtEscola"
        Me.txtEscola.Size = New System.Drawing.Size(452, 20)
        Me.txtEscola.TabIndex = 1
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
        Me.Label5.AutoSize = True
        Me.Label5.Controls.Add(Me.Label4)
        Me.Label5.CustomTemplate = "TemporarioLegendas"
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label5.Location = New System.Drawing.Point(39, 122)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(37, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Escola"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEE
        '
        Me.txtEE.AllowDrag = False
        Me.txtEE.CustomTemplate = "TemporarioTextBox"
        Me.txtEE.Enabled = False
        Me.txtEE.Location = New System.Drawing.Point(85, 40)
        Me.txtEE.Name = "txtEE"
        Me.txtEE.Size = New System.Drawing.Size(452, 20)
        Me.txtEE.TabIndex = 1
        '
        'txtAluno
        '
        Me.txtAluno.AllowDrag = False
        Me.txtAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtAluno.Enabled = False
        Me.txtAluno.Location = New System.Drawing.Point(85, 14)
        Me.txtAluno.Name = "txtAluno"
        Me.txtAluno.Size = New System.Drawing.Size(452, 20)
        Me.txtAluno.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel2.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Black)
        Me.Panel2.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.Panel2.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(0, 0, 0, 1)
        Me.Panel2.Controls.Add(Me.lblCandAtual)
        Me.Panel2.Controls.Add(Me.btDepois)
        Me.Panel2.Controls.Add(Me.btAntes)
        Me.Panel2.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(779, 40)
        Me.Panel2.TabIndex = 37
        '
        'lblCandAtual
        '
        Me.lblCandAtual.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.lblCandAtual.CustomTemplate = "already_styled"
        Me.lblCandAtual.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCandAtual.Location = New System.Drawing.Point(94, 9)
        Me.lblCandAtual.Name = "lblCandAtual"
        Me.lblCandAtual.Size = New System.Drawing.Size(593, 23)
        Me.lblCandAtual.TabIndex = 1
        Me.lblCandAtual.Text = "Label11"
        Me.lblCandAtual.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btDepois
        '
        Me.btDepois.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btDepois.CustomTemplate = "btSoTexto"
        Me.btDepois.Location = New System.Drawing.Point(693, 9)
        Me.btDepois.Name = "btDepois"
        Me.btDepois.Size = New System.Drawing.Size(75, 23)
        Me.btDepois.TabIndex = 0
        Me.btDepois.Text = "Seguinte »"
        '
        'btAntes
        '
        Me.btAntes.CustomTemplate = "btSoTexto"
        Me.btAntes.Location = New System.Drawing.Point(9, 9)
        Me.btAntes.Name = "btAntes"
        Me.btAntes.Size = New System.Drawing.Size(75, 23)
        Me.btAntes.TabIndex = 0
        Me.btAntes.Text = "« Anterior"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Panel1)
        Me.Panel3.Controls.Add(Me.txtMae)
        Me.Panel3.Controls.Add(Me.txtAluno)
        Me.Panel3.Controls.Add(Me.txtPai)
        Me.Panel3.Controls.Add(Me.txtEE)
        Me.Panel3.Controls.Add(Me.Label14)
        Me.Panel3.Controls.Add(Me.Label5)
        Me.Panel3.Controls.Add(Me.txtIDEE)
        Me.Panel3.Controls.Add(Me.txtEscola)
        Me.Panel3.Controls.Add(Me.btnAreaInfluencia)
        Me.Panel3.Controls.Add(Me.Label8)
        Me.Panel3.Controls.Add(Me.btAdd)
        Me.Panel3.Controls.Add(Me.txtIDAluno)
        Me.Panel3.Controls.Add(Me.DG)
        Me.Panel3.Controls.Add(Me.Label10)
        Me.Panel3.Controls.Add(Me.txtProcesso)
        Me.Panel3.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 40)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(779, 425)
        Me.Panel3.TabIndex = 38
        '
        'JIrmaosGeral
        '
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.FixedDialog
        Me.Size = New System.Drawing.Size(779, 465)
        Me.Text = "Seleção de irmãos"
        Me.Label18.ResumeLayout(False)
        Me.Label16.ResumeLayout(False)
        Me.Label3.ResumeLayout(False)
        Me.Label1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Label14.ResumeLayout(False)
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Label10.ResumeLayout(False)
        Me.Label8.ResumeLayout(False)
        Me.Label5.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents Label17 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label18 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label15 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label16 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label2 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label3 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label7 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Panel1 As Gizmox.WebGUI.Forms.Panel
    Private WithEvents txtMae As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents txtPai As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents Label13 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label14 As Gizmox.WebGUI.Forms.Label
    Private WithEvents txtIDEE As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents btnAreaInfluencia As Gizmox.WebGUI.Forms.Button
    Private WithEvents btAdd As Gizmox.WebGUI.Forms.Button
    Private WithEvents DG As Gizmox.WebGUI.Forms.DataGridView
    Private WithEvents dgtSelect As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents dgtProcesso As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Private WithEvents dgtNome As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Private WithEvents dgtTurma As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtInfo As Gizmox.WebGUI.Forms.DataGridViewImageColumn
    Private WithEvents txtProcesso As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents Label9 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label10 As Gizmox.WebGUI.Forms.Label
    Private WithEvents txtIDAluno As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents Label6 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label8 As Gizmox.WebGUI.Forms.Label
    Private WithEvents txtEscola As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents Label4 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label5 As Gizmox.WebGUI.Forms.Label
    Private WithEvents txtEE As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents txtAluno As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Panel2 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents Panel3 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents btAntes As Gizmox.WebGUI.Forms.Button
    Friend WithEvents btDepois As Gizmox.WebGUI.Forms.Button
    Friend WithEvents lblCandAtual As Gizmox.WebGUI.Forms.Label
End Class
