<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEditarAreasInfluencia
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
        Dim DataGridViewCellStyle6 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.Label2 = New Gizmox.WebGUI.Forms.Label()
        Me.Label3 = New Gizmox.WebGUI.Forms.Label()
        Me.txtMoradaResidenciaEncEdu = New Gizmox.WebGUI.Forms.TextBox()
        Me.txtMoradaTrabalhoEncEdu = New Gizmox.WebGUI.Forms.TextBox()
        Me.txtMoradaResidenciaAluno = New Gizmox.WebGUI.Forms.TextBox()
        Me.dg = New Gizmox.WebGUI.Forms.DataGridView()
        Me.colOpcao = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.colEscola = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.colREE = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.colEEE = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.colRA = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.btnGravar = New Gizmox.WebGUI.Forms.Button()
        Me.Label4 = New Gizmox.WebGUI.Forms.Label()
        CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.CustomTemplate = "TemporarioLegendas"
        Me.Label1.Location = New System.Drawing.Point(23, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Morada de residência do EE:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.CustomTemplate = "TemporarioLegendas"
        Me.Label2.Location = New System.Drawing.Point(29, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Morada do emprego do EE:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.CustomTemplate = "TemporarioLegendas"
        Me.Label3.Location = New System.Drawing.Point(9, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Morada de residência do aluno:"
        '
        'txtMoradaResidenciaEncEdu
        '
        Me.txtMoradaResidenciaEncEdu.AllowDrag = False
        Me.txtMoradaResidenciaEncEdu.CustomTemplate = "TemporarioTextBox"
        Me.txtMoradaResidenciaEncEdu.Location = New System.Drawing.Point(182, 6)
        Me.txtMoradaResidenciaEncEdu.Name = "txtMoradaResidenciaEncEdu"
        Me.txtMoradaResidenciaEncEdu.ReadOnly = True
        Me.txtMoradaResidenciaEncEdu.Size = New System.Drawing.Size(746, 20)
        Me.txtMoradaResidenciaEncEdu.TabIndex = 1
        '
        'txtMoradaTrabalhoEncEdu
        '
        Me.txtMoradaTrabalhoEncEdu.AllowDrag = False
        Me.txtMoradaTrabalhoEncEdu.CustomTemplate = "TemporarioTextBox"
        Me.txtMoradaTrabalhoEncEdu.Location = New System.Drawing.Point(182, 32)
        Me.txtMoradaTrabalhoEncEdu.Name = "txtMoradaTrabalhoEncEdu"
        Me.txtMoradaTrabalhoEncEdu.ReadOnly = True
        Me.txtMoradaTrabalhoEncEdu.Size = New System.Drawing.Size(746, 20)
        Me.txtMoradaTrabalhoEncEdu.TabIndex = 1
        '
        'txtMoradaResidenciaAluno
        '
        Me.txtMoradaResidenciaAluno.AllowDrag = False
        Me.txtMoradaResidenciaAluno.CustomTemplate = "TemporarioTextBox"
        Me.txtMoradaResidenciaAluno.Location = New System.Drawing.Point(182, 58)
        Me.txtMoradaResidenciaAluno.Name = "txtMoradaResidenciaAluno"
        Me.txtMoradaResidenciaAluno.ReadOnly = True
        Me.txtMoradaResidenciaAluno.Size = New System.Drawing.Size(746, 20)
        Me.txtMoradaResidenciaAluno.TabIndex = 1
        '
        'dg
        '
        Me.dg.AllowDrag = False
        Me.dg.AllowUserToAddRows = False
        Me.dg.AllowUserToDeleteRows = False
        Me.dg.AllowUserToOrderColumns = True
        Me.dg.Anchor = CType((((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.dg.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dg.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.colOpcao, Me.colEscola, Me.colREE, Me.colEEE, Me.colRA})
        Me.dg.CustomTemplate = "TemporarioNovoStyle"
        Me.dg.Location = New System.Drawing.Point(9, 117)
        Me.dg.Name = "dg"
        Me.dg.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dg.Size = New System.Drawing.Size(919, 203)
        Me.dg.TabIndex = 2
        Me.dg.UseInternalPaging = False
        '
        'colOpcao
        '
        DataGridViewCellStyle6.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.colOpcao.DefaultCellStyle = DataGridViewCellStyle6
        Me.colOpcao.HeaderText = "Opção"
        Me.colOpcao.Name = "colOpcao"
        Me.colOpcao.Width = 45
        '
        'colEscola
        '
        Me.colEscola.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle7.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.colEscola.DefaultCellStyle = DataGridViewCellStyle7
        Me.colEscola.HeaderText = "Escola"
        Me.colEscola.Name = "colEscola"
        '
        'colREE
        '
        DataGridViewCellStyle8.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle8.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.colREE.DefaultCellStyle = DataGridViewCellStyle8
        Me.colREE.HeaderText = "Residência do EE"
        Me.colREE.MinimumWidth = 120
        Me.colREE.Name = "colREE"
        Me.colREE.Width = 150
        '
        'colEEE
        '
        DataGridViewCellStyle9.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.colEEE.DefaultCellStyle = DataGridViewCellStyle9
        Me.colEEE.HeaderText = "Emprego do EE"
        Me.colEEE.MinimumWidth = 120
        Me.colEEE.Name = "colEEE"
        Me.colEEE.Width = 150
        '
        'colRA
        '
        DataGridViewCellStyle10.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle10.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.colRA.DefaultCellStyle = DataGridViewCellStyle10
        Me.colRA.HeaderText = "Residência do aluno"
        Me.colRA.MinimumWidth = 120
        Me.colRA.Name = "colRA"
        Me.colRA.Width = 150
        '
        'btnGravar
        '
        Me.btnGravar.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnGravar.BackColor = System.Drawing.Color.White
        Me.btnGravar.CustomTemplate = "BtGravarGrandeInativo"
        Me.btnGravar.Enabled = False
        Me.btnGravar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGravar.Location = New System.Drawing.Point(856, 313)
        Me.btnGravar.Name = "btnGravar"
        Me.btnGravar.Size = New System.Drawing.Size(72, 29)
        Me.btnGravar.TabIndex = 3
        Me.btnGravar.Text = "G"
        '
        'Label4
        '
        Me.Label4.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Black)
        Me.Label4.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(476, 95)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(452, 23)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "É da área de influência da escola?"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'JEditarAreasInfluencia
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.dg)
        Me.Controls.Add(Me.txtMoradaResidenciaAluno)
        Me.Controls.Add(Me.txtMoradaTrabalhoEncEdu)
        Me.Controls.Add(Me.txtMoradaResidenciaEncEdu)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Size = New System.Drawing.Size(940, 329)
        Me.Text = "ÁREAS DE INFLUÊNCIA"
        CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label2 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label3 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtMoradaResidenciaEncEdu As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents txtMoradaTrabalhoEncEdu As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents txtMoradaResidenciaAluno As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents dg As Gizmox.WebGUI.Forms.DataGridView
    Private WithEvents btnGravar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents colOpcao As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEscola As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colREE As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEEE As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRA As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label4 As Gizmox.WebGUI.Forms.Label
End Class
