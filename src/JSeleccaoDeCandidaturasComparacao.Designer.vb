<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JSeleccaoDeCandidaturasComparacao
    Inherits InovarMais.Core.Web.FormBase

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim dataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.Label2 = New Gizmox.WebGUI.Forms.Label()
        Me.cmbEscolas = New Gizmox.WebGUI.Forms.ComboBox()
        Me.dgCandidaturas = New Gizmox.WebGUI.Forms.DataGridView()
        Me.colNome = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.colNIF = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.colPrioridade = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.colSelCan = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.btnComprar = New Gizmox.WebGUI.Forms.Button()
        Me.cmbCurso = New Gizmox.WebGUI.Forms.ComboBox()
        Me.Label3 = New Gizmox.WebGUI.Forms.Label()
        CType(Me.dgCandidaturas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.CustomTemplate = "TemporarioLegendasLeft"
        Me.Label2.Location = New System.Drawing.Point(13, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Escola"
        '
        'cmbEscolas
        '
        Me.cmbEscolas.AllowDrag = False
        Me.cmbEscolas.CustomTemplate = "TemporarioComboBox"
        Me.cmbEscolas.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbEscolas.FormattingEnabled = True
        Me.cmbEscolas.Location = New System.Drawing.Point(60, 9)
        Me.cmbEscolas.Name = "cmbEscolas"
        Me.cmbEscolas.Size = New System.Drawing.Size(374, 21)
        Me.cmbEscolas.TabIndex = 2
        '
        'dgCandidaturas
        '
        Me.dgCandidaturas.AllowDrag = False
        Me.dgCandidaturas.AllowUserToAddRows = False
        Me.dgCandidaturas.AllowUserToDeleteRows = False
        Me.dgCandidaturas.AllowUserToOrderColumns = True
        Me.dgCandidaturas.AllowUserToResizeColumns = False
        Me.dgCandidaturas.AllowUserToResizeRows = False
        Me.dgCandidaturas.Anchor = CType((((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.dgCandidaturas.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgCandidaturas.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.colNome, Me.colNIF, Me.colPrioridade, Me.colSelCan})
        Me.dgCandidaturas.CustomTemplate = "TemporarioNovoStyle"
        Me.dgCandidaturas.Location = New System.Drawing.Point(9, 66)
        Me.dgCandidaturas.Name = "dgCandidaturas"
        Me.dgCandidaturas.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgCandidaturas.Size = New System.Drawing.Size(643, 376)
        Me.dgCandidaturas.TabIndex = 3
        Me.dgCandidaturas.UseInternalPaging = False
        '
        'colNome
        '
        Me.colNome.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        dataGridViewCellStyle1.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleLeft
        dataGridViewCellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.colNome.DefaultCellStyle = dataGridViewCellStyle1
        Me.colNome.HeaderText = "Nome"
        Me.colNome.Name = "colNome"
        Me.colNome.ReadOnly = True
        '
        'colNIF
        '
        dataGridViewCellStyle2.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        dataGridViewCellStyle2.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.colNIF.DefaultCellStyle = dataGridViewCellStyle2
        Me.colNIF.HeaderText = "NIF"
        Me.colNIF.Name = "colNIF"
        Me.colNIF.ReadOnly = True
        Me.colNIF.Width = 80
        '
        'colPrioridade
        '
        dataGridViewCellStyle3.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        dataGridViewCellStyle3.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.colPrioridade.DefaultCellStyle = dataGridViewCellStyle3
        Me.colPrioridade.HeaderText = "Opção"
        Me.colPrioridade.Name = "colPrioridade"
        Me.colPrioridade.ReadOnly = True
        Me.colPrioridade.Width = 65
        '
        'colSelCan
        '
        Me.colSelCan.HeaderText = " "
        Me.colSelCan.Name = "colSelCan"
        Me.colSelCan.Width = 25
        '
        'btnComprar
        '
        Me.btnComprar.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnComprar.BackColor = System.Drawing.Color.White
        Me.btnComprar.CustomTemplate = "BTFlatFundoAzulClaro"
        Me.btnComprar.Enabled = False
        Me.btnComprar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnComprar.Location = New System.Drawing.Point(533, 33)
        Me.btnComprar.Name = "btnComprar"
        Me.btnComprar.Size = New System.Drawing.Size(119, 23)
        Me.btnComprar.TabIndex = 3
        Me.btnComprar.Text = "Comparar"
        '
        'cmbCurso
        '
        Me.cmbCurso.AllowDrag = False
        Me.cmbCurso.CustomTemplate = "TemporarioComboBox"
        Me.cmbCurso.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbCurso.FormattingEnabled = True
        Me.cmbCurso.Location = New System.Drawing.Point(60, 39)
        Me.cmbCurso.Name = "cmbCurso"
        Me.cmbCurso.Size = New System.Drawing.Size(374, 21)
        Me.cmbCurso.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.CustomTemplate = "TemporarioLegendasLeft"
        Me.Label3.Location = New System.Drawing.Point(15, 43)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Curso"
        '
        'JSeleccaoDeCandidaturasComparacao
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmbCurso)
        Me.Controls.Add(Me.btnComprar)
        Me.Controls.Add(Me.dgCandidaturas)
        Me.Controls.Add(Me.cmbEscolas)
        Me.Controls.Add(Me.Label2)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(661, 451)
        Me.Text = "Comparador de candidaturas"
        CType(Me.dgCandidaturas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label2 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cmbEscolas As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents dgCandidaturas As Gizmox.WebGUI.Forms.DataGridView
    Private WithEvents btnComprar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents colNome As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNIF As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPrioridade As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSelCan As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents cmbCurso As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents Label3 As Gizmox.WebGUI.Forms.Label
End Class
