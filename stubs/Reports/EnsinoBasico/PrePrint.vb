' Stand-in for the maker's EnsinoBasico pre-print dialog (PrePrint, PrePrintDTO): before a report is
' printed the user picks the output format. The renderer is not rebuilt, so the one format offered is the
' plain document ButtonTelerik.Publish writes: a CSV sheet (opened by Excel), sent as DownloadContentType.Excel.
Imports InovarMais.Core
Imports InovarMais.Core.Shared

Namespace EnsinoBasico

    ''' <summary>The user's choice in PrePrint.</summary>
    Public Class PrePrintDTO
        Public Property Formato As DownloadContentType
        Public Property Extensao As String
    End Class

    Public Class PrePrint
        Inherits Gizmox.WebGUI.Forms.Form

        Public Enum Opcao
            ''' <summary>Accepted; the stand-in's dialog is the same with or without it.</summary>
            TOP_DownloadBouncer
        End Enum

        Friend Const ExtensaoCsv As String = ".csv"

        Private ReadOnly _callback As Action(Of PrePrintDTO)
        Private ReadOnly lblFormato As New Gizmox.WebGUI.Forms.Label
        Private WithEvents btnImprimir As New Gizmox.WebGUI.Forms.Button
        Private WithEvents btnCancelar As New Gizmox.WebGUI.Forms.Button

        ''' <summary>
        ''' Shows the dialog and returns at once (Visual WebGUI does not block). "Imprimir" closes it and
        ''' calls back with the format; "Cancelar" closes it without calling back.
        ''' </summary>
        Public Shared Sub Open(callback As Action(Of PrePrintDTO), opcoes As Opcao())
            Dim f As New PrePrint(callback)
            f.ShowDialog()
        End Sub

        Private Sub New(callback As Action(Of PrePrintDTO))
            _callback = callback
            Text = "Imprimir"
            ClientSize = New Size(320, 110)
            lblFormato.Name = "lblFormato"
            lblFormato.Text = "Formato: folha de cálculo (CSV, campos separados por "";"")"
            lblFormato.Location = New Point(12, 15)
            lblFormato.Size = New Size(296, 36)
            btnImprimir.Name = "btnImprimir"
            btnImprimir.Text = "Imprimir"
            btnImprimir.Location = New Point(132, 70)
            btnImprimir.Size = New Size(85, 27)
            btnCancelar.Name = "btnCancelar"
            btnCancelar.Text = "Cancelar"
            btnCancelar.Location = New Point(223, 70)
            btnCancelar.Size = New Size(85, 27)
            Controls.Add(lblFormato)
            Controls.Add(btnImprimir)
            Controls.Add(btnCancelar)
        End Sub

        Private Sub btnImprimir_Click(sender As Object, e As EventArgs) Handles btnImprimir.Click
            Close()
            _callback(New PrePrintDTO With {.Formato = DownloadContentType.Excel, .Extensao = ExtensaoCsv})
        End Sub

        Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
            Close()
        End Sub
    End Class

End Namespace
