<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JAdicionarEscolaCandidatura
    Inherits InovarMais.Core.Web.FormBase

    'Form substitui o descarte para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmbEscola = New Gizmox.WebGUI.Forms.ComboBox()
        Me.Label2 = New Gizmox.WebGUI.Forms.Label()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.cmbAgrupamento = New Gizmox.WebGUI.Forms.ComboBox()
        Me.Label7 = New Gizmox.WebGUI.Forms.Label()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.Label4 = New Gizmox.WebGUI.Forms.Label()
        Me.Label6 = New Gizmox.WebGUI.Forms.Label()
        Me.cmbCurso = New Gizmox.WebGUI.Forms.ComboBox()
        Me.dg = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtDisciplinas = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.ckb = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.btnGuardar = New Gizmox.WebGUI.Forms.Button()
        Me.Label19 = New Gizmox.WebGUI.Forms.Label()
        Me.cmbAno = New Gizmox.WebGUI.Forms.ComboBox()
        CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbEscola
        '
        Me.cmbEscola.AllowDrag = False
        Me.cmbEscola.CustomTemplate = "TemporarioComboBox"
        Me.cmbEscola.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbEscola.FormattingEnabled = True
        Me.cmbEscola.Location = New System.Drawing.Point(14, 76)
        Me.cmbEscola.Name = "cmbEscola"
        Me.cmbEscola.Size = New System.Drawing.Size(425, 21)
        Me.cmbEscola.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.CustomTemplate = "TemporarioLegendas"
        Me.Label2.Location = New System.Drawing.Point(11, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Escola"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.CustomTemplate = "TemporarioLegendas"
        Me.Label1.Location = New System.Drawing.Point(11, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Agrupamento"
        '
        'cmbAgrupamento
        '
        Me.cmbAgrupamento.AllowDrag = False
        Me.cmbAgrupamento.CustomTemplate = "TemporarioComboBox"
        Me.cmbAgrupamento.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbAgrupamento.FormattingEnabled = True
        Me.cmbAgrupamento.Location = New System.Drawing.Point(14, 28)
        Me.cmbAgrupamento.Name = "cmbAgrupamento"
        Me.cmbAgrupamento.Size = New System.Drawing.Size(425, 21)
        Me.cmbAgrupamento.TabIndex = 2
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(362, 140)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(35, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Curso"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.CustomTemplate = "TemporarioLegendas"
        Me.Label4.Location = New System.Drawing.Point(11, 148)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Curso"
        '
        'Label6
        '
        Me.Label6.Anchor = Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left
        Me.Label6.AutoSize = True
        Me.Label6.CustomTemplate = "TemporarioLegendas"
        Me.Label6.Location = New System.Drawing.Point(11, 198)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Disciplinas pretendidas"
        '
        'cmbCurso
        '
        Me.cmbCurso.AllowDrag = False
        Me.cmbCurso.CustomTemplate = "TemporarioComboBox"
        Me.cmbCurso.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbCurso.FormattingEnabled = True
        Me.cmbCurso.Location = New System.Drawing.Point(14, 167)
        Me.cmbCurso.Name = "cmbCurso"
        Me.cmbCurso.Size = New System.Drawing.Size(425, 21)
        Me.cmbCurso.TabIndex = 2
        '
        'dg
        '
        Me.dg.AllowDrag = False
        Me.dg.AllowUserToAddRows = False
        Me.dg.AllowUserToDeleteRows = False
        Me.dg.AllowUserToResizeColumns = False
        Me.dg.AllowUserToResizeRows = False
        Me.dg.Anchor = Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left
        Me.dg.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dg.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtDisciplinas, Me.ckb})
        Me.dg.CustomTemplate = "TemporarioNovoStyle"
        Me.dg.Location = New System.Drawing.Point(14, 216)
        Me.dg.Name = "dg"
        Me.dg.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dg.Size = New System.Drawing.Size(425, 116)
        Me.dg.TabIndex = 3
        '
        'dgtDisciplinas
        '
        Me.dgtDisciplinas.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgtDisciplinas.HeaderText = "Disciplinas"
        Me.dgtDisciplinas.Name = "dgtDisciplinas"
        '
        'ckb
        '
        Me.ckb.HeaderText = " "
        Me.ckb.Name = "ckb"
        Me.ckb.Width = 30
        '
        'btnGuardar
        '
        Me.btnGuardar.Anchor = Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left
        Me.btnGuardar.CustomTemplate = "BTFlatFundoVermelho"
        Me.btnGuardar.Location = New System.Drawing.Point(332, 342)
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(107, 23)
        Me.btnGuardar.TabIndex = 35
        Me.btnGuardar.Text = "Guardar"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.CustomTemplate = "TemporarioLegendas"
        Me.Label19.Location = New System.Drawing.Point(11, 103)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(73, 13)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "Ano curricular"
        '
        'cmbAno
        '
        Me.cmbAno.AllowDrag = False
        Me.cmbAno.CustomTemplate = "TemporarioComboBox"
        Me.cmbAno.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbAno.FormattingEnabled = True
        Me.cmbAno.Location = New System.Drawing.Point(14, 121)
        Me.cmbAno.Name = "cmbAno"
        Me.cmbAno.Size = New System.Drawing.Size(425, 21)
        Me.cmbAno.TabIndex = 2
        '
        'JAdicionarEscolaCandidatura
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Controls.Add(Me.cmbAno)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.btnGuardar)
        Me.Controls.Add(Me.dg)
        Me.Controls.Add(Me.cmbCurso)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmbEscola)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbAgrupamento)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(451, 374)
        Me.Text = "Configurar a candidatura"
        CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbEscola As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents Label2 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cmbAgrupamento As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents Label7 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents Label4 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label6 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cmbCurso As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents dg As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtDisciplinas As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ckb As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents btnGuardar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents Label19 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cmbAno As Gizmox.WebGUI.Forms.ComboBox
End Class
