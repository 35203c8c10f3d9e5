' Shows, for each preferred school in one application, the influence-area situation of three
' addresses (the guardian's work address, the guardian's residence and the student's residence)
' and lets the user mark, claim or remove each one. PopulateForm must run first: it stores the
' application, creates the controller and builds the grid. PopulateGrid rebuilds the grid from a
' fresh reload after every change. A cell click stores the row in indexSelecionado and dispatches
' to one Marca method per address, which offers removal or checks the postal code and goes on to a
' TentaMarcar method that may lead to a Reclama call. Closing the form raises AtualizaAreas with
' the last loaded application.
Imports CentralMatriculas.CentralCandidaturasService
Imports EnsinoBasico
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Utils.Formatter
Imports InovarSisoDal.CentralCandidaturas
Imports System.Drawing

Public Class JEditarAreasInfluencia
    ''' <summary>
    ''' Reassigned on every PopulateGrid with the record returned by getCandidaturaByID, so
    ''' controller calls and the closing event work on the reloaded data.
    ''' </summary>
    Private oCandidatura As CandidaturaCab
    ''' <summary>
    ''' Row of the last accepted click, -1 when none. The Tenta, Reclama and Remove methods read it,
    ''' including from dialog callbacks, so it has to point to the same line after the grid is
    ''' rebuilt; this holds while the preference order is unchanged.
    ''' </summary>
    Private indexSelecionado As Integer = -1
    Private CandidaturaCtrl As CandidaturasController
    ''' <summary>
    ''' Grouping of the current session; rows whose school belongs to another grouping are locked in
    ''' PopulateGrid.
    ''' </summary>
    Private CodigoAgrupamento As Integer
    ''' <summary>
    ''' Set by the caller. If left at its default False, every cell click only shows the warning and
    ''' nothing is edited.
    ''' </summary>
    Public CentralPermiteEdicao As Boolean

    ''' <summary>
    ''' Raised only from FormClosing.
    ''' </summary>
    Public Event AtualizaAreas(candidaturaCab As CandidaturaCab)

    Public Sub PopulateForm(_oCandidatura As CandidaturaCab)
        Label4.BackColor = SystemColors.Control
        CodigoAgrupamento = SharedFunctions.GetCodAgrupamento()
        oCandidatura = _oCandidatura

        ' The controller is created only here, so every other method needs PopulateForm to have
        ' run first.
        CandidaturaCtrl = New CandidaturasController
        txtMoradaResidenciaAluno.Text = oCandidatura.GetMoradaCompletaResidenciaAluno
        txtMoradaResidenciaEncEdu.Text = oCandidatura.GetMoradaCompletaResidenciaEncEdu
        txtMoradaTrabalhoEncEdu.Text = oCandidatura.GetMoradaCompletaTrabalhoEncEdu
        PopulateGrid()
    End Sub

    Private Sub PopulateGrid()
        ' Reloads by Id so the grid shows what the controller stored, not the copy passed in or
        ' held from before.
        oCandidatura = CandidaturaCtrl.getCandidaturaByID(oCandidatura.Id)
        dg.Rows.Clear()

        ' Rows follow preference order (e.g. preferences stored as 3, 1, 2 become rows 0, 1, 2 for
        ' preferences 1, 2, 3), which keeps a row index tied to the same line across rebuilds.
        For Each escola As CandidaturaLinha In oCandidatura.LinhasCandidatura.OrderBy(Function(x) x.OrdemPreferencia)
            Dim nomeAreaInflTrabEE As String
            Dim nomeAreaInflResidenciaEE As String
            Dim nomeAreaInflResidenciaAluno As String

            ' codigoAgrupamento is the CodigoAgrupamento field, since VB names are
            ' case-insensitive. The three descriptions go into the row in the order guardian
            ' residence, guardian work, student residence.
            nomeAreaInflResidenciaEE = escola.RetornaDescricaoSitAreaInfluencia(codigoAgrupamento, escola.SitInfluenciaMoradaResidenciaEncEduc)
            nomeAreaInflTrabEE = escola.RetornaDescricaoSitAreaInfluencia(codigoAgrupamento, escola.SitInfluenciaMoradaTrabalhoEncEduc)
            nomeAreaInflResidenciaAluno = escola.RetornaDescricaoSitAreaInfluencia(codigoAgrupamento, escola.SitInfluenciaMoradaAluno)

            dg.Rows.Add(escola.OrdemPreferencia, escola.NomeEscola, nomeAreaInflResidenciaEE, nomeAreaInflTrabEE, nomeAreaInflResidenciaAluno)
            ' The Tag keeps the line, so click handlers get it back without a lookup.
            dg.LastRow.Tag = escola

            ' A school from another grouping gets a read-only, pale yellow row with no link
            ' styling, and dg_CellClick ignores clicks on it.
            If CodigoAgrupamento <> escola.CodigoAgrupamento Then
                dg.LastRow.ReadOnly = True
                dg.LastRow.DefaultCellStyle.BackColor = Color.FromArgb(255, 255, 204)
            Else
                aplicaEstiloLink(dg.LastRow.Cells(colEEE.Index))
                aplicaEstiloLink(dg.LastRow.Cells(colREE.Index))
                aplicaEstiloLink(dg.LastRow.Cells(colRA.Index))
            End If
        Next
    End Sub
    Private Sub aplicaEstiloLink(cell As DataGridViewCell)
        ' The implicit conversion needs a text box cell; any other cell type throws here.
        Dim c2 As DataGridViewTextBoxCell = cell
        c2.Style.Font = New Font("Microsoft Sans Serif", 8.25, FontStyle.Underline, GraphicsUnit.Point, 0)
        c2.Style.ForeColor = Color.Blue
    End Sub
    Private Sub dg_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dg.CellClick
        ' Reset before any check, so a rejected click leaves no stale row for later callbacks.
        indexSelecionado = -1
        If e.RowIndex < 0 Then Return

        Dim escola = CType(dg.Rows(e.RowIndex).Tag, CandidaturaLinha)
        ' Checked before the read-only tests, so while editing is off even a click on a locked row
        ' shows the warning.
        If CentralPermiteEdicao = False Then
            MyMsg.W("A central de municipal de candidaturas, não está a permitir a edição das candidaturas")
            Return
        End If

        If dg.Rows(e.RowIndex).Cells(e.ColumnIndex).ReadOnly Then Return
        If dg.Rows(e.RowIndex).ReadOnly Then Return
        indexSelecionado = e.RowIndex

        If e.ColumnIndex = colEEE.Index Then
            MarcaAreaInfluenciaResidenciaTrabalhoEE(escola)
        End If
        If e.ColumnIndex = colREE.Index Then
            MarcaAreaInfluenciaResidenciaMoradaEE(escola)
        End If
        If e.ColumnIndex = colRA.Index Then
            MarcaAreaInfluenciaResidenciaAluno(escola)
        End If
        ' Refreshes after the direct actions. Callbacks behind confirmation prompts call
        ' PopulateGrid themselves after their own action.
        PopulateGrid()
    End Sub

    Private Sub MarcaAreaInfluenciaResidenciaTrabalhoEE(escola As CandidaturaLinha)
        ' Situation 1 leads to the prompt about removing the influence area and 2 to the prompt
        ' about removing the claim. Both call the same removal method. Any other value starts a
        ' new marking.
        If escola.SitInfluenciaMoradaTrabalhoEncEduc = 1 Then
            MyMsg.PrintYN("Deseja remover a área de influência?",
                           Sub() RemoveAreaInfluenciaEReclamacaoResidenciaTrabalhoEE(), Nothing)
        ElseIf escola.SitInfluenciaMoradaTrabalhoEncEduc = 2 Then
            MyMsg.PrintYN("Deseja remover a reclamação?",
                           Sub() RemoveAreaInfluenciaEReclamacaoResidenciaTrabalhoEE(), Nothing)
        Else
            ' With a valid postal code the marking runs at once, and dg_CellClick refreshes
            ' afterwards. Otherwise the user confirms first, and the callback marks and refreshes.
            If CentralCandidaturasService.CodigoPostalValidoNoMunicipio(oCandidatura.CodigoPostalTrabalhoEncEduc) Then
                TentaMarcarAreaInfluenciaResidenciaTrabalhoEE()
            Else
                MyMsg.YN("O código postal '" & oCandidatura.CodigoPostalTrabalhoEncEduc & "' não foi detetado como um código postal válido dentro do município." & vbNewLine &
                       "Deseja continuar com a marcação?",
                       Sub()
                           TentaMarcarAreaInfluenciaResidenciaTrabalhoEE()
                           PopulateGrid()
                       End Sub)
            End If
        End If
    End Sub
    Private Sub TentaMarcarAreaInfluenciaResidenciaTrabalhoEE()
        Dim escola = CType(dg.Rows(indexSelecionado).Tag, CandidaturaLinha)

        ' True means the controller assigned the area, so nothing else is needed.
        If CandidaturaCtrl.SetAreaInfluenciaTrabalhoEE(escola.CodigoEscola, escola.AnoCurricular, oCandidatura) = True Then
            Return
        End If

        ' If another preference in the same grouping already holds the work-address area, the
        ' controller variant that also takes the grouping code is used. If the only holder is
        ' outside the grouping, the user is offered a claim. If no other preference holds it,
        ' nothing happens and no message is shown.
        If oCandidatura.TenhoAreaDefinidaMoradaTrabalhoEENoutraPreferenciaNoAgrupamento(escola.OrdemPreferencia, escola.CodigoAgrupamento) = True Then
            CandidaturaCtrl.SetAreaDeInfluenciaTrabalhoEERemoveInfluenciaDoAgrupamento(escola.CodigoEscola, escola.AnoCurricular, escola.CodigoAgrupamento, oCandidatura)
        ElseIf oCandidatura.TenhoAreaDefinidaMoradaTrabalhoEENoutraPreferencia(escola.OrdemPreferencia) = True Then
            MyMsg.PrintYN("Não é possivel atribuir-lhe área de influência. Deseja reclamar?",
                           Sub() ReclamaAreaInfluenciaResidenciaTrabalhoEE(), Nothing)
        End If
    End Sub
    Private Sub ReclamaAreaInfluenciaResidenciaTrabalhoEE()
        Dim escola = CType(dg.Rows(indexSelecionado).Tag, CandidaturaLinha)
        ' Runs only from the confirmation callback, using the row stored at click time.
        CandidaturaCtrl.ReclamaAreaInfluenciaTrabalhoEE(escola.CodigoEscola, escola.AnoCurricular, oCandidatura)
        PopulateGrid()
    End Sub

    Private Sub RemoveAreaInfluenciaEReclamacaoResidenciaTrabalhoEE()
        Dim escola = CType(dg.Rows(indexSelecionado).Tag, CandidaturaLinha)
        ' Used for both situation 1 and situation 2, as the prompts in the Marca method show.
        CandidaturaCtrl.RemoveAreaInfluenciaResidenciaEReclamacaoTrabalhoEE(escola.CodigoEscola, escola.AnoCurricular, oCandidatura)
        PopulateGrid()
    End Sub
    ''' <summary>
    ''' Same flow as the work-address version, applied to the guardian's residence fields and postal
    ''' code.
    ''' </summary>
    Private Sub MarcaAreaInfluenciaResidenciaMoradaEE(escola As CandidaturaLinha)
        If escola.SitInfluenciaMoradaResidenciaEncEduc = 1 Then
            MyMsg.PrintYN("Deseja remover a área de influência?",
                           Sub() RemoveAreaInfluenciaEReclamacaoResidenciaMoradaEE(), Nothing)
        ElseIf escola.SitInfluenciaMoradaResidenciaEncEduc = 2 Then
            MyMsg.PrintYN("Deseja remover a reclamação?",
                           Sub() RemoveAreaInfluenciaEReclamacaoResidenciaMoradaEE(), Nothing)
        Else
            If CentralCandidaturasService.CodigoPostalValidoNoMunicipio(oCandidatura.CodigoPostalResidenciaEncEduc) Then
                TentaMarcarAreaInfluenciaResidenciaMoradaEE()
            Else
                MyMsg.YN("O código postal '" & oCandidatura.CodigoPostalResidenciaEncEduc & "' não foi detetado como um código postal válido dentro do município." & vbNewLine &
                       "Deseja continuar com a marcação?",
                       Sub()
                           TentaMarcarAreaInfluenciaResidenciaMoradaEE()
                           PopulateGrid()
                       End Sub)
            End If
        End If
    End Sub
    Private Sub TentaMarcarAreaInfluenciaResidenciaMoradaEE()
        Dim escola = CType(dg.Rows(indexSelecionado).Tag, CandidaturaLinha)

        ' True means the residence area was assigned; otherwise the same fallbacks as the work
        ' address follow.
        If CandidaturaCtrl.SetAreaInfluenciaResidenciaEE(escola.CodigoEscola, escola.AnoCurricular, oCandidatura) = True Then
            Return
        End If

        ' The same-grouping holder leads to the grouping-aware controller call. A holder elsewhere
        ' leads to the offer to claim. No holder does nothing.
        If oCandidatura.TenhoAreaDefinidaMoradaResidenciaEENoutraPreferenciaNoAgrupamento(escola.OrdemPreferencia, escola.CodigoAgrupamento) = True Then
            CandidaturaCtrl.SetAreaDeInfluenciaResidenciaEERemoveInfluenciaDoAgrupamento(escola.CodigoEscola, escola.AnoCurricular, escola.CodigoAgrupamento, oCandidatura)
        ElseIf oCandidatura.TenhoAreaDefinidaMoradaResidenciaEENoutraPreferencia(escola.OrdemPreferencia) = True Then
            MyMsg.PrintYN("Não é possivel atribuir-lhe área de influência. Deseja reclamar?",
                           Sub() ReclamaAreaInfluenciaResidenciaMoradaEE(), Nothing)
        End If
    End Sub
    Private Sub ReclamaAreaInfluenciaResidenciaMoradaEE()
        Dim escola = CType(dg.Rows(indexSelecionado).Tag, CandidaturaLinha)
        ' Reached only when the user accepts the claim offer from
        ' TentaMarcarAreaInfluenciaResidenciaMoradaEE.
        CandidaturaCtrl.ReclamaAreaInfluenciaResidenciaEE(escola.CodigoEscola, escola.AnoCurricular, oCandidatura)
        PopulateGrid()
    End Sub

    Private Sub RemoveAreaInfluenciaEReclamacaoResidenciaMoradaEE()
        Dim escola = CType(dg.Rows(indexSelecionado).Tag, CandidaturaLinha)
        ' Clears either an area or a claim on the guardian residence, depending on which prompt
        ' led here.
        CandidaturaCtrl.RemoveAreaInfluenciaEReclamacaoResidenciaEE(escola.CodigoEscola, escola.AnoCurricular, oCandidatura)
        PopulateGrid()
    End Sub

    ''' <summary>
    ''' Same flow again for the student's residence, checked against the student's postal code.
    ''' </summary>
    Private Sub MarcaAreaInfluenciaResidenciaAluno(escola As CandidaturaLinha)
        If escola.SitInfluenciaMoradaAluno = 1 Then
            MyMsg.PrintYN("Deseja remover a área de influência?",
                           Sub() RemoveAreaInfluenciaEReclamacaoResidenciaMoradaAluno(), Nothing)
        ElseIf escola.SitInfluenciaMoradaAluno = 2 Then
            MyMsg.PrintYN("Deseja remover a reclamação?",
                           Sub() RemoveAreaInfluenciaEReclamacaoResidenciaMoradaAluno(), Nothing)
        Else
            If CentralCandidaturasService.CodigoPostalValidoNoMunicipio(oCandidatura.CodigoPostalAluno) Then
                TentaMarcarAreaInfluenciaResidenciaAluno()
            Else
                MyMsg.YN("O código postal '" & oCandidatura.CodigoPostalAluno & "' não foi detetado como um código postal válido dentro do município." & vbNewLine &
                       "Deseja continuar com a marcação?",
                       Sub()
                           TentaMarcarAreaInfluenciaResidenciaAluno()
                           PopulateGrid()
                       End Sub)
            End If
        End If
    End Sub
    Private Sub TentaMarcarAreaInfluenciaResidenciaAluno()
        Dim escola = CType(dg.Rows(indexSelecionado).Tag, CandidaturaLinha)
        ' True ends the attempt. Otherwise the other preferences are checked as for the guardian
        ' addresses.
        If CandidaturaCtrl.SetAreaInfluenciaResidenciaAluno(escola.CodigoEscola, escola.AnoCurricular, oCandidatura) = True Then
            Return
        End If

        ' Same-grouping holder, then a holder in any other preference, in that order. The first
        ' match decides the path.
        If oCandidatura.TenhoAreaDefinidaMoradaAlunoNoutraPreferenciaNoAgrupamento(escola.OrdemPreferencia, escola.CodigoAgrupamento) = True Then
            CandidaturaCtrl.SetAreaDeInfluenciaResidenciaAlunoRemoveInfluenciaDoAgrupamento(escola.CodigoEscola, escola.AnoCurricular, escola.CodigoAgrupamento, oCandidatura)
        ElseIf oCandidatura.TenhoAreaDefinidaMoradaAlunoNoutraPreferencia(escola.OrdemPreferencia) = True Then
            MyMsg.PrintYN("Não é possivel atribuir-lhe área de influência. Deseja reclamar?",
                           Sub() ReclamaAreaInfluenciaResidenciaAluno(), Nothing)
        End If
    End Sub

    Private Sub ReclamaAreaInfluenciaResidenciaAluno()
        Dim escola = CType(dg.Rows(indexSelecionado).Tag, CandidaturaLinha)
        ' Called only from the claim confirmation, then rebuilds the grid.
        CandidaturaCtrl.ReclamaAreaInfluenciaResidenciaAluno(escola.CodigoEscola, escola.AnoCurricular, oCandidatura)
        PopulateGrid()
    End Sub
    Private Sub RemoveAreaInfluenciaEReclamacaoResidenciaMoradaAluno()
        Dim escola = CType(dg.Rows(indexSelecionado).Tag, CandidaturaLinha)
        ' Serves both the remove-area and remove-claim prompts for the student address.
        CandidaturaCtrl.RemoveAreaInfluenciaResidenciaEReclamacaoAluno(escola.CodigoEscola, escola.AnoCurricular, oCandidatura)
        PopulateGrid()
    End Sub

    ''' <summary>
    ''' Passes the last reloaded application so the owner can update its own view of the areas.
    ''' </summary>
    Private Sub JEditarAreasInfluencia_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        RaiseEvent AtualizaAreas(oCandidatura)
    End Sub
End Class
