<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JOpcoesListagemCandidatos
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
        Me.ckbPortal = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbContinuacao = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckb1Pref = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbExTardias = New Gizmox.WebGUI.Forms.CheckBox()
        Me.btImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.ckbTardio = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'ckbPortal
        '
        Me.ckbPortal.Checked = True
        Me.ckbPortal.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.ckbPortal.CustomTemplate = "TemporarioCheckBox"
        Me.ckbPortal.Location = New System.Drawing.Point(9, 9)
        Me.ckbPortal.Name = "ckbPortal"
        Me.ckbPortal.Size = New System.Drawing.Size(265, 17)
        Me.ckbPortal.TabIndex = 0
        Me.ckbPortal.Text = "Incluir candidaturas do Portal das Escolas"
        '
        'ckbContinuacao
        '
        Me.ckbContinuacao.Checked = True
        Me.ckbContinuacao.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.ckbContinuacao.CustomTemplate = "TemporarioCheckBox"
        Me.ckbContinuacao.Location = New System.Drawing.Point(9, 31)
        Me.ckbContinuacao.Name = "ckbContinuacao"
        Me.ckbContinuacao.Size = New System.Drawing.Size(265, 17)
        Me.ckbContinuacao.TabIndex = 0
        Me.ckbContinuacao.Text = "Incluir candidaturas dos alunos de continuação"
        '
        'ckb1Pref
        '
        Me.ckb1Pref.CustomTemplate = "TemporarioCheckBox"
        Me.ckb1Pref.Location = New System.Drawing.Point(9, 53)
        Me.ckb1Pref.Name = "ckb1Pref"
        Me.ckb1Pref.Size = New System.Drawing.Size(265, 17)
        Me.ckb1Pref.TabIndex = 0
        Me.ckb1Pref.Text = "Incluir só candidaturas de 1ª preferencia"
        '
        'ckbExTardias
        '
        Me.ckbExTardias.CustomTemplate = "TemporarioCheckBox"
        Me.ckbExTardias.Location = New System.Drawing.Point(9, 75)
        Me.ckbExTardias.Name = "ckbExTardias"
        Me.ckbExTardias.Size = New System.Drawing.Size(265, 17)
        Me.ckbExTardias.TabIndex = 0
        Me.ckbExTardias.Text = "Excluir candidaturas tardias"
        '
        'btImprimir
        '
        Me.btImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btImprimir.CustomTemplate = "BTFlatFundoAzulClaro"
        Me.btImprimir.Location = New System.Drawing.Point(200, 125)
        Me.btImprimir.Name = "btImprimir"
        Me.btImprimir.Size = New System.Drawing.Size(75, 23)
        Me.btImprimir.TabIndex = 1
        Me.btImprimir.Text = "Imprimir"
        '
        'ckbTardio
        '
        Me.ckbTardio.CustomTemplate = "TemporarioCheckBox"
        Me.ckbTardio.Location = New System.Drawing.Point(9, 97)
        Me.ckbTardio.Name = "ckbTardio"
        Me.ckbTardio.Size = New System.Drawing.Size(265, 17)
        Me.ckbTardio.TabIndex = 0
        Me.ckbTardio.Text = "Exibir coluna ""Tardia"""
        '
        'JOpcoesListagemCandidatos
        '
        Me.Controls.Add(Me.ckbTardio)
        Me.Controls.Add(Me.btImprimir)
        Me.Controls.Add(Me.ckbExTardias)
        Me.Controls.Add(Me.ckb1Pref)
        Me.Controls.Add(Me.ckbContinuacao)
        Me.Controls.Add(Me.ckbPortal)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(284, 157)
        Me.Text = "Opções"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ckbPortal As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckbContinuacao As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckb1Pref As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckbExTardias As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents btImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ckbTardio As Gizmox.WebGUI.Forms.CheckBox

End Class
