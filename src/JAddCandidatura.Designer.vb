<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JAddCandidatura
    Inherits InovarMais.Core.Web.FormBase

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Web Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: O procedimento a seguir é exigido pelo Web Form Designer
    'Ele pode ser modificado usando o Web Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle
        Me.Label3 = New Gizmox.WebGUI.Forms.Label
        Me.Label4 = New Gizmox.WebGUI.Forms.Label
        Me.Label5 = New Gizmox.WebGUI.Forms.Label
        Me.Label6 = New Gizmox.WebGUI.Forms.Label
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
        Me.dgEscolas = New Gizmox.WebGUI.Forms.DataGridView
        Me.dgtOpcao = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtEscola = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtCurso = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtOpcoes = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.dgtUp = New Gizmox.WebGUI.Forms.DataGridViewImageColumn
        Me.dgtDown = New Gizmox.WebGUI.Forms.DataGridViewImageColumn
        Me.dgtEditar = New Gizmox.WebGUI.Forms.DataGridViewImageColumn
        Me.dgtApagar = New Gizmox.WebGUI.Forms.DataGridViewImageColumn
        Me.Panel1 = New Gizmox.WebGUI.Forms.Panel
        Me.Label21 = New Gizmox.WebGUI.Forms.Label
        Me.RadioButton1 = New Gizmox.WebGUI.Forms.RadioButton
        Me.Label2 = New Gizmox.WebGUI.Forms.Label
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip
        Me.txtDtnNascimento = New Gizmox.WebGUI.Forms.MaskedTextBox
        Me.btNovo = New Gizmox.WebGUI.Forms.Button
        Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox
        Me.Label1 = New Gizmox.WebGUI.Forms.Label
        Me.GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox
        Me.btnGuardar = New Gizmox.WebGUI.Forms.Button
        Me.grpOpcoes = New Gizmox.WebGUI.Forms.GroupBox
        Me.cmbAno = New Gizmox.WebGUI.Forms.ComboBox
        Me.Label19 = New Gizmox.WebGUI.Forms.Label
        CType(Me.dgEscolas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grpOpcoes.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.CustomTemplate = "TemporarioLegendas"
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label3.Location = New System.Drawing.Point(82, 82)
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
        Me.Label4.Location = New System.Drawing.Point(27, 166)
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
        Me.Label5.Location = New System.Drawing.Point(74, 111)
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
        Me.Label6.Location = New System.Drawing.Point(42, 140)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Código postal"
        '
        'txtDocIndAluno
        '
        Me.txtDocIndAluno.AllowDrag = False
        Me.txtDocIndAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtDocIndAluno.Location = New System.Drawing.Point(123, 20)
        Me.txtDocIndAluno.Name = "txtDocIndAluno"
        Me.txtDocIndAluno.Size = New System.Drawing.Size(196, 20)
        Me.txtDocIndAluno.TabIndex = 3
        '
        'txtNomeAluno
        '
        Me.txtNomeAluno.AllowDrag = False
        Me.txtNomeAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtNomeAluno.Location = New System.Drawing.Point(123, 78)
        Me.txtNomeAluno.Name = "txtNomeAluno"
        Me.txtNomeAluno.Size = New System.Drawing.Size(325, 20)
        Me.txtNomeAluno.TabIndex = 4
        '
        'txtMoradaAluno
        '
        Me.txtMoradaAluno.AllowDrag = False
        Me.txtMoradaAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtMoradaAluno.Location = New System.Drawing.Point(123, 107)
        Me.txtMoradaAluno.Name = "txtMoradaAluno"
        Me.txtMoradaAluno.Size = New System.Drawing.Size(325, 20)
        Me.txtMoradaAluno.TabIndex = 5
        '
        'txtCodPostalAluno
        '
        Me.txtCodPostalAluno.AllowDrag = False
        Me.txtCodPostalAluno.CustomStyle = "Masked"
        Me.txtCodPostalAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtCodPostalAluno.Location = New System.Drawing.Point(123, 136)
        Me.txtCodPostalAluno.Mask = "0000-000"
        Me.txtCodPostalAluno.Name = "txtCodPostalAluno"
        Me.txtCodPostalAluno.Size = New System.Drawing.Size(72, 20)
        Me.txtCodPostalAluno.TabIndex = 6
        '
        'txtLocalidadeAluno
        '
        Me.txtLocalidadeAluno.AllowDrag = False
        Me.txtLocalidadeAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtLocalidadeAluno.Location = New System.Drawing.Point(201, 136)
        Me.txtLocalidadeAluno.Name = "txtLocalidadeAluno"
        Me.txtLocalidadeAluno.Size = New System.Drawing.Size(247, 20)
        Me.txtLocalidadeAluno.TabIndex = 7
        '
        'txtNomeEE
        '
        Me.txtNomeEE.AllowDrag = False
        Me.txtNomeEE.CustomTemplate = "TemporarioTextBox"
        Me.txtNomeEE.Location = New System.Drawing.Point(108, 50)
        Me.txtNomeEE.Name = "txtNomeEE"
        Me.txtNomeEE.Size = New System.Drawing.Size(325, 20)
        Me.txtNomeEE.TabIndex = 19
        '
        'txtDocIndEE
        '
        Me.txtDocIndEE.AllowDrag = False
        Me.txtDocIndEE.CustomTemplate = "TemporarioTextBox"
        Me.txtDocIndEE.Location = New System.Drawing.Point(308, 22)
        Me.txtDocIndEE.Name = "txtDocIndEE"
        Me.txtDocIndEE.Size = New System.Drawing.Size(125, 20)
        Me.txtDocIndEE.TabIndex = 18
        '
        'cmbDocIdenEE
        '
        Me.cmbDocIdenEE.AllowDrag = False
        Me.cmbDocIdenEE.CustomTemplate = "TemporarioComboBox"
        Me.cmbDocIdenEE.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbDocIdenEE.FormattingEnabled = True
        Me.cmbDocIdenEE.Location = New System.Drawing.Point(108, 21)
        Me.cmbDocIdenEE.Name = "cmbDocIdenEE"
        Me.cmbDocIdenEE.Size = New System.Drawing.Size(196, 21)
        Me.cmbDocIdenEE.TabIndex = 17
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.CustomTemplate = "TemporarioLegendas"
        Me.Label10.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label10.Location = New System.Drawing.Point(65, 54)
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
        Me.txtLocalidadeResidenciaEE.Location = New System.Drawing.Point(186, 106)
        Me.txtLocalidadeResidenciaEE.Name = "txtLocalidadeResidenciaEE"
        Me.txtLocalidadeResidenciaEE.Size = New System.Drawing.Size(247, 20)
        Me.txtLocalidadeResidenciaEE.TabIndex = 22
        '
        'txtCodPostalResidenciaEE
        '
        Me.txtCodPostalResidenciaEE.AllowDrag = False
        Me.txtCodPostalResidenciaEE.CustomStyle = "Masked"
        Me.txtCodPostalResidenciaEE.CustomTemplate = "TemporarioTextBox"
        Me.txtCodPostalResidenciaEE.Location = New System.Drawing.Point(108, 106)
        Me.txtCodPostalResidenciaEE.Mask = "0000-000"
        Me.txtCodPostalResidenciaEE.Name = "txtCodPostalResidenciaEE"
        Me.txtCodPostalResidenciaEE.Size = New System.Drawing.Size(72, 20)
        Me.txtCodPostalResidenciaEE.TabIndex = 21
        '
        'txtMoradaResidenciaEE
        '
        Me.txtMoradaResidenciaEE.AllowDrag = False
        Me.txtMoradaResidenciaEE.CustomTemplate = "TemporarioTextBox"
        Me.txtMoradaResidenciaEE.Location = New System.Drawing.Point(108, 78)
        Me.txtMoradaResidenciaEE.Name = "txtMoradaResidenciaEE"
        Me.txtMoradaResidenciaEE.Size = New System.Drawing.Size(325, 20)
        Me.txtMoradaResidenciaEE.TabIndex = 20
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.CustomTemplate = "TemporarioLegendas"
        Me.Label12.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label12.Location = New System.Drawing.Point(26, 110)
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
        Me.Label13.Location = New System.Drawing.Point(4, 82)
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
        Me.Label14.Location = New System.Drawing.Point(10, 138)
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
        Me.Label15.Location = New System.Drawing.Point(26, 166)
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
        Me.txtMoradaEmpregoEE.Location = New System.Drawing.Point(108, 134)
        Me.txtMoradaEmpregoEE.Name = "txtMoradaEmpregoEE"
        Me.txtMoradaEmpregoEE.Size = New System.Drawing.Size(325, 20)
        Me.txtMoradaEmpregoEE.TabIndex = 24
        '
        'txtCodPostalEmpregoEE
        '
        Me.txtCodPostalEmpregoEE.AllowDrag = False
        Me.txtCodPostalEmpregoEE.CustomStyle = "Masked"
        Me.txtCodPostalEmpregoEE.CustomTemplate = "TemporarioTextBox"
        Me.txtCodPostalEmpregoEE.Location = New System.Drawing.Point(108, 162)
        Me.txtCodPostalEmpregoEE.Mask = "0000-000"
        Me.txtCodPostalEmpregoEE.Name = "txtCodPostalEmpregoEE"
        Me.txtCodPostalEmpregoEE.Size = New System.Drawing.Size(72, 20)
        Me.txtCodPostalEmpregoEE.TabIndex = 25
        '
        'txtLocalidadeEmpregoEE
        '
        Me.txtLocalidadeEmpregoEE.AllowDrag = False
        Me.txtLocalidadeEmpregoEE.CustomTemplate = "TemporarioTextBox"
        Me.txtLocalidadeEmpregoEE.Location = New System.Drawing.Point(186, 162)
        Me.txtLocalidadeEmpregoEE.Name = "txtLocalidadeEmpregoEE"
        Me.txtLocalidadeEmpregoEE.Size = New System.Drawing.Size(247, 20)
        Me.txtLocalidadeEmpregoEE.TabIndex = 26
        '
        'dgEscolas
        '
        Me.dgEscolas.AllowDrag = False
        Me.dgEscolas.AllowUserToAddRows = False
        Me.dgEscolas.AllowUserToDeleteRows = False
        Me.dgEscolas.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
                    Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.dgEscolas.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgEscolas.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtOpcao, Me.dgtEscola, Me.dgtCurso, Me.dgtOpcoes, Me.dgtUp, Me.dgtDown, Me.dgtEditar, Me.dgtApagar})
        Me.dgEscolas.CustomTemplate = "TemporarioNovoStyle"
        Me.dgEscolas.Location = New System.Drawing.Point(4, 38)
        Me.dgEscolas.Name = "dgEscolas"
        Me.dgEscolas.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgEscolas.Size = New System.Drawing.Size(906, 122)
        Me.dgEscolas.TabIndex = 9
        '
        'dgtOpcao
        '
        DataGridViewCellStyle1.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtOpcao.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgtOpcao.HeaderText = "Opção"
        Me.dgtOpcao.Name = "dgtOpcao"
        Me.dgtOpcao.ReadOnly = True
        Me.dgtOpcao.Width = 45
        '
        'dgtEscola
        '
        Me.dgtEscola.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgtEscola.HeaderText = "Escola"
        Me.dgtEscola.Name = "dgtEscola"
        Me.dgtEscola.ReadOnly = True
        '
        'dgtCurso
        '
        Me.dgtCurso.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgtCurso.HeaderText = "Curso"
        Me.dgtCurso.Name = "dgtCurso"
        Me.dgtCurso.ReadOnly = True
        '
        'dgtOpcoes
        '
        Me.dgtOpcoes.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgtOpcoes.HeaderText = "Opções"
        Me.dgtOpcoes.Name = "dgtOpcoes"
        Me.dgtOpcoes.ReadOnly = True
        '
        'dgtUp
        '
        Me.dgtUp.HeaderText = " "
        Me.dgtUp.Name = "dgtUp"
        Me.dgtUp.Width = 25
        '
        'dgtDown
        '
        Me.dgtDown.HeaderText = " "
        Me.dgtDown.Name = "dgtDown"
        Me.dgtDown.Width = 25
        '
        'dgtEditar
        '
        Me.dgtEditar.HeaderText = " "
        Me.dgtEditar.Name = "dgtEditar"
        Me.dgtEditar.ReadOnly = True
        Me.dgtEditar.Width = 25
        '
        'dgtApagar
        '
        Me.dgtApagar.HeaderText = " "
        Me.dgtApagar.Name = "dgtApagar"
        Me.dgtApagar.Width = 25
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
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.CustomTemplate = "TemporarioLegendas"
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label2.Location = New System.Drawing.Point(25, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Doc. identificação"
        '
        'txtDtnNascimento
        '
        Me.txtDtnNascimento.AllowDrag = False
        Me.txtDtnNascimento.CustomStyle = "Masked"
        Me.txtDtnNascimento.CustomTemplate = "TemporarioTextBox"
        Me.txtDtnNascimento.Location = New System.Drawing.Point(123, 162)
        Me.txtDtnNascimento.Mask = "##-##-####"
        Me.txtDtnNascimento.Name = "txtDtnNascimento"
        Me.txtDtnNascimento.Size = New System.Drawing.Size(72, 20)
        Me.txtDtnNascimento.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.txtDtnNascimento, "dia - mês - ano")
        '
        'btNovo
        '
        Me.btNovo.BackColor = System.Drawing.Color.White
        Me.btNovo.CustomTemplate = "BtAdicionar_Style"
        Me.btNovo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btNovo.ForeColor = System.Drawing.Color.Blue
        Me.btNovo.Location = New System.Drawing.Point(890, 14)
        Me.btNovo.Name = "btNovo"
        Me.btNovo.Size = New System.Drawing.Size(20, 20)
        Me.btNovo.TabIndex = 2
        Me.btNovo.Text = "+"
        Me.ToolTip1.SetToolTip(Me.btNovo, "Novo registo")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtDtnNascimento)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtDocIndAluno)
        Me.GroupBox1.Controls.Add(Me.txtNomeAluno)
        Me.GroupBox1.Controls.Add(Me.txtMoradaAluno)
        Me.GroupBox1.Controls.Add(Me.txtCodPostalAluno)
        Me.GroupBox1.Controls.Add(Me.txtLocalidadeAluno)
        Me.GroupBox1.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(9, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(458, 192)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dados do aluno"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.CustomTemplate = "TemporarioLegendas"
        Me.Label1.ForeColor = System.Drawing.Color.DarkRed
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label1.Location = New System.Drawing.Point(120, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Se não introduzir NIF será gerado um código interno ao guardar"
        '
        'GroupBox2
        '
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
        Me.GroupBox2.Location = New System.Drawing.Point(476, 9)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(447, 192)
        Me.GroupBox2.TabIndex = 29
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Dados do encarregado de educação"
        '
        'btnGuardar
        '
        Me.btnGuardar.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnGuardar.CustomTemplate = "BTFlatFundoVermelho"
        Me.btnGuardar.Location = New System.Drawing.Point(756, 381)
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(167, 23)
        Me.btnGuardar.TabIndex = 35
        Me.btnGuardar.Text = "Guardar"
        '
        'grpOpcoes
        '
        Me.grpOpcoes.Controls.Add(Me.Label19)
        Me.grpOpcoes.Controls.Add(Me.cmbAno)
        Me.grpOpcoes.Controls.Add(Me.btNovo)
        Me.grpOpcoes.Controls.Add(Me.dgEscolas)
        Me.grpOpcoes.CustomTemplate = "TemporarioTitulo"
        Me.grpOpcoes.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.grpOpcoes.Location = New System.Drawing.Point(9, 206)
        Me.grpOpcoes.Name = "grpOpcoes"
        Me.grpOpcoes.RightToLeft = Gizmox.WebGUI.Forms.RightToLeft.No
        Me.grpOpcoes.Size = New System.Drawing.Size(915, 167)
        Me.grpOpcoes.TabIndex = 34
        Me.grpOpcoes.TabStop = False
        Me.grpOpcoes.Text = "Opções"
        '
        'cmbAno
        '
        Me.cmbAno.AllowDrag = False
        Me.cmbAno.CustomTemplate = "TemporarioComboBox"
        Me.cmbAno.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbAno.FormattingEnabled = True
        Me.cmbAno.Location = New System.Drawing.Point(156, 12)
        Me.cmbAno.Name = "cmbAno"
        Me.cmbAno.Size = New System.Drawing.Size(292, 21)
        Me.cmbAno.TabIndex = 2
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.CustomTemplate = "TemporarioLegendas"
        Me.Label19.Location = New System.Drawing.Point(9, 15)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(73, 13)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "Ano em que esteve inscrito"
        '
        'JAddCandidatura
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Controls.Add(Me.btnGuardar)
        Me.Controls.Add(Me.grpOpcoes)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(933, 413)
        Me.Text = "FICHA DE CANDIDATURA"
        CType(Me.dgEscolas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.grpOpcoes.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label3 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label4 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label5 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label6 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtDocIndAluno As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents txtNomeAluno As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents txtMoradaAluno As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents txtCodPostalAluno As Gizmox.WebGUI.Forms.MaskedTextBox
    Friend WithEvents txtLocalidadeAluno As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents txtNomeEE As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents txtDocIndEE As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents cmbDocIdenEE As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents Label10 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label11 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtLocalidadeResidenciaEE As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents txtCodPostalResidenciaEE As Gizmox.WebGUI.Forms.MaskedTextBox
    Friend WithEvents txtMoradaResidenciaEE As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label12 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label13 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label14 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label15 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtMoradaEmpregoEE As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents txtCodPostalEmpregoEE As Gizmox.WebGUI.Forms.MaskedTextBox
    Friend WithEvents txtLocalidadeEmpregoEE As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents dgEscolas As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtOpcao As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtEscola As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtCurso As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtOpcoes As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtEditar As Gizmox.WebGUI.Forms.DataGridViewImageColumn
    Friend WithEvents Panel1 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents Label21 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents RadioButton1 As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents Label2 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents GroupBox2 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents txtDtnNascimento As Gizmox.WebGUI.Forms.MaskedTextBox
    Friend WithEvents grpOpcoes As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents btnGuardar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Private WithEvents btNovo As Gizmox.WebGUI.Forms.Button
    Friend WithEvents dgtApagar As Gizmox.WebGUI.Forms.DataGridViewImageColumn
    Friend WithEvents dgtUp As Gizmox.WebGUI.Forms.DataGridViewImageColumn
    Friend WithEvents dgtDown As Gizmox.WebGUI.Forms.DataGridViewImageColumn
    Friend WithEvents Label19 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cmbAno As Gizmox.WebGUI.Forms.ComboBox
End Class
