Partial Class JMunicipiosFichaDeCandidatura
    Inherits InovarMais.Core.Web.FormBase

    'NOTA: o procedimento que se segue é necessário para o Designer do Windows Forms
    'Pode ser modificado com o Windows Form Designer.  
    'Não o modifique com o editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle11 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle12 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle13 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle14 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle15 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle16 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle
        Me.Label1 = New Gizmox.WebGUI.Forms.Label
        Me.Label7 = New Gizmox.WebGUI.Forms.Label
        Me.Label3 = New Gizmox.WebGUI.Forms.Label
        Me.Label4 = New Gizmox.WebGUI.Forms.Label
        Me.Label5 = New Gizmox.WebGUI.Forms.Label
        Me.Label6 = New Gizmox.WebGUI.Forms.Label
        Me.txtProcesso = New Gizmox.WebGUI.Forms.TextBox
        Me.txtDocIndAluno = New Gizmox.WebGUI.Forms.TextBox
        Me.txtNomeAluno = New Gizmox.WebGUI.Forms.TextBox
        Me.txtMoradaAluno = New Gizmox.WebGUI.Forms.TextBox
        Me.txtCodPostalAluno = New Gizmox.WebGUI.Forms.MaskedTextBox
        Me.txtLocalidadeAluno = New Gizmox.WebGUI.Forms.TextBox
        Me.txtNomeEE = New Gizmox.WebGUI.Forms.TextBox
        Me.txtDocIndEE = New Gizmox.WebGUI.Forms.TextBox
        Me.cmbDocIdenEE = New Gizmox.WebGUI.Forms.ComboBox
        Me.Label10 = New Gizmox.WebGUI.Forms.Label
        Me.Label11 = New Gizmox.WebGUI.Forms.Label
        Me.txtLocalidadeResidenciaEE = New Gizmox.WebGUI.Forms.TextBox
        Me.txtCodPostalResidenciaEE = New Gizmox.WebGUI.Forms.MaskedTextBox
        Me.txtMoradaResidenciaEE = New Gizmox.WebGUI.Forms.TextBox
        Me.Label12 = New Gizmox.WebGUI.Forms.Label
        Me.Label13 = New Gizmox.WebGUI.Forms.Label
        Me.Label14 = New Gizmox.WebGUI.Forms.Label
        Me.Label15 = New Gizmox.WebGUI.Forms.Label
        Me.txtMoradaEmpregoEE = New Gizmox.WebGUI.Forms.TextBox
        Me.txtCodPostalEmpregoEE = New Gizmox.WebGUI.Forms.MaskedTextBox
        Me.txtLocalidadeEmpregoEE = New Gizmox.WebGUI.Forms.TextBox
        Me.ckbCEI = New Gizmox.WebGUI.Forms.CheckBox
        Me.CKBReduzTurma = New Gizmox.WebGUI.Forms.CheckBox
        Me.CKBPaisMenoresEEstudantes = New Gizmox.WebGUI.Forms.CheckBox
        Me.dgEscolas = New Gizmox.WebGUI.Forms.DataGridView
        Me.dgtOpcao = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtEscola = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtCurso = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtOpcoes = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtIPSS = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtIrmaos = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtREE = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtEEE = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtRA = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtPS = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtImagem = New Gizmox.WebGUI.Forms.DataGridViewImageColumn
        Me.DataGridViewTextBoxColumn1 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.ckbRepetente = New Gizmox.WebGUI.Forms.CheckBox
        Me.cmbEscola = New Gizmox.WebGUI.Forms.ComboBox
        Me.Panel1 = New Gizmox.WebGUI.Forms.Panel
        Me.Label21 = New Gizmox.WebGUI.Forms.Label
        Me.RadioButton1 = New Gizmox.WebGUI.Forms.RadioButton
        Me.cmbAgrupamento = New Gizmox.WebGUI.Forms.ComboBox
        Me.Label2 = New Gizmox.WebGUI.Forms.Label
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip
        Me.txtDtnNascimento = New Gizmox.WebGUI.Forms.MaskedTextBox
        Me.btnCei = New Gizmox.WebGUI.Forms.Button
        Me.btnAdiarIngresso = New Gizmox.WebGUI.Forms.Button
        Me.ckbNEEDeclarado = New Gizmox.WebGUI.Forms.CheckBox
        Me.pnlAnotacao = New Gizmox.WebGUI.Forms.Panel
        Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox
        Me.txtIDMatricula = New Gizmox.WebGUI.Forms.TextBox
        Me.lblIDMatricula = New Gizmox.WebGUI.Forms.Label
        Me.Label18 = New Gizmox.WebGUI.Forms.Label
        Me.GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox
        Me.Label19 = New Gizmox.WebGUI.Forms.Label
        Me.txtContactos = New Gizmox.WebGUI.Forms.TextBox
        Me.Label8 = New Gizmox.WebGUI.Forms.Label
        Me.Label9 = New Gizmox.WebGUI.Forms.Label
        Me.GroupBox3 = New Gizmox.WebGUI.Forms.GroupBox
        Me.lblRTP = New Gizmox.WebGUI.Forms.LinkLabel
        Me.ckbTardia = New Gizmox.WebGUI.Forms.CheckBox
        Me.lblAvisoAdiamento = New Gizmox.WebGUI.Forms.Label
        Me.cmbMotivoDaExclusao = New Gizmox.WebGUI.Forms.ComboBox
        Me.ckbExcluirDaSeriacao = New Gizmox.WebGUI.Forms.CheckBox
        Me.cmbAbonoFam = New Gizmox.WebGUI.Forms.ComboBox
        Me.ckbEncarregadoDelegadoNaoResidente = New Gizmox.WebGUI.Forms.CheckBox
        Me.Label17 = New Gizmox.WebGUI.Forms.Label
        Me.btnGuardar = New Gizmox.WebGUI.Forms.Button
        Me.cmbProveniencia = New Gizmox.WebGUI.Forms.ComboBox
        Me.Label22 = New Gizmox.WebGUI.Forms.Label
        Me.Label16 = New Gizmox.WebGUI.Forms.Label
        Me.grpOpcoes = New Gizmox.WebGUI.Forms.GroupBox
        Me.btCondicionalSecundario = New Gizmox.WebGUI.Forms.Button
        Me.btCondicional = New Gizmox.WebGUI.Forms.Button
        Me.btnAreaInfluencia = New Gizmox.WebGUI.Forms.Button
        Me.ckbValidada = New Gizmox.WebGUI.Forms.CheckBox
        Me.OpenFileDialog1 = New Gizmox.WebGUI.Forms.OpenFileDialog
        Me.OpenFileDialog3 = New Gizmox.WebGUI.Forms.OpenFileDialog
        Me.Label1.SuspendLayout()
        CType(Me.dgEscolas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.lblIDMatricula.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.grpOpcoes.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Controls.Add(Me.Label7)
        Me.Label1.CustomTemplate = "TemporarioLegendas"
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label1.Location = New System.Drawing.Point(67, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Processo"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(778, 91)
        Me.Label7.Name = "Label1"
        Me.Label7.Size = New System.Drawing.Size(100, 23)
        Me.Label7.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.CustomTemplate = "TemporarioLegendas"
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label3.Location = New System.Drawing.Point(82, 77)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Nome"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.CustomTemplate = "TemporarioLegendas"
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label4.Location = New System.Drawing.Point(30, 155)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(87, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Data nascimento"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.CustomTemplate = "TemporarioLegendas"
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label5.Location = New System.Drawing.Point(74, 103)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(43, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Morada"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.CustomTemplate = "TemporarioLegendas"
        Me.Label6.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label6.Location = New System.Drawing.Point(44, 129)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Código postal"
        '
        'txtProcesso
        '
        Me.txtProcesso.AllowDrag = False
        Me.txtProcesso.CustomTemplate = "TemporarioTextBox"
        Me.txtProcesso.Enabled = False
        Me.txtProcesso.Location = New System.Drawing.Point(123, 22)
        Me.txtProcesso.Name = "txtProcesso"
        Me.txtProcesso.Size = New System.Drawing.Size(118, 20)
        Me.txtProcesso.TabIndex = 1
        '
        'txtDocIndAluno
        '
        Me.txtDocIndAluno.AllowDrag = False
        Me.txtDocIndAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtDocIndAluno.Enabled = False
        Me.txtDocIndAluno.Location = New System.Drawing.Point(123, 48)
        Me.txtDocIndAluno.Name = "txtDocIndAluno"
        Me.txtDocIndAluno.Size = New System.Drawing.Size(196, 20)
        Me.txtDocIndAluno.TabIndex = 3
        '
        'txtNomeAluno
        '
        Me.txtNomeAluno.AllowDrag = False
        Me.txtNomeAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtNomeAluno.Location = New System.Drawing.Point(123, 74)
        Me.txtNomeAluno.Name = "txtNomeAluno"
        Me.txtNomeAluno.Size = New System.Drawing.Size(325, 20)
        Me.txtNomeAluno.TabIndex = 4
        '
        'txtMoradaAluno
        '
        Me.txtMoradaAluno.AllowDrag = False
        Me.txtMoradaAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtMoradaAluno.Location = New System.Drawing.Point(123, 100)
        Me.txtMoradaAluno.Name = "txtMoradaAluno"
        Me.txtMoradaAluno.ReadOnly = True
        Me.txtMoradaAluno.Size = New System.Drawing.Size(325, 20)
        Me.txtMoradaAluno.TabIndex = 5
        '
        'txtCodPostalAluno
        '
        Me.txtCodPostalAluno.AllowDrag = False
        Me.txtCodPostalAluno.CustomStyle = "Masked"
        Me.txtCodPostalAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtCodPostalAluno.Location = New System.Drawing.Point(123, 126)
        Me.txtCodPostalAluno.Mask = "0000-000"
        Me.txtCodPostalAluno.Name = "txtCodPostalAluno"
        Me.txtCodPostalAluno.ReadOnly = True
        Me.txtCodPostalAluno.Size = New System.Drawing.Size(72, 20)
        Me.txtCodPostalAluno.TabIndex = 6
        '
        'txtLocalidadeAluno
        '
        Me.txtLocalidadeAluno.AllowDrag = False
        Me.txtLocalidadeAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtLocalidadeAluno.Location = New System.Drawing.Point(201, 126)
        Me.txtLocalidadeAluno.Name = "txtLocalidadeAluno"
        Me.txtLocalidadeAluno.ReadOnly = True
        Me.txtLocalidadeAluno.Size = New System.Drawing.Size(247, 20)
        Me.txtLocalidadeAluno.TabIndex = 7
        '
        'txtNomeEE
        '
        Me.txtNomeEE.AllowDrag = False
        Me.txtNomeEE.CustomTemplate = "TemporarioTextBox"
        Me.txtNomeEE.Location = New System.Drawing.Point(108, 48)
        Me.txtNomeEE.Name = "txtNomeEE"
        Me.txtNomeEE.ReadOnly = True
        Me.txtNomeEE.Size = New System.Drawing.Size(325, 20)
        Me.txtNomeEE.TabIndex = 19
        '
        'txtDocIndEE
        '
        Me.txtDocIndEE.AllowDrag = False
        Me.txtDocIndEE.CustomTemplate = "TemporarioTextBox"
        Me.txtDocIndEE.Location = New System.Drawing.Point(308, 22)
        Me.txtDocIndEE.Name = "txtDocIndEE"
        Me.txtDocIndEE.ReadOnly = True
        Me.txtDocIndEE.Size = New System.Drawing.Size(125, 20)
        Me.txtDocIndEE.TabIndex = 18
        '
        'cmbDocIdenEE
        '
        Me.cmbDocIdenEE.AllowDrag = False
        Me.cmbDocIdenEE.CustomTemplate = "TemporarioComboBox"
        Me.cmbDocIdenEE.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbDocIdenEE.Enabled = False
        Me.cmbDocIdenEE.FormattingEnabled = True
        Me.cmbDocIdenEE.Location = New System.Drawing.Point(108, 22)
        Me.cmbDocIdenEE.Name = "cmbDocIdenEE"
        Me.cmbDocIdenEE.Size = New System.Drawing.Size(196, 21)
        Me.cmbDocIdenEE.TabIndex = 17
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.CustomTemplate = "TemporarioLegendas"
        Me.Label10.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label10.Location = New System.Drawing.Point(65, 51)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(34, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Nome"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.CustomTemplate = "TemporarioLegendas"
        Me.Label11.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label11.Location = New System.Drawing.Point(3, 25)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(92, 13)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Doc. identificação"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtLocalidadeResidenciaEE
        '
        Me.txtLocalidadeResidenciaEE.AllowDrag = False
        Me.txtLocalidadeResidenciaEE.CustomTemplate = "TemporarioTextBox"
        Me.txtLocalidadeResidenciaEE.Location = New System.Drawing.Point(186, 100)
        Me.txtLocalidadeResidenciaEE.Name = "txtLocalidadeResidenciaEE"
        Me.txtLocalidadeResidenciaEE.ReadOnly = True
        Me.txtLocalidadeResidenciaEE.Size = New System.Drawing.Size(247, 20)
        Me.txtLocalidadeResidenciaEE.TabIndex = 22
        '
        'txtCodPostalResidenciaEE
        '
        Me.txtCodPostalResidenciaEE.AllowDrag = False
        Me.txtCodPostalResidenciaEE.CustomStyle = "Masked"
        Me.txtCodPostalResidenciaEE.CustomTemplate = "TemporarioTextBox"
        Me.txtCodPostalResidenciaEE.Location = New System.Drawing.Point(108, 100)
        Me.txtCodPostalResidenciaEE.Mask = "0000-000"
        Me.txtCodPostalResidenciaEE.Name = "txtCodPostalResidenciaEE"
        Me.txtCodPostalResidenciaEE.ReadOnly = True
        Me.txtCodPostalResidenciaEE.Size = New System.Drawing.Size(72, 20)
        Me.txtCodPostalResidenciaEE.TabIndex = 21
        '
        'txtMoradaResidenciaEE
        '
        Me.txtMoradaResidenciaEE.AllowDrag = False
        Me.txtMoradaResidenciaEE.CustomTemplate = "TemporarioTextBox"
        Me.txtMoradaResidenciaEE.Location = New System.Drawing.Point(108, 74)
        Me.txtMoradaResidenciaEE.Name = "txtMoradaResidenciaEE"
        Me.txtMoradaResidenciaEE.ReadOnly = True
        Me.txtMoradaResidenciaEE.Size = New System.Drawing.Size(325, 20)
        Me.txtMoradaResidenciaEE.TabIndex = 20
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.CustomTemplate = "TemporarioLegendas"
        Me.Label12.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label12.Location = New System.Drawing.Point(26, 103)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(72, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Código postal"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.CustomTemplate = "TemporarioLegendas"
        Me.Label13.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label13.Location = New System.Drawing.Point(4, 77)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(94, 13)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Morada residência"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.CustomTemplate = "TemporarioLegendas"
        Me.Label14.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label14.Location = New System.Drawing.Point(10, 129)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(88, 13)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Morada emprego"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.CustomTemplate = "TemporarioLegendas"
        Me.Label15.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label15.Location = New System.Drawing.Point(26, 155)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(72, 13)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Código postal"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtMoradaEmpregoEE
        '
        Me.txtMoradaEmpregoEE.AllowDrag = False
        Me.txtMoradaEmpregoEE.CustomTemplate = "TemporarioTextBox"
        Me.txtMoradaEmpregoEE.Location = New System.Drawing.Point(108, 126)
        Me.txtMoradaEmpregoEE.Name = "txtMoradaEmpregoEE"
        Me.txtMoradaEmpregoEE.ReadOnly = True
        Me.txtMoradaEmpregoEE.Size = New System.Drawing.Size(325, 20)
        Me.txtMoradaEmpregoEE.TabIndex = 24
        '
        'txtCodPostalEmpregoEE
        '
        Me.txtCodPostalEmpregoEE.AllowDrag = False
        Me.txtCodPostalEmpregoEE.CustomStyle = "Masked"
        Me.txtCodPostalEmpregoEE.CustomTemplate = "TemporarioTextBox"
        Me.txtCodPostalEmpregoEE.Location = New System.Drawing.Point(108, 152)
        Me.txtCodPostalEmpregoEE.Mask = "0000-000"
        Me.txtCodPostalEmpregoEE.Name = "txtCodPostalEmpregoEE"
        Me.txtCodPostalEmpregoEE.ReadOnly = True
        Me.txtCodPostalEmpregoEE.Size = New System.Drawing.Size(72, 20)
        Me.txtCodPostalEmpregoEE.TabIndex = 25
        '
        'txtLocalidadeEmpregoEE
        '
        Me.txtLocalidadeEmpregoEE.AllowDrag = False
        Me.txtLocalidadeEmpregoEE.CustomTemplate = "TemporarioTextBox"
        Me.txtLocalidadeEmpregoEE.Location = New System.Drawing.Point(186, 152)
        Me.txtLocalidadeEmpregoEE.Name = "txtLocalidadeEmpregoEE"
        Me.txtLocalidadeEmpregoEE.ReadOnly = True
        Me.txtLocalidadeEmpregoEE.Size = New System.Drawing.Size(247, 20)
        Me.txtLocalidadeEmpregoEE.TabIndex = 26
        '
        'ckbCEI
        '
        Me.ckbCEI.AutoSize = True
        Me.ckbCEI.CustomTemplate = "TemporarioCheckBoxBold"
        Me.ckbCEI.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbCEI.Location = New System.Drawing.Point(600, 17)
        Me.ckbCEI.Name = "ckbNEE"
        Me.ckbCEI.Size = New System.Drawing.Size(121, 17)
        Me.ckbCEI.TabIndex = 12
        Me.ckbCEI.Text = "PEI ou apoio CAA"
        Me.ToolTip1.SetToolTip(Me.ckbCEI, "Aluno com necessidades educativas especiais de caráter permanente, de acordo com " & _
                "o artigo 19.º do Decreto-Lei n.º 3/2008, de 7 de janeiro, na sua redação atual.")
        '
        'CKBReduzTurma
        '
        Me.CKBReduzTurma.AutoSize = True
        Me.CKBReduzTurma.CustomTemplate = "TemporarioCheckBoxBold"
        Me.CKBReduzTurma.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CKBReduzTurma.Location = New System.Drawing.Point(775, 17)
        Me.CKBReduzTurma.Name = "CKBReduzTurma"
        Me.CKBReduzTurma.Size = New System.Drawing.Size(99, 17)
        Me.CKBReduzTurma.TabIndex = 13
        Me.CKBReduzTurma.Text = "Reduz turma"
        '
        'CKBPaisMenoresEEstudantes
        '
        Me.CKBPaisMenoresEEstudantes.AutoSize = True
        Me.CKBPaisMenoresEEstudantes.CustomTemplate = "TemporarioCheckBox"
        Me.CKBPaisMenoresEEstudantes.Location = New System.Drawing.Point(646, 45)
        Me.CKBPaisMenoresEEstudantes.Name = "CKBPaisMenoresEEstudantes"
        Me.CKBPaisMenoresEEstudantes.Size = New System.Drawing.Size(155, 17)
        Me.CKBPaisMenoresEEstudantes.TabIndex = 14
        Me.CKBPaisMenoresEEstudantes.Text = "Pais menores e estudantes"
        '
        'dgEscolas
        '
        Me.dgEscolas.AllowDrag = False
        Me.dgEscolas.AllowUserToAddRows = False
        Me.dgEscolas.AllowUserToDeleteRows = False
        Me.dgEscolas.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgEscolas.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtOpcao, Me.dgtEscola, Me.dgtCurso, Me.dgtOpcoes, Me.dgtIPSS, Me.dgtIrmaos, Me.dgtREE, Me.dgtEEE, Me.dgtRA, Me.dgtPS, Me.dgtImagem, Me.DataGridViewTextBoxColumn1})
        Me.dgEscolas.CustomTemplate = "TemporarioNovoStyle"
        Me.dgEscolas.Dock = Gizmox.WebGUI.Forms.DockStyle.Bottom
        Me.dgEscolas.Location = New System.Drawing.Point(3, 17)
        Me.dgEscolas.Name = "dgEscolas"
        Me.dgEscolas.RowHeadersVisible = False
        Me.dgEscolas.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgEscolas.Size = New System.Drawing.Size(909, 136)
        Me.dgEscolas.TabIndex = 9
        '
        'dgtOpcao
        '
        Me.dgtOpcao.HeaderText = "Opção"
        Me.dgtOpcao.Name = "dgtOpcao"
        Me.dgtOpcao.ReadOnly = True
        Me.dgtOpcao.Width = 45
        '
        'dgtEscola
        '
        Me.dgtEscola.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        Me.dgtEscola.HeaderText = "Escola"
        Me.dgtEscola.Name = "dgtEscola"
        Me.dgtEscola.ReadOnly = True
        Me.dgtEscola.Width = 205
        '
        'dgtCurso
        '
        Me.dgtCurso.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        Me.dgtCurso.HeaderText = "Ano curricular/Curso"
        Me.dgtCurso.Name = "dgtCurso"
        Me.dgtCurso.ReadOnly = True
        Me.dgtCurso.Width = 215
        '
        'dgtOpcoes
        '
        Me.dgtOpcoes.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        Me.dgtOpcoes.HeaderText = "Opções"
        Me.dgtOpcoes.Name = "dgtOpcoes"
        Me.dgtOpcoes.ReadOnly = True
        Me.dgtOpcoes.Width = 189
        '
        'dgtIPSS
        '
        DataGridViewCellStyle11.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtIPSS.DefaultCellStyle = DataGridViewCellStyle11
        Me.dgtIPSS.HeaderText = "IPSS"
        Me.dgtIPSS.Name = "dgtIPSS"
        Me.dgtIPSS.Width = 35
        '
        'dgtIrmaos
        '
        DataGridViewCellStyle12.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle12.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtIrmaos.DefaultCellStyle = DataGridViewCellStyle12
        Me.dgtIrmaos.HeaderText = "Irmãos"
        Me.dgtIrmaos.Name = "dgtIrmaos"
        Me.dgtIrmaos.Width = 45
        '
        'dgtREE
        '
        DataGridViewCellStyle13.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle13.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtREE.DefaultCellStyle = DataGridViewCellStyle13
        Me.dgtREE.HeaderText = "REE"
        Me.dgtREE.Name = "dgtREE"
        Me.dgtREE.Width = 35
        '
        'dgtEEE
        '
        DataGridViewCellStyle14.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle14.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtEEE.DefaultCellStyle = DataGridViewCellStyle14
        Me.dgtEEE.HeaderText = "EEE"
        Me.dgtEEE.Name = "dgtEEE"
        Me.dgtEEE.Width = 35
        '
        'dgtRA
        '
        DataGridViewCellStyle15.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle15.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtRA.DefaultCellStyle = DataGridViewCellStyle15
        Me.dgtRA.HeaderText = "RA"
        Me.dgtRA.Name = "dgtRA"
        Me.dgtRA.Width = 35
        '
        'dgtPS
        '
        DataGridViewCellStyle16.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle16.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtPS.DefaultCellStyle = DataGridViewCellStyle16
        Me.dgtPS.HeaderText = "PS"
        Me.dgtPS.Name = "dgtPS"
        Me.dgtPS.Width = 35
        '
        'dgtImagem
        '
        Me.dgtImagem.HeaderText = " "
        Me.dgtImagem.Name = "dgtImagem"
        Me.dgtImagem.ReadOnly = True
        Me.dgtImagem.Width = 25
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = " "
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 20
        '
        'ckbRepetente
        '
        Me.ckbRepetente.AutoSize = True
        Me.ckbRepetente.CustomTemplate = "TemporarioCheckBox"
        Me.ckbRepetente.Location = New System.Drawing.Point(473, 71)
        Me.ckbRepetente.Name = "ckbRepetente"
        Me.ckbRepetente.Size = New System.Drawing.Size(77, 17)
        Me.ckbRepetente.TabIndex = 11
        Me.ckbRepetente.Text = "Repetente"
        '
        'cmbEscola
        '
        Me.cmbEscola.AllowDrag = False
        Me.cmbEscola.CustomTemplate = "TemporarioComboBox"
        Me.cmbEscola.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbEscola.FormattingEnabled = True
        Me.cmbEscola.Location = New System.Drawing.Point(163, 43)
        Me.cmbEscola.Name = "cmbEscola"
        Me.cmbEscola.Size = New System.Drawing.Size(285, 21)
        Me.cmbEscola.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(15, 281)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(483, 75)
        Me.Panel1.TabIndex = 11
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.CustomTemplate = "TemporarioLegendas"
        Me.Label21.Location = New System.Drawing.Point(12, 43)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(72, 13)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = "Agrupamento"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(91, 12)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(90, 17)
        Me.RadioButton1.TabIndex = 3
        Me.RadioButton1.Text = "RadioButton1"
        '
        'cmbAgrupamento
        '
        Me.cmbAgrupamento.AllowDrag = False
        Me.cmbAgrupamento.CustomTemplate = "TemporarioComboBox"
        Me.cmbAgrupamento.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbAgrupamento.FormattingEnabled = True
        Me.cmbAgrupamento.Location = New System.Drawing.Point(163, 16)
        Me.cmbAgrupamento.Name = "cmbAgrupamento"
        Me.cmbAgrupamento.Size = New System.Drawing.Size(285, 21)
        Me.cmbAgrupamento.TabIndex = 16
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.CustomTemplate = "TemporarioLegendas"
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label2.Location = New System.Drawing.Point(7, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "N.º ID/Código interno"
        '
        'txtDtnNascimento
        '
        Me.txtDtnNascimento.AllowDrag = False
        Me.txtDtnNascimento.CustomStyle = "Masked"
        Me.txtDtnNascimento.CustomTemplate = "TemporarioTextBox"
        Me.txtDtnNascimento.Location = New System.Drawing.Point(123, 152)
        Me.txtDtnNascimento.Mask = "##-##-####"
        Me.txtDtnNascimento.Name = "txtDtnNascimento"
        Me.txtDtnNascimento.ReadOnly = True
        Me.txtDtnNascimento.Size = New System.Drawing.Size(72, 20)
        Me.txtDtnNascimento.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.txtDtnNascimento, "dia - mês - ano")
        '
        'btnCei
        '
        Me.btnCei.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnCei.BackColor = System.Drawing.Color.White
        Me.btnCei.CustomTemplate = "BtAviso_Style"
        Me.btnCei.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCei.ForeColor = System.Drawing.Color.Blue
        Me.btnCei.Location = New System.Drawing.Point(721, 15)
        Me.btnCei.Name = "btnCei"
        Me.btnCei.Size = New System.Drawing.Size(20, 20)
        Me.btnCei.TabIndex = 6
        Me.btnCei.Text = "R"
        Me.ToolTip1.SetToolTip(Me.btnCei, "Aluno com necessidades educativas especiais de caráter permanente, de acordo com " & _
                "o artigo 19.º do Decreto-Lei n.º 3/2008, de 7 de janeiro, na sua redação atual.")
        '
        'btnAdiarIngresso
        '
        Me.btnAdiarIngresso.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnAdiarIngresso.CustomTemplate = "BTFlatFundoLaranja"
        Me.btnAdiarIngresso.Location = New System.Drawing.Point(4, 157)
        Me.btnAdiarIngresso.Name = "btnAdiarIngresso"
        Me.btnAdiarIngresso.Size = New System.Drawing.Size(172, 23)
        Me.btnAdiarIngresso.TabIndex = 35
        Me.btnAdiarIngresso.Text = "Adiar ingresso"
        Me.ToolTip1.SetToolTip(Me.btnAdiarIngresso, "Converter candidatura para pré-escolar por pedido de adiamento do ingresso ao 1.º " & _
                "ano")
        Me.btnAdiarIngresso.Visible = False
        '
        'ckbNEEDeclarado
        '
        Me.ckbNEEDeclarado.AutoSize = True
        Me.ckbNEEDeclarado.CustomTemplate = "TemporarioCheckBoxBold"
        Me.ckbNEEDeclarado.Enabled = False
        Me.ckbNEEDeclarado.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbNEEDeclarado.Location = New System.Drawing.Point(473, 18)
        Me.ckbNEEDeclarado.Name = "ckbNEEDeclarado"
        Me.ckbNEEDeclarado.Size = New System.Drawing.Size(98, 17)
        Me.ckbNEEDeclarado.TabIndex = 12
        Me.ckbNEEDeclarado.Text = "Declarou NEE"
        Me.ToolTip1.SetToolTip(Me.ckbNEEDeclarado, "No ato da candidatura o EE declarou que o aluno tem necessidades educativas espec" & _
                "iais")
        '
        'pnlAnotacao
        '
        Me.pnlAnotacao.BackgroundImageLayout = Gizmox.WebGUI.Forms.ImageLayout.Stretch
        Me.pnlAnotacao.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.DarkGray)
        Me.pnlAnotacao.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.pnlAnotacao.Cursor = Gizmox.WebGUI.Forms.Cursors.Hand
        Me.pnlAnotacao.Location = New System.Drawing.Point(890, 3)
        Me.pnlAnotacao.Name = "pnlAnotacao"
        Me.pnlAnotacao.Size = New System.Drawing.Size(25, 25)
        Me.pnlAnotacao.TabIndex = 36
        Me.ToolTip1.SetToolTip(Me.pnlAnotacao, "Anotações")
        Me.pnlAnotacao.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtIDMatricula)
        Me.GroupBox1.Controls.Add(Me.lblIDMatricula)
        Me.GroupBox1.Controls.Add(Me.txtDtnNascimento)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtProcesso)
        Me.GroupBox1.Controls.Add(Me.txtDocIndAluno)
        Me.GroupBox1.Controls.Add(Me.txtNomeAluno)
        Me.GroupBox1.Controls.Add(Me.txtMoradaAluno)
        Me.GroupBox1.Controls.Add(Me.txtCodPostalAluno)
        Me.GroupBox1.Controls.Add(Me.txtLocalidadeAluno)
        Me.GroupBox1.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(9, 25)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(458, 206)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dados do aluno"
        '
        'txtIDMatricula
        '
        Me.txtIDMatricula.AllowDrag = False
        Me.txtIDMatricula.CustomTemplate = "TemporarioTextBox"
        Me.txtIDMatricula.Enabled = False
        Me.txtIDMatricula.Location = New System.Drawing.Point(351, 22)
        Me.txtIDMatricula.Name = "txtIDMatricula"
        Me.txtIDMatricula.Size = New System.Drawing.Size(97, 20)
        Me.txtIDMatricula.TabIndex = 1
        '
        'lblIDMatricula
        '
        Me.lblIDMatricula.AutoSize = True
        Me.lblIDMatricula.Controls.Add(Me.Label18)
        Me.lblIDMatricula.CustomTemplate = "TemporarioLegendas"
        Me.lblIDMatricula.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblIDMatricula.Location = New System.Drawing.Point(294, 25)
        Me.lblIDMatricula.Name = "lblIDMatricula"
        Me.lblIDMatricula.Size = New System.Drawing.Size(110, 13)
        Me.lblIDMatricula.TabIndex = 0
        Me.lblIDMatricula.Text = "ID portal"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(778, 91)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(100, 23)
        Me.Label18.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me.txtContactos)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.txtNomeEE)
        Me.GroupBox2.Controls.Add(Me.txtDocIndEE)
        Me.GroupBox2.Controls.Add(Me.cmbDocIdenEE)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.txtLocalidadeResidenciaEE)
        Me.GroupBox2.Controls.Add(Me.txtCodPostalResidenciaEE)
        Me.GroupBox2.Controls.Add(Me.txtMoradaResidenciaEE)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.txtMoradaEmpregoEE)
        Me.GroupBox2.Controls.Add(Me.txtCodPostalEmpregoEE)
        Me.GroupBox2.Controls.Add(Me.txtLocalidadeEmpregoEE)
        Me.GroupBox2.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox2.Location = New System.Drawing.Point(476, 25)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(447, 206)
        Me.GroupBox2.TabIndex = 29
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Dados do encarregado de educação"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.CustomTemplate = "TemporarioLegendas"
        Me.Label19.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label19.Location = New System.Drawing.Point(43, 181)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(94, 13)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "Contactos"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtContactos
        '
        Me.txtContactos.AllowDrag = False
        Me.txtContactos.CustomTemplate = "TemporarioTextBox"
        Me.txtContactos.Location = New System.Drawing.Point(108, 178)
        Me.txtContactos.Name = "txtContactos"
        Me.txtContactos.ReadOnly = True
        Me.txtContactos.Size = New System.Drawing.Size(325, 20)
        Me.txtContactos.TabIndex = 24
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.CustomTemplate = "TemporarioLegendas"
        Me.Label8.Location = New System.Drawing.Point(5, 20)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(149, 13)
        Me.Label8.TabIndex = 30
        Me.Label8.Text = "Agrupamento em 2222/2223"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.CustomTemplate = "TemporarioLegendas"
        Me.Label9.Location = New System.Drawing.Point(43, 47)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(114, 13)
        Me.Label9.TabIndex = 30
        Me.Label9.Text = "Escola em 2222/2223"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblRTP)
        Me.GroupBox3.Controls.Add(Me.ckbNEEDeclarado)
        Me.GroupBox3.Controls.Add(Me.ckbTardia)
        Me.GroupBox3.Controls.Add(Me.lblAvisoAdiamento)
        Me.GroupBox3.Controls.Add(Me.cmbMotivoDaExclusao)
        Me.GroupBox3.Controls.Add(Me.ckbExcluirDaSeriacao)
        Me.GroupBox3.Controls.Add(Me.cmbAbonoFam)
        Me.GroupBox3.Controls.Add(Me.ckbEncarregadoDelegadoNaoResidente)
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Controls.Add(Me.btnCei)
        Me.GroupBox3.Controls.Add(Me.btnGuardar)
        Me.GroupBox3.Controls.Add(Me.cmbProveniencia)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.CKBReduzTurma)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.ckbCEI)
        Me.GroupBox3.Controls.Add(Me.CKBPaisMenoresEEstudantes)
        Me.GroupBox3.Controls.Add(Me.cmbAgrupamento)
        Me.GroupBox3.Controls.Add(Me.ckbRepetente)
        Me.GroupBox3.Controls.Add(Me.cmbEscola)
        Me.GroupBox3.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox3.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox3.Location = New System.Drawing.Point(9, 231)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(915, 127)
        Me.GroupBox3.TabIndex = 31
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Dados da candidatura"
        '
        'lblRTP
        '
        Me.lblRTP.AutoSize = True
        Me.lblRTP.ClientMode = False
        Me.lblRTP.LinkColor = System.Drawing.Color.Blue
        Me.lblRTP.Location = New System.Drawing.Point(874, 18)
        Me.lblRTP.Name = "lblRTP"
        Me.lblRTP.Size = New System.Drawing.Size(56, 13)
        Me.lblRTP.TabIndex = 37
        Me.lblRTP.TabStop = True
        Me.lblRTP.Text = "RTP"
        '
        'ckbTardia
        '
        Me.ckbTardia.CustomTemplate = "TemporarioCheckBox"
        Me.ckbTardia.Enabled = False
        Me.ckbTardia.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbTardia.Location = New System.Drawing.Point(473, 99)
        Me.ckbTardia.Name = "ckbTardia"
        Me.ckbTardia.Size = New System.Drawing.Size(141, 17)
        Me.ckbTardia.TabIndex = 11
        Me.ckbTardia.Text = "Candidatura tardia"
        '
        'lblAvisoAdiamento
        '
        Me.lblAvisoAdiamento.AutoSize = True
        Me.lblAvisoAdiamento.ForeColor = System.Drawing.Color.Maroon
        Me.lblAvisoAdiamento.Location = New System.Drawing.Point(495, 76)
        Me.lblAvisoAdiamento.Name = "lblAvisoAdiamento"
        Me.lblAvisoAdiamento.Size = New System.Drawing.Size(44, 13)
        Me.lblAvisoAdiamento.TabIndex = 33
        '
        'cmbMotivoDaExclusao
        '
        Me.cmbMotivoDaExclusao.AllowDrag = False
        Me.cmbMotivoDaExclusao.CustomTemplate = "TemporarioComboBox"
        Me.cmbMotivoDaExclusao.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbMotivoDaExclusao.Enabled = False
        Me.cmbMotivoDaExclusao.FormattingEnabled = True
        Me.cmbMotivoDaExclusao.Location = New System.Drawing.Point(163, 71)
        Me.cmbMotivoDaExclusao.Name = "cmbMotivoDaExclusao"
        Me.cmbMotivoDaExclusao.Size = New System.Drawing.Size(285, 21)
        Me.cmbMotivoDaExclusao.TabIndex = 16
        '
        'ckbExcluirDaSeriacao
        '
        Me.ckbExcluirDaSeriacao.CustomTemplate = "TemporarioCheckBox"
        Me.ckbExcluirDaSeriacao.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbExcluirDaSeriacao.Location = New System.Drawing.Point(31, 73)
        Me.ckbExcluirDaSeriacao.Name = "ckbExcluirDaSeriacao"
        Me.ckbExcluirDaSeriacao.Size = New System.Drawing.Size(123, 18)
        Me.ckbExcluirDaSeriacao.TabIndex = 11
        Me.ckbExcluirDaSeriacao.Text = "Excluída da seriação"
        '
        'cmbAbonoFam
        '
        Me.cmbAbonoFam.AllowDrag = False
        Me.cmbAbonoFam.CustomTemplate = "TemporarioComboBox"
        Me.cmbAbonoFam.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbAbonoFam.FormattingEnabled = True
        Me.cmbAbonoFam.Location = New System.Drawing.Point(690, 70)
        Me.cmbAbonoFam.Name = "cmbAbonoFam"
        Me.cmbAbonoFam.Size = New System.Drawing.Size(79, 21)
        Me.cmbAbonoFam.TabIndex = 16
        '
        'ckbEncarregadoDelegadoNaoResidente
        '
        Me.ckbEncarregadoDelegadoNaoResidente.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.ckbEncarregadoDelegadoNaoResidente.AutoSize = True
        Me.ckbEncarregadoDelegadoNaoResidente.CustomTemplate = "TemporarioCheckBox"
        Me.ckbEncarregadoDelegadoNaoResidente.Location = New System.Drawing.Point(473, 44)
        Me.ckbEncarregadoDelegadoNaoResidente.Name = "ckbEncarregadoDelegadoNaoResidente"
        Me.ckbEncarregadoDelegadoNaoResidente.Size = New System.Drawing.Size(154, 17)
        Me.ckbEncarregadoDelegadoNaoResidente.TabIndex = 36
        Me.ckbEncarregadoDelegadoNaoResidente.Text = "EE delegado não residente"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.CustomTemplate = "TemporarioLegendas"
        Me.Label17.Location = New System.Drawing.Point(567, 74)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(149, 13)
        Me.Label17.TabIndex = 30
        Me.Label17.Text = "Escalão abono família"
        '
        'btnGuardar
        '
        Me.btnGuardar.CustomTemplate = "BTFlatFundoVermelho"
        Me.btnGuardar.Enabled = False
        Me.btnGuardar.Location = New System.Drawing.Point(743, 99)
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(167, 23)
        Me.btnGuardar.TabIndex = 35
        Me.btnGuardar.Text = "Guardar"
        '
        'cmbProveniencia
        '
        Me.cmbProveniencia.AllowDrag = False
        Me.cmbProveniencia.CustomTemplate = "TemporarioComboBox"
        Me.cmbProveniencia.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbProveniencia.FormattingEnabled = True
        Me.cmbProveniencia.Location = New System.Drawing.Point(163, 138)
        Me.cmbProveniencia.Name = "cmbProveniencia"
        Me.cmbProveniencia.Size = New System.Drawing.Size(263, 21)
        Me.cmbProveniencia.TabIndex = 16
        Me.cmbProveniencia.Visible = False
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.CustomTemplate = "TemporarioLegendas"
        Me.Label22.Location = New System.Drawing.Point(86, 143)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(149, 13)
        Me.Label22.TabIndex = 30
        Me.Label22.Text = "Proveniência"
        Me.Label22.Visible = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.ForeColor = System.Drawing.Color.Maroon
        Me.Label16.Location = New System.Drawing.Point(14, 5)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(44, 13)
        Me.Label16.TabIndex = 33
        Me.Label16.Text = "Esta ficha é única e é visível por todas as escolas a que a candidatura diz respeit" & _
            "o, bem como pelo município"
        '
        'grpOpcoes
        '
        Me.grpOpcoes.Controls.Add(Me.btCondicional)
        Me.grpOpcoes.Controls.Add(Me.btnAdiarIngresso)
        Me.grpOpcoes.Controls.Add(Me.btnAreaInfluencia)
        Me.grpOpcoes.Controls.Add(Me.dgEscolas)
        Me.grpOpcoes.Controls.Add(Me.btCondicionalSecundario)
        Me.grpOpcoes.CustomTemplate = "TemporarioTitulo"
        Me.grpOpcoes.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.grpOpcoes.Location = New System.Drawing.Point(9, 358)
        Me.grpOpcoes.Name = "grpOpcoes"
        Me.grpOpcoes.RightToLeft = Gizmox.WebGUI.Forms.RightToLeft.No
        Me.grpOpcoes.Size = New System.Drawing.Size(915, 187)
        Me.grpOpcoes.TabIndex = 34
        Me.grpOpcoes.TabStop = False
        Me.grpOpcoes.Text = "Opções"
        '
        'btCondicionalSecundario
        '
        Me.btCondicionalSecundario.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btCondicionalSecundario.CustomTemplate = "BTFlatFundoAzulClaro"
        Me.btCondicionalSecundario.Location = New System.Drawing.Point(185, 157)
        Me.btCondicionalSecundario.Name = "btCondicionalSecundario"
        Me.btCondicionalSecundario.Size = New System.Drawing.Size(241, 23)
        Me.btCondicionalSecundario.TabIndex = 35
        Me.btCondicionalSecundario.Text = "Adicionar opção para o curso que frequenta"
        Me.btCondicionalSecundario.Visible = False
        '
        'btCondicional
        '
        Me.btCondicional.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btCondicional.CustomTemplate = "BTFlatFundoAzulClaro"
        Me.btCondicional.Location = New System.Drawing.Point(185, 157)
        Me.btCondicional.Name = "btCondicional"
        Me.btCondicional.Size = New System.Drawing.Size(241, 23)
        Me.btCondicional.TabIndex = 35
        Me.btCondicional.Text = "Adicionar opção para o JI que frequenta"
        Me.btCondicional.Visible = False
        '
        'btnAreaInfluencia
        '
        Me.btnAreaInfluencia.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnAreaInfluencia.CustomTemplate = "BTFlatFundoAzulClaro"
        Me.btnAreaInfluencia.Enabled = False
        Me.btnAreaInfluencia.Location = New System.Drawing.Point(743, 158)
        Me.btnAreaInfluencia.Name = "btnAreaInfluencia"
        Me.btnAreaInfluencia.Size = New System.Drawing.Size(167, 23)
        Me.btnAreaInfluencia.TabIndex = 35
        Me.btnAreaInfluencia.Text = "Assinalar áreas de influência"
        '
        'ckbValidada
        '
        Me.ckbValidada.CustomTemplate = "TemporarioCheckBox"
        Me.ckbValidada.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbValidada.Location = New System.Drawing.Point(630, 5)
        Me.ckbValidada.Name = "ckbValidada"
        Me.ckbValidada.Size = New System.Drawing.Size(234, 17)
        Me.ckbValidada.TabIndex = 35
        Me.ckbValidada.Text = "Dados da candidatura verificados"
        '
        'JMunicipiosFichaDeCandidatura
        '
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Controls.Add(Me.pnlAnotacao)
        Me.Controls.Add(Me.ckbValidada)
        Me.Controls.Add(Me.grpOpcoes)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(933, 549)
        Me.Text = "FICHA DE CANDIDATURA"
        Me.Label1.ResumeLayout(False)
        CType(Me.dgEscolas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.lblIDMatricula.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.grpOpcoes.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
