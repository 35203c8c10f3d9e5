' Edits one central candidacy: it can exclude the candidacy from seriation with a reason, set the
' family-allowance band and NEE flags, mark it validated, postpone entry, merge it with a portal
' enrolment, or remove it. Populate must run first, because it stores the candidacy in the cand
' field that every handler reads. Saving builds a DadosDoCabecalho from cand and the controls and
' posts it to the central. Postponement, merge, removal and a successful save close and dispose
' the form, then raise an event so the caller can refresh. Validation is sent to the central as
' soon as its checkbox changes.
Imports InovarDal
Imports Gizmox.WebGUI.Forms
Imports InovarSisoDal
Imports EnsinoBasico
Public Class JExclusaoDaSeriacao
    Dim cand As CentralCandidaturas.CandidaturaCab
    Public Sub Populate(ByVal candidatura As CentralCandidaturas.CandidaturaCab, ByVal CentralPermiteEdicao As Boolean)
        cand = candidatura
        ckbExcluirDaSeriacao.Checked = cand.ExcluidaDaSeriacao
        ' The label and the merge button appear only when no portal enrolment id is linked,
        ' whether that id is null or empty.
        Label1.Visible = String.IsNullOrEmpty(candidatura.IdMatriculaDoPortal)
        btFundir.Visible = String.IsNullOrEmpty(candidatura.IdMatriculaDoPortal)
        ' When the stored justification is a postponement, the reason combo is hidden. btnGuardar
        ' then skips the reason check, and EnviaDados keeps the stored justification while the
        ' candidacy stays excluded.
        If CandidaturasController.VerificaSeAdiamento(candidatura.JustificacaoDaExclusao) Then
            lblAvisoAdiamento.Text = CandidaturasController.GetTextoAdiamento
            lblAvisoAdiamento.Visible = True
            cmbMotivoDaExclusao.Visible = False
            btnAdiarIngresso.Visible = False
        Else
            lblAvisoAdiamento.Visible = False
            cmbMotivoDaExclusao.Visible = True
            ' The postpone button shows when any line is for curricular year 5 and the central
            ' allows editing, or whenever SessionHelper.Inovar is true.
            btnAdiarIngresso.Visible = (cand.LinhasCandidatura.Any(Function(x) x.AnoCurricular = 5) AndAlso CentralPermiteEdicao) OrElse SessionHelper.Inovar
        End If
        PreencheEscalaoAbonoFamilia()
        cmbAbonoFam.SelectedValue = candidatura.EscalaoAbonoFamilia
        ckbCEI.Checked = candidatura.NeeCei
        CKBReduzTurma.Checked = candidatura.NeeReduzTurma

        ' The handler is detached while the initial value is set, so loading the form does not
        ' call EnviaEstado and send a mark to the central.
        RemoveHandler ckbValidada.CheckedChanged, AddressOf ckbValidada_CheckedChanged
        ' The box is ticked if any line belonging to the session's agrupamento is already
        ' validated.
        ckbValidada.Checked = candidatura.LinhasCandidatura.Any(Function(x) x.CodigoAgrupamento = SharedFunctions.GetCodAgrupamento AndAlso x.Validada)
        AddHandler ckbValidada.CheckedChanged, AddressOf ckbValidada_CheckedChanged

    End Sub

    ''' <summary>
    ''' Builds seven rows for the combo's Key and Value columns: key 0 shown as "--", then keys 1 to
    ''' 6, each shown as its own number.
    ''' </summary>
    Private Sub PreencheEscalaoAbonoFamilia()
        Dim dt As New DataTable
        dt.SetStructure
        dt.Rows.Add(0, "--")
        For i = 1 To 6
            dt.Rows.Add(i, i)
        Next
        dt.AcceptChanges
        cmbAbonoFam.SetDataSource(dt, "Key", "Value")
    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        ' Index 0 is refused as a reason, but only when excluding and the combo is visible.
        If ckbExcluirDaSeriacao.Checked AndAlso cmbMotivoDaExclusao.Visible AndAlso cmbMotivoDaExclusao.SelectedIndex = 0 Then
            MyMsg.W("Tem de selecionar uma justificação para excluir a candidatura." & vbCrLf & "Candidaturas excluídas não serão colocadas pela central.")
            Return
        End If
        EnviaDados(True)
    End Sub

    Private Sub ckbExcluirDaSeriacao_CheckedChanged(sender As Object, e As EventArgs) Handles ckbExcluirDaSeriacao.CheckedChanged
        cmbMotivoDaExclusao.Enabled = ckbExcluirDaSeriacao.Checked
        If ckbExcluirDaSeriacao.Checked Then
            PreencheMotivosDaExclusao()
        Else
            cmbMotivoDaExclusao.SelectedIndex = 0
        End If
    End Sub

    Private Sub PreencheMotivosDaExclusao()
        ' The list is fetched once; later toggles of the checkbox reuse the items already loaded.
        If cmbMotivoDaExclusao.Items.Any Then Return
        Dim just = CandidaturasController.GetListaDeJustificacoesExclusao(True)
        Dim dt As New DataTable
        dt.SetStructure(Of String, String)
        just.ForEach(Sub(x) dt.Rows.Add(x, x))
        cmbMotivoDaExclusao.SetDataSource(dt)
        cmbMotivoDaExclusao.TrySetAutoDropDownWidth
        cmbMotivoDaExclusao.SelectedIndex = 0
        ' The stored reason is preselected only if it is still in the list; otherwise the
        ' selection stays on index 0.
        If just.Contains(cand.JustificacaoDaExclusao) Then
            cmbMotivoDaExclusao.SelectedValue = cand.JustificacaoDaExclusao
        End If

    End Sub

    Private Sub btnAdiarIngresso_Click(sender As Object, e As EventArgs) Handles btnAdiarIngresso.Click
        Dim msg = "Ao adiar o ingresso no 1º ano irá apagar esta candidatura." &
            Environment.NewLine &
            "A candidatura de continuação no pré-escolar, manter-se-á visivel na lista de candidatos ao pré-escolar." & Environment.NewLine & "Deseja adiar o ingresso?"

        ' ConverterCandidatura runs only if the user answers yes.
        MyMsg.YN(msg, AddressOf ConverterCandidatura, Nothing)
    End Sub

    Private Sub ConverterCandidatura()
        CentralCandidaturasService.EnviaAdiarIngresso(cand.Id)
        Me.Close()

        Me.Dispose()
        RaiseEvent AtualizaInformacao(cand.ExcluidaDaSeriacao, ckbCEI.Checked, CKBReduzTurma.Checked, CInt(cmbAbonoFam.SelectedValue))
    End Sub

    Public Sub EnviaDados(enviaExclusao As Boolean)



        ' With enviaExclusao false, the exclusion fields are not read from the controls, and
        ' whatever cand already holds is sent.
        If enviaExclusao Then
            cand.ExcluidaDaSeriacao = ckbExcluirDaSeriacao.Checked
            If cmbMotivoDaExclusao.Visible Then
                ' With the combo visible, the reason is the combo's text when excluded and empty
                ' otherwise. With it hidden, an excluded candidacy keeps its justification and
                ' only a non-excluded one is cleared.
                cand.JustificacaoDaExclusao = If(cand.ExcluidaDaSeriacao, cmbMotivoDaExclusao.GetItemText(cmbMotivoDaExclusao.SelectedItem), "")
            ElseIf Not cand.ExcluidaDaSeriacao Then
                cand.JustificacaoDaExclusao = ""
            End If
        End If


        ' AnoCurricular is the highest year among the lines, so lines for years 4 and 5 send 5.
        ' The agrupamento and escola come from the previous-year fields, while the MISI sending
        ' code is the session's agrupamento.
        Dim pm = New DadosDoCabecalho With {
            .NumeroDeIdentificacao = cand.NumeroDeIdentificacao,
            .AnoLetivo = cand.AnoLetivo,
            .CodigoAgrupamento = cand.CodigoAgrupamentoAnoAnterior,
            .CodigoEscola = cand.CodigoEscolaAnoAnterior,
            .CodigoMunicipio = cand.CodigoMunicipio,
            .AnoCurricular = cand.LinhasCandidatura.Select(Function(x) x.AnoCurricular).Max,
            .NEECEI = ckbCEI.Checked,
            .ReduzTurma = CKBReduzTurma.Checked,
            .PaisMenoresEEstudantes = cand.PaisEstudantesMenores,
            .Repetente = cand.Repetente,
            .Proveniencia = cand.Proveniencia,
            .CodigoAgrupamentoMISIEnvio = SharedFunctions.GetCodAgrupamento,
            .ExcluidaDaSeriacao = cand.ExcluidaDaSeriacao,
            .JustificacaoDaExclusao = cand.JustificacaoDaExclusao,
            .EscalaoAbonoFamilia = CInt(cmbAbonoFam.SelectedValue),
            .CandidaturaTardia = cand.CandidaturaTardia,
            .EEDelegadoNaoResidente = cand.EncarregadoDelegadoNaoResidente
        }
        Dim resp = CentralCandidaturasService.EnviaCandidaturas(Of DadosDoCabecalho)(cand.CodigoMunicipio, cand.AnoLetivo, cand.CodigoAgrupamentoMISIEnvio, pm, "/api/candidaturas/AtualizaDadosCandidatura", "")
        ' On any other status the form stays open and no event is raised, although cand already
        ' holds the new exclusion values.
        If resp.Status = System.Net.HttpStatusCode.OK Then
            Me.Close()
            Me.Dispose()
            RaiseEvent AtualizaInformacao(cand.ExcluidaDaSeriacao, ckbCEI.Checked, CKBReduzTurma.Checked, CInt(cmbAbonoFam.SelectedValue))
            MyMsg.W("Candidatura atualizada com sucesso.")
        End If

    End Sub

    Private Sub ckbValidada_CheckedChanged(sender As Object, e As EventArgs) Handles ckbValidada.CheckedChanged
        EnviaEstado()

    End Sub
    Private Sub EnviaEstado()
        Dim bl As New CandidaturasController
        ' Local lines are updated only after the central accepts the mark, and only those of the
        ' session's agrupamento.
        If bl.MarcaCandidatura(cand.Id, ckbValidada.Checked) Then
            For Each l In cand.LinhasCandidatura
                If l.CodigoAgrupamento = SharedFunctions.GetCodAgrupamento Then
                    l.Validada = ckbValidada.Checked
                End If
            Next
            RaiseEvent AtualizaCandidatura(cand)
        Else
            MyMsg.W("Não foi possível comunicar com a central do município")

            ' The box goes back to what the central holds, with the handler detached so the
            ' failed change is not sent again the other way.
            RemoveHandler ckbValidada.CheckedChanged, AddressOf ckbValidada_CheckedChanged
            ckbValidada.Checked = Not ckbValidada.Checked
            AddHandler ckbValidada.CheckedChanged, AddressOf ckbValidada_CheckedChanged
        End If
    End Sub

    Private Sub btFundir_Click(sender As Object, e As EventArgs) Handles btFundir.Click
        ' The merge dialog receives refreshCandidatura as its callback to report the resulting
        ' candidacy.
        Using frm = New JPesquisaCandidaturaPortal
            frm.Populate(cand, AddressOf refreshCandidatura)
            frm.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' The parameter shadows the cand field, so the event carries the candidacy handed back by the
    ''' merge dialog.
    ''' </summary>
    Private Sub refreshCandidatura(cand As CentralCandidaturas.CandidaturaCab)
        RaiseEvent AtualizaCandidatura(cand)
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub btDescartarCandidatura_Click(sender As Object, e As EventArgs) Handles btDescartarCandidatura.Click
        MyMsg.YN("Confirma que quer remover esta candidatura da central?", AddressOf RemoveCandidatura)
    End Sub

    Private Sub RemoveCandidatura()
        ' The curricular year sent is taken from the first line only.
        Dim AnoCur = cand.LinhasCandidatura.First.AnoCurricular
        Dim msg = CentralCandidaturasService.ApagaCandidaturaDeContinuacao(cand.NumeroDeIdentificacao, cand.AnoLetivo, cand.CodigoAgrupamentoMISIEnvio, cand.CodigoMunicipio, AnoCur, SessionHelper.Username)
        Me.Close()
        Me.Dispose()

        ' Any non-empty message from the service is shown, and RemoveCandidaturaAluno is raised
        ' either way.
        If Not String.IsNullOrEmpty(msg) Then MyMsg.W(msg)
        RaiseEvent RemoveCandidaturaAluno()
    End Sub

    Public Event AtualizaInformacao(excluido As Boolean, cei As Boolean, reduz As Boolean, abono As Integer)
    Public Event AtualizaCandidatura(candidatura As CentralCandidaturas.CandidaturaCab)
    Public Event RemoveCandidaturaAluno()

End Class
