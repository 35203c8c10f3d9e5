<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JPesquisaCandidaturaPortal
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
        Me.txtNumCand = New Gizmox.WebGUI.Forms.TextBox()
        Me.btnGuardar = New Gizmox.WebGUI.Forms.Button()
        Me.Label17 = New Gizmox.WebGUI.Forms.Label()
        Me.lblNome = New Gizmox.WebGUI.Forms.Label()
        Me.btnFiltro = New Gizmox.WebGUI.Forms.Button()
        Me.SuspendLayout()
        '
        'txtNumCand
        '
        Me.txtNumCand.AllowDrag = False
        Me.txtNumCand.Location = New System.Drawing.Point(76, 12)
        Me.txtNumCand.Name = "txtNumCand"
        Me.txtNumCand.Size = New System.Drawing.Size(100, 20)
        Me.txtNumCand.TabIndex = 0
        '
        'btnGuardar
        '
        Me.btnGuardar.CustomTemplate = "BTFlatFundoVermelho"
        Me.btnGuardar.Enabled = False
        Me.btnGuardar.Location = New System.Drawing.Point(408, 42)
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(167, 23)
        Me.btnGuardar.TabIndex = 35
        Me.btnGuardar.Text = "Guardar"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.CustomTemplate = "TemporarioLegendas"
        Me.Label17.Location = New System.Drawing.Point(9, 15)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(149, 13)
        Me.Label17.TabIndex = 30
        Me.Label17.Text = "N.º portal"
        '
        'lblNome
        '
        Me.lblNome.AutoSize = True
        Me.lblNome.CustomTemplate = "TemporarioLegendas"
        Me.lblNome.Location = New System.Drawing.Point(73, 47)
        Me.lblNome.Name = "lblNome"
        Me.lblNome.Size = New System.Drawing.Size(149, 13)
        Me.lblNome.TabIndex = 30
        '
        'btnFiltro
        '
        Me.btnFiltro.BackColor = System.Drawing.Color.White
        Me.btnFiltro.CustomTemplate = "btPesquisar"
        Me.btnFiltro.ForeColor = System.Drawing.Color.Blue
        Me.btnFiltro.Location = New System.Drawing.Point(185, 9)
        Me.btnFiltro.Name = "btnFiltro"
        Me.btnFiltro.Size = New System.Drawing.Size(25, 25)
        Me.btnFiltro.TabIndex = 5
        Me.btnFiltro.Text = "Filtrar"
        '
        'JPesquisaCandidaturaPortal
        '
        Me.Controls.Add(Me.btnFiltro)
        Me.Controls.Add(Me.lblNome)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.btnGuardar)
        Me.Controls.Add(Me.txtNumCand)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(584, 74)
        Me.Text = "Pesquisa de candidaturas"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtNumCand As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents btnGuardar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents Label17 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents lblNome As Gizmox.WebGUI.Forms.Label
    Friend WithEvents btnFiltro As Gizmox.WebGUI.Forms.Button
End Class
