' Steps the user through every school line of a set of application headers, one line at a time,
' showing the applicant's data and a grid of possible siblings at that line's school in the
' previous school year. Populate flattens the headers into lines and starts at the first one.
' PreencheDadosEscola fills the fields and calls PreencheAlunos to rebuild the grid. The user
' ticks rows or adds a student by process number, and btnAreaInfluencia sends the ticked rows for
' the shown line before moving on. currentIndexEscola is one-based and shared by the navigation
' buttons and the fill routine.
Imports InovarSisoDal.CentralCandidaturas
Imports EnsinoBasico

Public Class JIrmaosGeral
    Private lCandidaturasCab As List(Of CandidaturaCab)
    Private lCandidaturas As List(Of CandidaturaLinha)

    ''' <summary>
    ''' One-based position in lCandidaturas, so 1 is the first line; PreencheDadosEscola reads index
    ''' minus one, and the label shows e.g. "1/3".
    ''' </summary>
    Private currentIndexEscola As Integer

    Private currentCandEscola As CandidaturaLinha
    Private currentCabCand As CandidaturaCab

    Sub Populate(cand As List(Of CandidaturaCab))

        lCandidaturasCab = cand

        ' Lines keep header order, then their order within each header; cand must yield at least
        ' one line, since PreencheDadosEscola reads the first one at once.
        lCandidaturas = cand.SelectMany(Function(x) x.LinhasCandidatura).ToList
        currentIndexEscola = 1

        EnsinoBasico.UiExtensions.SetBtAlertTemplate(Me.dgtInfo)

        PreencheDadosEscola()

    End Sub

    Private Sub PreencheDadosEscola()

        currentCandEscola = lCandidaturas(currentIndexEscola - 1)

        lblCandAtual.Text = currentIndexEscola & "/" & lCandidaturas.Count & " - " & currentCandEscola.NomeEscola

        ' Each line must point through Fk_CandidaturaCab to a header in the list, because the
        ' fields below are read from the match without a check.
        currentCabCand = lCandidaturasCab.FirstOrDefault(Function(x) x.Id = currentCandEscola.Fk_CandidaturaCab)

        txtEscola.Text = currentCandEscola.NomeEscola
        txtAluno.Text = currentCabCand.NomeAluno
        txtEE.Text = currentCabCand.NomeEncEduc
        txtPai.Text = currentCabCand.PaiNome & " " & currentCabCand.PaiApelido
        txtMae.Text = currentCabCand.MaeNome & " " & currentCabCand.MaeApelido
        txtIDAluno.Text = currentCabCand.NumeroDeIdentificacao
        txtIDEE.Text = currentCabCand.DocumentoIDEncEduc

        PreencheAlunos()

    End Sub

    Private Sub PreencheAlunos()

        DG.RowsDefaultCellStyle.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.True

        Clear(DG)

        ' Searches the year before the application's (AnoLetivo - 1) at the same school, matching
        ' two-surname lists taken from the student's and the guardian's names.
        Dim l = PesquisaIrmaosService.SearchForStudent(currentCabCand.AnoLetivo - 1, currentCandEscola.CodigoEscola, PesquisaIrmaosService.GetListDoisApelidos(currentCabCand.NomeAluno), PesquisaIrmaosService.GetListDoisApelidos(currentCabCand.NomeEncEduc))
        ' The applicant can match their own surnames, so their own process is dropped from the
        ' candidates.
        l.RemoveAll(Function(x) x.Processo = currentCabCand.Processo)
        ' Siblings recorded on the line that the surnames do not find (added by process number) are
        ' listed too, so that saving again keeps them.
        If currentCandEscola.ProcessosDosIrmaos IsNot Nothing Then
            ' ToList fixes the set before the loop, since the body adds to l, which the lazy Where
            ' also reads.
            For Each proc In currentCandEscola.ProcessosDosIrmaos.Where(Function(p) Not l.Any(Function(x) x.Processo = p)).ToList
                Dim recordado = PesquisaIrmaosService.GetStudent(proc, currentCabCand.AnoLetivo - 1, currentCandEscola.CodigoEscola)
                If recordado IsNot Nothing Then l.Add(recordado)
            Next
        End If

        For Each irmao In l

            ' Ticks come from the processes stored on the line, so siblings saved earlier show
            ' ticked again.
            Dim isSelected As Boolean = False
            If currentCandEscola.ProcessosDosIrmaos IsNot Nothing Then
                isSelected = currentCandEscola.ProcessosDosIrmaos.Contains(irmao.Processo)
            End If

            Dim tooltip As String = "EE: " & irmao.EE & vbCrLf & "Pai: " & irmao.Pai & vbCrLf & "Mãe: " & irmao.Mae

            ' Column order is tick, process, name, and year with class, e.g. "5º B".
            DG.Rows.Add(isSelected, irmao.Processo, irmao.Nome, irmao.Ano & "º " & irmao.Turma)

            ' The Tag keeps the whole sibling record, which EnviaDados and btAdd read back.
            LastRow(DG).Tag = irmao
            ToolTipText(LastRow(DG), tooltip)

        Next

        DG.AutoResizeRows()

    End Sub

    Private Sub btAdd_Click(sender As Object, e As EventArgs) Handles btAdd.Click

        ' Text that is not numeric warns without searching.
        If Not IsNumeric(txtProcesso.Text) Then
            MyMsg.W("Processo inválido.")

        Else
            Dim irmao = PesquisaIrmaosService.GetStudent(CInt(txtProcesso.Text), currentCabCand.AnoLetivo - 1, currentCandEscola.CodigoEscola)

            If irmao Is Nothing Then
                MyMsg.W("Processo inválido.")
            Else
                ' A student already listed is ticked in that row rather than added a second time.
                Dim listado = DG.Rows.Cast(Of Gizmox.WebGUI.Forms.DataGridViewRow).FirstOrDefault(Function(r) CType(r.Tag, PesquisaIrmaosService.Irmao).Processo = irmao.Processo)
                If listado IsNot Nothing Then
                    listado.Cells(dgtSelect.Index).Value = True
                    Exit Sub
                End If

                Dim tooltip As String = "EE: " & irmao.EE & vbCrLf & "Pai: " & irmao.Pai & vbCrLf & "Mãe: " & irmao.Mae

                DG.Rows.Add({True, irmao.Processo, irmao.Nome, irmao.Ano & "º " & irmao.Turma})

                LastRow(DG).Tag = irmao
                ToolTipText(LastRow(DG), tooltip)

                ' The new row is moved to the top so it is seen first.
                MoveRow(DG, LastRow(DG).Index, 0)

            End If

        End If

    End Sub

    Private Sub btnAreaInfluencia_Click(sender As Object, e As EventArgs) Handles btnAreaInfluencia.Click
        ' Saves the shown line first; on the last line btDepois does nothing, so the save happens
        ' and the view stays.
        EnviaDados()
        btDepois.PerformClick()
    End Sub

    Private Sub btDepois_Click(sender As Object, e As EventArgs) Handles btDepois.Click
        ' Stops at the last line, so the index never exceeds the count.
        If currentIndexEscola >= lCandidaturas.Count Then
            Exit Sub
        End If

        currentIndexEscola += 1
        PreencheDadosEscola()
    End Sub

    Private Sub btAntes_Click(sender As Object, e As EventArgs) Handles btAntes.Click
        If currentIndexEscola <= 1 Then
            Exit Sub
        End If

        currentIndexEscola -= 1
        PreencheDadosEscola()
    End Sub

    Private Sub EnviaDados()
        Dim allIrmaos As New List(Of PesquisaIrmaosService.Irmao)

        For Each r As Gizmox.WebGUI.Forms.DataGridViewRow In DG.Rows
            ' CBool turns an empty cell into False, so unticked and never-set rows are both
            ' skipped.
            Dim isSelected As Boolean = CBool(r.Cells(dgtSelect.Index).Value)
            If Not isSelected Then
                Continue For
            End If
            allIrmaos.Add(CType(r.Tag, PesquisaIrmaosService.Irmao))
        Next

        ' Names are joined with "; ", e.g. "Ana; Rui".
        Dim allNomes = String.Join("; ", allIrmaos.Select(Function(x) x.Nome))
        ' Years go in the line editor's form, each followed by a comma ("5,11,"), so its boxes
        ' are ticked again when the line is opened there. With nothing ticked, empty strings and
        ' an empty list are sent.
        Dim allAnos As String = String.Concat(allIrmaos.Select(Function(x) x.Ano & ","))
        Dim allProcessos As List(Of Integer) = allIrmaos.Select(Function(x) x.Processo).ToList
        ' The shown line keeps what was sent, so coming back to it ticks these siblings again.
        currentCandEscola.ProcessosDosIrmaos = allProcessos

        ' The update is keyed on the shown line's Id, so each save affects that line alone.
        Dim upd As New UpdateIrmaosAnos() With {
            .IdCandidatura = currentCandEscola.Id,
            .Irmaos = allNomes,
            .Anos = allAnos,
            .lProcessos = allProcessos
        }

        CentralCandidaturasService.UpdateIrmaos(upd)

    End Sub

End Class
