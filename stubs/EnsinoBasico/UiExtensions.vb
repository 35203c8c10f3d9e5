' Stand-in for the maker's EnsinoBasico library: UiExtensions, the button looks of grid image columns and
' the export of a table to an Excel workbook (.xlsx, written with the MiniExcel package).
Imports System.Drawing
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports MiniExcelLibs

Namespace EnsinoBasico

    Public Module UiExtensions

        ''' <summary>Configure button look: a ring (settings) icon.</summary>
        <Extension()> Public Sub SetBtConfigTemplate(coluna As DataGridViewColumn)
            Botao(coluna, "config", "Configurar")
        End Sub

        ''' <summary>Edit button look: a pencil icon.</summary>
        <Extension()> Public Sub SetBtEditTemplate(coluna As DataGridViewColumn)
            Botao(coluna, "editar", "Editar")
        End Sub

        ''' <summary>Delete button look: a red cross. (The Boolean, False at its one caller, is not used here.)</summary>
        <Extension()> Public Sub SetBtDeleteTemplate(coluna As DataGridViewColumn, naoUsado As Boolean)
            Botao(coluna, "apagar", "Apagar")
        End Sub

        <Extension()> Public Sub SetBtUpTemplate(coluna As DataGridViewColumn)
            Botao(coluna, "subir", "Subir")
        End Sub

        <Extension()> Public Sub SetBtDownTemplate(coluna As DataGridViewColumn)
            Botao(coluna, "descer", "Descer")
        End Sub

        ''' <summary>Alert/information button look.</summary>
        <Extension()> Public Sub SetBtAlertTemplate(coluna As DataGridViewColumn)
            Botao(coluna, "alerta", "Informação")
        End Sub

        ''' <summary>PDF download button look for a column of the grid.</summary>
        <Extension()> Public Sub SetBtPDFTemplate(grelha As DataGridView, coluna As DataGridViewColumn)
            Botao(coluna, "pdf", "Descarregar PDF")
        End Sub

        ''' <summary>Excel download button look for a column of the grid.</summary>
        <Extension()> Public Sub SetBtExcelTemplate(grelha As DataGridView, coluna As DataGridViewColumn)
            Botao(coluna, "excel", "Descarregar Excel")
        End Sub

        ''' <summary>
        ''' The table as an Excel workbook (.xlsx): one sheet, a header row with the column names, then one
        ''' row per table row. (The Boolean, False at both callers, is not used here.)
        ''' </summary>
        <Extension()> Public Function ExportToNewByteArrayExcel(tabela As DataTable, naoUsado As Boolean) As Byte()
            Using ms As New MemoryStream()
                MiniExcel.SaveAs(ms, tabela, printHeader:=True, sheetName:=If(String.IsNullOrEmpty(tabela.TableName), "Sheet1", tabela.TableName))
                Return ms.ToArray()
            End Using
        End Function

        Private ReadOnly Icones As New Dictionary(Of String, Bitmap)
        Private ReadOnly ColunasLigadas As New ConditionalWeakTable(Of DataGridViewColumn, Bitmap)

        ''' <summary>
        ''' Gives the column its tooltip and icon. The icon is put in the column's cells that have no value, now
        ''' and in the rows added later (Mono's grid draws a red cross, not the column's image, for an empty
        ''' image cell).
        ''' </summary>
        Private Sub Botao(coluna As DataGridViewColumn, tipo As String, dica As String)
            If coluna Is Nothing Then Return
            Dim imagem = Icone(tipo)
            coluna.ToolTipText = dica
            coluna.DefaultCellStyle.NullValue = imagem
            Dim colunaImagem = TryCast(coluna, DataGridViewImageColumn)
            If colunaImagem IsNot Nothing Then colunaImagem.Image = imagem
            Dim grelha = coluna.DataGridView
            If grelha Is Nothing Then Return
            SyncLock ColunasLigadas
                Dim anterior As Bitmap = Nothing
                If ColunasLigadas.TryGetValue(coluna, anterior) Then ColunasLigadas.Remove(coluna)
                ColunasLigadas.Add(coluna, imagem)
                If anterior Is Nothing Then
                    AddHandler grelha.RowsAdded, Sub(sender, e) PoeIcones(grelha, coluna, e.RowIndex, e.RowCount)
                End If
            End SyncLock
            PoeIcones(grelha, coluna, 0, grelha.Rows.Count)
        End Sub

        Private Sub PoeIcones(grelha As DataGridView, coluna As DataGridViewColumn, primeira As Integer, quantas As Integer)
            Dim imagem As Bitmap = Nothing
            If coluna.DataGridView IsNot grelha OrElse Not ColunasLigadas.TryGetValue(coluna, imagem) Then Return
            If Not TypeOf coluna.CellTemplate Is DataGridViewImageCell Then Return
            For i = Math.Max(primeira, 0) To Math.Min(primeira + quantas, grelha.Rows.Count) - 1
                Dim linha = grelha.Rows(i)
                If linha.IsNewRow Then Continue For
                Dim celula = linha.Cells(coluna.Index)
                If celula.Value Is Nothing OrElse TypeOf celula.Value Is DBNull Then celula.Value = imagem
            Next
        End Sub

        ''' <summary>A 16×16 icon drawn with plain shapes (no image files or fonts needed).</summary>
        Private Function Icone(tipo As String) As Bitmap
            SyncLock Icones
                Dim bmp As Bitmap = Nothing
                If Icones.TryGetValue(tipo, bmp) Then Return bmp
                bmp = New Bitmap(16, 16)
                Using g = Graphics.FromImage(bmp)
                    g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    g.Clear(Color.Transparent)
                    Select Case tipo
                        Case "config"
                            Using p As New Pen(Color.DimGray, 3)
                                g.DrawEllipse(p, 3, 3, 9, 9)
                            End Using
                        Case "editar"
                            Using p As New Pen(Color.SteelBlue, 3)
                                g.DrawLine(p, 3, 13, 13, 3)
                            End Using
                        Case "apagar"
                            Using p As New Pen(Color.Firebrick, 3)
                                g.DrawLine(p, 3, 3, 13, 13)
                                g.DrawLine(p, 3, 13, 13, 3)
                            End Using
                        Case "subir"
                            g.FillPolygon(Brushes.SeaGreen, {New Point(8, 2), New Point(14, 13), New Point(2, 13)})
                        Case "descer"
                            g.FillPolygon(Brushes.SeaGreen, {New Point(2, 3), New Point(14, 3), New Point(8, 14)})
                        Case "alerta"
                            g.FillEllipse(Brushes.Orange, 1, 1, 14, 14)
                            g.FillRectangle(Brushes.White, 7, 4, 2, 6)
                            g.FillRectangle(Brushes.White, 7, 11, 2, 2)
                        Case "pdf"
                            g.FillRectangle(Brushes.Firebrick, 3, 1, 10, 14)
                        Case "excel"
                            g.FillRectangle(Brushes.ForestGreen, 3, 1, 10, 14)
                    End Select
                End Using
                Icones(tipo) = bmp
                Return bmp
            End SyncLock
        End Function

    End Module

End Namespace
