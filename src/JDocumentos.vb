' Lists published placement documents in a grid and downloads one as a zip in PDF or Excel form.
' Populate must run first, because it stores the controller that both filling the grid and
' handling clicks rely on.
Imports EnsinoBasico
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common.Resources
Imports InovarMais.Web.Apllication.EduRaceWeb

Public Class JDocumentos
    Inherits FormBase

    Private controller As FicheirosCandidaturaController

    Sub Populate(ByVal controller As FicheirosCandidaturaController)
        Me.controller = controller
        PreencheDG()
    End Sub

    Private Sub PreencheDG()
        DG.Clear()

        DG.SetBtPDFTemplate(dgtPdf)
        DG.SetBtExcelTemplate(dgtExcel)

        For Each item As PublicacaoColocados In controller.GetDocumentos()
            DG.Rows.Add(item.NomeAno)

            ' The item is kept in the row's Tag so the click handler can get it back from the
            ' current row.
            DG.LastRow().Tag = item
        Next

        DG.Update()
    End Sub

    Private Sub DG_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DG.CellClick
        If DG.SkipCellClick(e) Then Return

        ' Any handled click outside the Excel column falls back to PDF.
        Dim contentType As DownloadContentType = DownloadContentType.PDF
        If e.ColumnIndex = dgtExcel.Index Then
            contentType = DownloadContentType.Excel
        End If

        Dim publicacao As PublicacaoColocados = DG.CurrentRow.Tag
        ' The chosen format is always sent as a zip named colocados.zip.
        Me.SendFile(controller.Download(publicacao, contentType), "colocados.zip", DownloadContentType.Zip)
    End Sub
End Class
