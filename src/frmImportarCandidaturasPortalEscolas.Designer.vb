<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportarCandidaturasPortalEscolas
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Web Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.btnImport = New Gizmox.WebGUI.Forms.Button()
        Me.lnkXml = New Gizmox.WebGUI.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(259, 39)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Importação de ficheiros de candidatos do Portal das Matrículas"
        '
        'btnImport
        '
        Me.btnImport.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnImport.Enabled = False
        Me.btnImport.Location = New System.Drawing.Point(197, 55)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(71, 25)
        Me.btnImport.TabIndex = 2
        Me.btnImport.Text = "Importar"
        '
        'lnkXml
        '
        Me.lnkXml.AutoSize = True
        Me.lnkXml.ClientMode = False
        Me.lnkXml.LinkColor = System.Drawing.Color.Blue
        Me.lnkXml.Location = New System.Drawing.Point(9, 58)
        Me.lnkXml.Name = "lnkXml"
        Me.lnkXml.Size = New System.Drawing.Size(56, 13)
        Me.lnkXml.TabIndex = 3
        Me.lnkXml.TabStop = True
        Me.lnkXml.Text = "Selecionar ficheiro"
        '
        'frmImportarCandidaturasPortalEscolas
        '
        Me.Controls.Add(Me.lnkXml)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.Label1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(277, 89)
        Me.Text = "PORTAL DAS ESCOLAS"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents btnImport As Gizmox.WebGUI.Forms.Button
    Friend WithEvents lnkXml As Gizmox.WebGUI.Forms.LinkLabel
End Class
