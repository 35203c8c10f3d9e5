' A form for confirming which students enrolled at an applicant's school are the applicant's
' siblings. Populate must be called first: it stores the application, the school line and a
' callback, fills the read-only identity boxes, then builds the grid. The grid lists the sibling
' process numbers already recorded on the school line (ticked), then unticked name-search matches.
' Process numbers typed by hand add ticked rows at the top. Confirming passes every ticked row's
' student to the callback and closes the form.
Imports Gizmox.WebGUI.Forms
Imports InovarSisoDal.CentralCandidaturas
Public Class JPesquisaIrmaos

    Dim myCandidatura As CandidaturaCab
    Dim myCandEscola As CandidaturaLinha

    ''' <summary>
    ''' Callback from Populate, invoked once, on confirm, with the ticked students.
    ''' </summary>
    Dim myAct As Action(Of List(Of PesquisaIrmaosService.Irmao))

    ''' <summary>
    ''' The button handlers read the three fields set here, so this must run before the form is
    ''' used.
    ''' </summary>
    Sub Populate(ByVal cand As CandidaturaCab, ByVal linhaEscola As CandidaturaLinha, updateAction As Action(Of List(Of PesquisaIrmaosService.Irmao)))
        myCandidatura = cand
        myCandEscola = linhaEscola
        myAct = updateAction

        txtAluno.Text = cand.NomeAluno
        txtEE.Text = cand.NomeEncEduc

        txtPai.Text = cand.PaiNome & " " & cand.PaiApelido
        txtMae.Text = cand.MaeNome & " " & cand.MaeApelido
        txtEscola.Text = linhaEscola.NomeEscola
        txtIDAluno.Text = cand.NumeroDeIdentificacao
        txtIDEE.Text = cand.DocumentoIDEncEduc

        EnsinoBasico.UiExtensions.SetBtAlertTemplate(dgtInfo)

        PreencheAlunos()
    End Sub

    Private Sub PreencheAlunos()
        DG.RowsDefaultCellStyle.WrapMode = DataGridViewTriState.True
        DG.Clear()

        If myCandEscola.ProcessosDosIrmaos IsNot Nothing Then
            For Each proc In myCandEscola.ProcessosDosIrmaos
                ' Lookups use the previous school year (AnoLetivo - 1) at the application's
                ' school. A recorded process with no student found there is dropped without
                ' notice.
                Dim aluno = PesquisaIrmaosService.GetStudent(proc, myCandidatura.AnoLetivo - 1, myCandEscola.CodigoEscola)
                If aluno Is Nothing Then Continue For

                Dim tooltip = $"EE: {aluno.EE}" & vbNewLine & $"Pai: {aluno.Pai}" & vbNewLine & $"Mãe: {aluno.Mae}"

                DG.Rows.Add(True, aluno.Processo, aluno.Nome, $"{aluno.Ano}º {aluno.Turma}")
                DG.LastRow.Tag = aluno
                DG.LastRow.ToolTipText(tooltip)

            Next
        End If


        ' Candidates come from lists built from both the student's name and the guardian's name,
        ' searched in the same year and school as above.
        For Each irmao In PesquisaIrmaosService.SearchForStudent(myCandidatura.AnoLetivo - 1, myCandEscola.CodigoEscola, PesquisaIrmaosService.GetListDoisApelidos(myCandidatura.NomeAluno), PesquisaIrmaosService.GetListDoisApelidos(myCandidatura.NomeEncEduc))

            Dim isChecked As Boolean = False

            If myCandEscola.ProcessosDosIrmaos IsNot Nothing Then
                ' Skips processes already shown from the recorded list, so if 1203 is both
                ' recorded and found by the search, only its ticked row appears.
                If myCandEscola.ProcessosDosIrmaos.Contains(irmao.Processo) Then Continue For
            End If

            Dim tooltip = $"EE: {irmao.EE}" & vbNewLine & $"Pai: {irmao.Pai}" & vbNewLine & $"Mãe: {irmao.Mae}"


            DG.Rows.Add(isChecked, irmao.Processo, irmao.Nome, $"{irmao.Ano}º {irmao.Turma}")
            DG.LastRow.Tag = irmao
            DG.LastRow.ToolTipText(tooltip)

        Next

        DG.AutoResizeRows()

    End Sub

    Private Sub btAdd_Click(sender As Object, e As EventArgs) Handles btAdd.Click
        ' The numeric check keeps CInt below from failing on text.
        If Not IsNumeric(txtProcesso.Text) Then
            EnsinoBasico.MyMsg.W("Processo inválido.")
            Return
        End If

        Dim irmao = PesquisaIrmaosService.GetStudent(CInt(txtProcesso.Text), myCandidatura.AnoLetivo - 1, myCandEscola.CodigoEscola)
        If irmao Is Nothing Then
            EnsinoBasico.MyMsg.W("Processo inválido.")
            Return
        End If

        ' A student already listed is ticked in that row rather than added a second time.
        Dim listado = DG.Rows.Cast(Of DataGridViewRow).FirstOrDefault(Function(r) DirectCast(r.Tag, PesquisaIrmaosService.Irmao).Processo = irmao.Processo)
        If listado IsNot Nothing Then
            listado.Cells(dgtSelect.Index).Value = True
            Return
        End If


        Dim tooltip = $"EE: {irmao.EE}" & vbNewLine & $"Pai: {irmao.Pai}" & vbNewLine & $"Mãe: {irmao.Mae}"

        DG.Rows.Add(True, irmao.Processo, irmao.Nome, $"{irmao.Ano}º {irmao.Turma}")
        DG.LastRow.Tag = irmao
        DG.LastRow.ToolTipText(tooltip)
        ' Moving the new row to index 0 keeps the hand-added student at the top of the grid.
        DG.MoveRow(DG.LastRow.Index, 0)
    End Sub

    Private Sub btnAreaInfluencia_Click(sender As Object, e As EventArgs) Handles btnAreaInfluencia.Click

        Dim listaIrmaos As New List(Of PesquisaIrmaosService.Irmao)

        For Each row As DataGridViewRow In DG.Rows
            If Not CBool(row.Cells(dgtSelect.Index).Value) Then Continue For

            ' Apply reads each ticked row's Tag as an Irmao (and btAdd_Click every row's), so any code
            ' that adds a row must also set its Tag.
            listaIrmaos.Add(DirectCast(row.Tag, PesquisaIrmaosService.Irmao))

        Next

        ' An empty list is passed if nothing is ticked. The form is then disposed, so it cannot be
        ' shown again.
        myAct.Invoke(listaIrmaos)

        Me.Close()
        Me.Dispose()
    End Sub

End Class
