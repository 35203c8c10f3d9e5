' Fills the comparison grid from semicolon-separated lines in csv and shows it as a read-only
' table. The first line is the header, and each field after its first becomes a 100-wide column.
' Each later line becomes a row, with "Sim" cells shaded green and "Não" cells shaded pink.
Imports Gizmox.WebGUI.Forms

Public Class JComparadorCandidaturas
    ''' <summary>
    ''' It must be set before the form loads, because Load reads it at once.
    ''' </summary>
    Public csv As String()

    Private Sub JComparadorCandidaturas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim larguraColunaCriterios As Integer
        Dim l() As String
        Dim numCandidaturas As Integer
        ' With no lines at all, the form closes without building anything.
        If csv.Length = 0 Then
            Me.Close()
            Return
        End If
        l = csv(0).Split(CChar(";"))
        numCandidaturas = l.Length
        ' With 8 header fields this gives 981 - 800 = 181, which is raised to 300 below.
        larguraColunaCriterios = 981 - (numCandidaturas * 100)
        ' A header with a single field has no candidates, so Load returns and leaves the grid
        ' unstyled.
        If numCandidaturas = 1 Then
            Return
        End If
        For i As Integer = 1 To numCandidaturas - 1
            criaColuna(l(i), "", 100, False)
        Next

        For i As Integer = 1 To csv.Length - 1
            Dim l2() As String = csv(i).Split(CChar(";"))
            ' A line with no semicolon splits into one field and is skipped, so blank lines add no
            ' rows.
            If l2.Length <> 1 Then
                Dim rowNr As Integer
                rowNr = dgComparador.Rows.Add()

                For c As Integer = 0 To l2.Length - 1
                    dgComparador.Rows(rowNr).Cells(c).Value = l2(c).Trim()
                    ' Field c fills grid column c, and field 0 is never colour-checked.
                    If c > 0 Then
                        If l2(c).Trim().StartsWith("Sim") Then
                            dgComparador.Rows(rowNr).Cells(c).Style.BackColor = Color.LightGreen
                        End If
                        If l2(c).Trim().StartsWith("Não") Then
                            dgComparador.Rows(rowNr).Cells(c).Style.BackColor = Color.LightPink
                        End If
                    End If
                Next

            End If
        Next

        ' The width of column 0 only changes when the computed value is below 300, and then it is
        ' fixed at 300.
        If larguraColunaCriterios < 300 Then
            larguraColunaCriterios = 300
            dgComparador.Columns.Item(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
            dgComparador.Columns.Item(0).Width = larguraColunaCriterios
        End If
        dgComparador.RowHeadersVisible = False
        dgComparador.EnableHeadersVisualStyles = False
        dgComparador.ColumnHeadersHeight = 50
        dgComparador.Columns.Item(0).DefaultCellStyle.WrapMode = DataGridViewTriState.True
        ' Freezing column 0 keeps it in view while the candidate columns scroll.
        dgComparador.Columns.Item(0).Frozen = True

        dgComparador.AllowUserToAddRows = False
        dgComparador.AllowUserToDeleteRows = False
        dgComparador.ReadOnly = True
    End Sub

    ''' <summary>
    ''' Appends a text column with a centred header, the given title, name and width.
    ''' </summary>
    Private Sub criaColuna(ByVal texto As String, ByVal nome As String, ByVal tamanho As Integer, ByVal criterios As Boolean)
        Dim c As New DataGridViewTextBoxColumn
        c.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        c.HeaderText = texto
        c.Name = nome
        c.Width = tamanho
        dgComparador.Columns.Add(c)
    End Sub
End Class
