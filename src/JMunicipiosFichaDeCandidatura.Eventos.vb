' Event handlers for the municipal application form. They decide which fields the current
' agrupamento may edit, react to grid, combo and checkbox changes, and send the edited header to
' the central through CentralCandidaturasService. The in-memory candidatura is the shared state:
' child dialogs return changed lines or a whole candidatura through AtualizaDados and
' AtualizaAreas, which rebuild the schools grid. dirtyWarning.IsInEditMode tracks unsaved edits
' and makes FormClosing ask before leaving. ReduzTurma and CEI share one attachment buffer,
' ficheiroRTP and nomeFicheiroRTP, which EnviaDados uploads before the header.
Imports Gizmox.WebGUI.Forms
Imports InovarSisoDal.CentralCandidaturas
Imports InovarDal
Imports InovarDal.DALMISI
Imports InovarMais.Core.Extensions
Imports EnsinoBasico

Partial Class JMunicipiosFichaDeCandidatura
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' EditaCamposExtra starts False and is raised by the first matching branch or, after them, by
    ''' DestrancaFormParaEscolaAnoAnterior. The controls are then enabled from that single flag.
    ''' </summary>
    Private Sub TrancarFormPorImportacao()

        EditaCamposExtra = False

        Dim agrupamentoCurrentUser As Integer = GetCodAgrupamento()
        ' This is a nullable code taken from the first line imported from the portal. With no such
        ' line it is Nothing, so the comparison in the first branch yields Nothing and that branch
        ' is skipped.
        Dim agrupamentoDeEnvioDaCandidatura = candidatura.LinhasCandidatura.Find(Function(x) x.ImportadoDoPortal)?.CodigoAgrupamento
        ' The originating line is the unplaced line with the lowest Id (none when every line is placed).
        Dim linhaOriginador = candidatura.LinhasCandidatura.OrderBy(Function(x) x.Id).FirstOrDefault(Function(x) Not x.Colocada)

        '## 1. a nova candidatura é aceite pela central e validada pelo agrupamento -> a escola destino não pode editar nada


        If CentralPermiteEdicao AndAlso candidatura.ImportadaDoPortal AndAlso agrupamentoCurrentUser = agrupamentoDeEnvioDaCandidatura Then
            EditaCamposExtra = True

            '## 2. A candidatura e digitada em SP e enviada (não validada) para a central -> a central pode editar o que bem entender
            'e se validar tranca as escolas excepto com candidatura a colocação


        ElseIf CentralPermiteEdicao AndAlso Not candidatura.ImportadaDoPortal AndAlso candidatura.CodigoAgrupamentoMISIEnvio = agrupamentoCurrentUser Then
            EditaCamposExtra = True

        ElseIf Not candidatura.ImportadaDoPortal AndAlso CentralPermiteEdicao Then
            EditaCamposExtra = True

            '3 destinada ao agrupameto a que pertence é para colocar a mesma edição mas com a bolinha se for de outro ano, claro que não a editam mas enviam para validação 
        ElseIf linhaOriginador?.CodigoAgrupamento = agrupamentoCurrentUser Then
            EditaCamposExtra = True


        End If

        DestrancaFormParaEscolaAnoAnterior()

        ' AndAlso binds before Or. The button shows when an unplaced line exists and the central
        ' allows editing, or whenever SessionHelper.Inovar is true.
        btnAdiarIngresso.Visible = candidatura.LinhasCandidatura.Any(Function(x) x.Colocada = False) AndAlso CentralPermiteEdicao Or SessionHelper.Inovar

        Me.ckbEncarregadoDelegadoNaoResidente.Enabled = Me.EditaCamposExtra
        Me.ckbTardia.Enabled = Me.EditaCamposExtra
        Me.ckbCEI.Enabled = Me.EditaCamposExtra

        Me.CKBReduzTurma.Enabled = Me.EditaCamposExtra
        Me.ckbRepetente.Enabled = Me.EditaCamposExtra
        Me.btnGuardar.Enabled = Me.EditaCamposExtra
        Me.CKBPaisMenoresEEstudantes.Enabled = Me.EditaCamposExtra
        Me.cmbAgrupamento.Enabled = Me.EditaCamposExtra
        Me.cmbEscola.Enabled = Me.EditaCamposExtra
        ' Even in edit mode, the student's identity and origin fields stay locked. Only the flags,
        ' the school choice and saving are opened.
        If Me.EditaCamposExtra Then
            Me.cmbProveniencia.Enabled = False
            Me.txtNomeAluno.Enabled = False
            Me.txtDocIndAluno.Enabled = False
            Me.txtProcesso.Enabled = False
            Me.txtCodPostalAluno.Enabled = False

        Else
            ' In read-only mode every child of the three group boxes is disabled, whatever was set
            ' individually above.
            For Each control As Control In Me.GroupBox1.Controls
                control.Enabled = False
            Next

            For Each control As Control In Me.GroupBox2.Controls
                control.Enabled = False
            Next

            For Each control As Control In Me.GroupBox3.Controls
                control.Enabled = False
            Next

            ' For this one fixed agrupamento code, the previous-year school combos are re-enabled
            ' after the group boxes were locked.
            If GetCodAgrupamento() = 1105158 Then
                Me.cmbAgrupamento.Enabled = True
                Me.cmbEscola.Enabled = True
            End If


        End If

    End Sub
    ''' <summary>
    ''' Grid handler that opens a line-edit dialog when the image cell of a row is clicked. Each
    ''' row's Tag carries its CandidaturaLinha. Header clicks have a negative RowIndex and are
    ''' ignored.
    ''' </summary>
    Private Sub dgEscolas_CellClick(ByVal sender As Object, ByVal e As Gizmox.WebGUI.Forms.DataGridViewCellEventArgs) Handles dgEscolas.CellClick
        If e.RowIndex < 0 Then Return
        Dim linha As CandidaturaLinha = dgEscolas.Rows(e.RowIndex).Tag
        If linha Is Nothing Then
            Return
        End If

        If e.ColumnIndex = dgtImagem.Index Then

            ' Lines of the user's own agrupamento open the full editor. Any other line opens the
            ' not-placed flag dialog, and only if its agrupamento is not in ListaAgrupamentos.
            If linha.CodigoAgrupamento = GetCodAgrupamento() Then
                Dim escola = New JMunicipiosInserirEscolaCandidatura()
                escola.PodeEditar = CentralPermiteEdicao
                escola.ImportadaDoPortal = candidatura.ImportadaDoPortal
                ' The editor receives the lines one preference above this one. For example, a line
                ' with Ordem 3 gets every line with Ordem 2.
                escola.ordemMenor = candidatura.LinhasCandidatura.Where(Function(x) x.Ordem = linha.Ordem - 1).ToList

                escola.PopulateForm(linha, candidatura)
                ' The dialog reports changes through AtualizaDados, which replaces the line and
                ' redraws the grid.
                AddHandler escola.AtualizaDados, AddressOf AtualizaDados
                escola.ShowDialog()
            Else
                If Not ListaAgrupamentos.Contains(linha.CodigoAgrupamento) Then
                    Dim frmNaoColocado = New JSinalizarNaoColocado
                    frmNaoColocado.Populate(AddressOf AtualizaDados, linha)
                    frmNaoColocado.ShowDialog()
                End If

            End If


        End If
    End Sub
    ''' <summary>
    ''' Replaces every line of the same establishment with the returned line, then rebuilds the
    ''' grid. The new line is appended, so its position in the list changes. Unsaved-edit tracking
    ''' is cleared.
    ''' </summary>
    Private Sub AtualizaDados(linha As CandidaturaLinha)
        Me.dirtyWarning.IsInEditMode = False
        candidatura.LinhasCandidatura.RemoveAll(Function(x) x.CodigoEstabelecimento = linha.CodigoEstabelecimento)
        candidatura.LinhasCandidatura.Add(linha)
        PreencheEscolas()
    End Sub
    ''' <summary>
    ''' Binds the agrupamento combo to the agrupamentos of the session's municipality. The display
    ''' and value members must match the property names of the returned objects.
    ''' </summary>
    Private Sub PreencheAgrupamentos()
        Dim a = CentralCandidaturasService.DaAgrupamentosConcelho(SessionHelper.CodigoMunicipio)
        Me.cmbAgrupamento.DisplayMember = "Nome_Agrupamento"
        Me.cmbAgrupamento.ValueMember = "Cod_Agrupamento"
        Me.cmbAgrupamento.DataSource = a
    End Sub
    ''' <summary>
    ''' Reloads the schools for the chosen agrupamento. Index 0 is treated as no choice and leaves
    ''' the school combo untouched.
    ''' </summary>
    Private Sub PreencheCMBEscolas()
        If cmbAgrupamento.SelectedIndex > 0 Then
            Dim codigoAgrupamento As Integer = cmbAgrupamento.SelectedValue
            Dim escolas As List(Of DALMISI.Escolas_Misi)
            escolas = CentralCandidaturasService.DaEscolaAgrupamento(codigoAgrupamento)
            cmbEscola.ValueMember = "Cod_Escola"
            cmbEscola.DisplayMember = "Nome"
            cmbEscola.DataSource = escolas

            ' Proveniencia is derived only while the user is working in the combo, so selections
            ' made in code do not overwrite the stored value.
            If cmbAgrupamento.Focused Then
                Dim selection As Agrupamentos_Misi = cmbAgrupamento.SelectedItem

                ' The fixed agrupamento code maps to proveniencia 1, and an entry whose
                ' Pk_AgrupamentoMISI is -1 maps to 2. Every other entry is looked up by
                ' municipality and agrupamento.
                If selection.Cod_Agrupamento = 999999 Then
                    Me.cmbProveniencia.SelectedValue = 1
                ElseIf selection.Pk_AgrupamentoMISI = -1 Then
                    Me.cmbProveniencia.SelectedValue = 2
                Else
                    Me.cmbProveniencia.SelectedValue = CentralCandidaturasService.DaCodigoProveniencia(GetCodMunicipio, selection.Cod_Agrupamento)
                End If
            End If
        End If


    End Sub
    Private Sub cmbAgrupamento_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbAgrupamento.SelectedValueChanged
        PreencheCMBEscolas()

        ' CInt of an empty SelectedValue gives 0, so this case is skipped. For the fixed code, the
        ' school combo is moved to its second item.
        If CInt(cmbAgrupamento.SelectedValue) = 999999 Then
            cmbEscola.SelectedIndex = 1
        End If

        GereCondicional()

    End Sub
    ''' <summary>
    ''' With unsaved edits, the close is cancelled and the user is asked. Fecha clears the flag
    ''' first, so its own Close passes this check.
    ''' </summary>
    Private Sub JMunicipiosFichaDeCandidatura_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.dirtyWarning.IsInEditMode Then
            MyMsg.YN("Os dados não foram guardados." & vbCrLf & "Deseja sair sem gravar?", AddressOf Fecha, Nothing)
            e.Cancel = True


        End If
    End Sub
    Private Sub Fecha()
        Me.dirtyWarning.IsInEditMode = False
        Me.Close()
    End Sub
    Private Sub txtLocalidadeAluno_Leave(sender As Object, e As EventArgs) Handles txtLocalidadeAluno.Leave
        ' The guardian's locality follows the student's only when both postal codes are the same
        ' text.
        If Me.txtCodPostalAluno.Text = Me.txtCodPostalResidenciaEE.Text Then
            Me.txtLocalidadeResidenciaEE.Text = Me.txtLocalidadeAluno.Text
        End If
    End Sub

    ''' <summary>
    ''' Copies the unsaved workplace fields into candidatura first, because the areas dialog reads
    ''' them from that object, not from the form.
    ''' </summary>
    Private Sub btnAreaInfluencia_Click(sender As Object, e As EventArgs) Handles btnAreaInfluencia.Click
        If dirtyWarning.IsInEditMode Then
            candidatura.LocalidadeTrabalhoEncEduc = Me.txtLocalidadeEmpregoEE.Text
            candidatura.CodigoPostalTrabalhoEncEduc = Me.txtCodPostalEmpregoEE.Text
            candidatura.MoaradaTrabalhoEncEduc = Me.txtMoradaEmpregoEE.Text
        End If

        Dim JEditarAreasInfluencia As New JEditarAreasInfluencia
        JEditarAreasInfluencia.PopulateForm(candidatura)
        AddHandler JEditarAreasInfluencia.AtualizaAreas, AddressOf AtualizaAreas
        JEditarAreasInfluencia.CentralPermiteEdicao = CentralPermiteEdicao
        JEditarAreasInfluencia.ShowDialog()

    End Sub

    ''' <summary>
    ''' The dialog returns a whole CandidaturaCab, which replaces the form's object before the grid
    ''' is rebuilt.
    ''' </summary>
    Private Sub AtualizaAreas(_candidatura As CandidaturaCab)
        candidatura = _candidatura
        PreencheEscolas()
    End Sub
    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        ' An agrupamento chosen without a school (index 0 or none) blocks saving. So does ticking
        ' exclusion while the reason combo is still at index 0.
        If cmbAgrupamento.Enabled AndAlso cmbAgrupamento.SelectedIndex > 0 AndAlso cmbEscola.Enabled AndAlso cmbEscola.SelectedIndex <= 0 Then

            MyMsg.W("Tem de escolher a escola de frequência do ano anterior")
        ElseIf Me.ckbExcluirDaSeriacao.Visible AndAlso ckbExcluirDaSeriacao.Checked AndAlso cmbMotivoDaExclusao.SelectedIndex = 0 Then
            MyMsg.W("Tem de selecionar uma justificação para excluir a candidatura." & vbCrLf &
                    "Candidaturas excluídas não serão colocadas pela central.")
        Else
            EnviaDados(True)

        End If
    End Sub
    ''' <summary>
    ''' Copies the form's flags into candidatura, builds a DadosDoCabecalho, handles the attachment,
    ''' then posts the header. enviaExclusao False leaves the exclusion fields on candidatura
    ''' unchanged.
    ''' </summary>
    Public Sub EnviaDados(enviaExclusao As Boolean)

#Region "atualizar candidatura"
        candidatura.NeeCei = Me.ckbCEI.Checked

        candidatura.NeeReduzTurma = Me.CKBReduzTurma.Checked

        candidatura.PaisEstudantesMenores = Me.CKBPaisMenoresEEstudantes.Checked

        candidatura.Repetente = Me.ckbRepetente.Checked

        candidatura.CandidaturaTardia = Me.ckbTardia.Checked

        candidatura.EncarregadoDelegadoNaoResidente = Me.ckbEncarregadoDelegadoNaoResidente.Checked

        candidatura.EscalaoAbonoFamilia = Me.cmbAbonoFam.SelectedValue

        If enviaExclusao AndAlso Me.ckbExcluirDaSeriacao.Visible Then

            candidatura.ExcluidaDaSeriacao = Me.ckbExcluirDaSeriacao.Checked


            ' The justification is the displayed text of the chosen reason. It is emptied when
            ' exclusion is unticked.
            candidatura.JustificacaoDaExclusao = If(candidatura.ExcluidaDaSeriacao, Me.cmbMotivoDaExclusao.GetItemText(Me.cmbMotivoDaExclusao.SelectedItem), "")

        End If
        Dim novoCodigoEscola As Integer = 0
        Dim novoCodigoAgrupamento As Integer = 0

        '###Alterar o CodigoAgrupamento
        '###Alterar o Codigo da Escola
        If Me.cmbAgrupamento.Enabled AndAlso Me.cmbEscola.Enabled AndAlso CInt(Me.cmbAgrupamento.SelectedValue) <> 0 AndAlso CInt(Me.cmbEscola.SelectedValue) <> 0 Then
            novoCodigoEscola = Me.cmbEscola.SelectedValue
            candidatura.CodigoEscolaAnoAnterior = Me.cmbEscola.SelectedValue
            novoCodigoAgrupamento = Me.cmbAgrupamento.SelectedValue
            candidatura.CodigoAgrupamentoAnoAnterior = Me.cmbAgrupamento.SelectedValue
        Else
            novoCodigoAgrupamento = candidatura.CodigoAgrupamentoAnoAnterior
            novoCodigoEscola = candidatura.CodigoEscolaAnoAnterior
        End If

#End Region

        'criar DadosDoCabecalho
        Dim d As New DadosDoCabecalho

        d.NumeroDeIdentificacao = candidatura.NumeroDeIdentificacao
        d.AnoLetivo = candidatura.AnoLetivo
        d.CodigoAgrupamento = novoCodigoAgrupamento
        d.CodigoEscola = novoCodigoEscola
        d.CodigoMunicipio = candidatura.CodigoMunicipio

        ' The header carries the highest curricular year among the lines. Max throws if the
        ' candidatura has no lines.
        d.AnoCurricular = candidatura.LinhasCandidatura.Select(Function(x) x.AnoCurricular).Max
        d.NEECEI = Me.ckbCEI.Checked
        d.ReduzTurma = Me.CKBReduzTurma.Checked
        d.PaisMenoresEEstudantes = Me.CKBPaisMenoresEEstudantes.Checked
        d.Repetente = Me.ckbRepetente.Checked

        ' Proveniencia is sent as the combo's display text, not its value.
        d.Proveniencia = cmbProveniencia.Text
        d.CodigoAgrupamentoMISIEnvio = GetCodAgrupamento()
        d.ExcluidaDaSeriacao = candidatura.ExcluidaDaSeriacao
        d.JustificacaoDaExclusao = candidatura.JustificacaoDaExclusao
        d.CandidaturaTardia = candidatura.CandidaturaTardia
        d.EEDelegadoNaoResidente = candidatura.EncarregadoDelegadoNaoResidente
        d.EscalaoAbonoFamilia = candidatura.EscalaoAbonoFamilia
        d.Processo = candidatura.Processo

        ' The attachment (of ReduzTurma or CEI, which share it) is uploaded before the header, and
        ' only when a file was picked in this session. With both unticked, every save deletes it.
        If (CKBReduzTurma.Checked OrElse ckbCEI.Checked) AndAlso Not String.IsNullOrEmpty(nomeFicheiroRTP) Then
            CentralCandidaturasService.EnviaAnexoRTP(candidatura.Id, ficheiroRTP, nomeFicheiroRTP, "/api/candidaturas/SaveRTP")
        End If

        If CKBReduzTurma.Checked = False AndAlso ckbCEI.Checked = False Then
            CentralCandidaturasService.DeleteAnexoRTP("/api/candidaturas/DeleteRTP/{0}".FormatWith(candidatura.Id))
        End If

        Dim response As MyResponse = CentralCandidaturasService.EnviaCandidaturas(candidatura.CodigoMunicipio, candidatura.AnoLetivo, candidatura.CodigoAgrupamentoMISIEnvio, d, "/api/candidaturas/AtualizaDadosCandidatura", "")

        ' On any status other than OK nothing is reported, and the edit flag stays set, so closing
        ' still warns.
        If response.Status = Net.HttpStatusCode.OK Then
            dirtyWarning.IsInEditMode = False
            RaiseEvent AtualizaCandidatura(candidatura)
            MyMsg.W("Candidatura atualizada com sucesso.")
        End If
    End Sub
    ''' <summary>
    ''' Closes without the unsaved-data question, because Fecha clears the edit flag before closing.
    ''' </summary>
    Private Sub AvisoFechado(sender As Object, e As FormClosedEventArgs)
        Fecha()
    End Sub
    ''' <summary>
    ''' Shows the button's tooltip text as a message box.
    ''' </summary>
    Private Sub btnCei_Click(sender As Object, e As EventArgs) Handles btnCei.Click
        MyMsg.W(ToolTip1.GetToolTip(btnCei))

    End Sub
    Private Sub ckbValidada_CheckedChanged(sender As Object, e As EventArgs) Handles ckbValidada.CheckedChanged
        EnviaEstado()
    End Sub
    ''' <summary>
    ''' Line flags change only after the central accepts. On failure the box goes back to its
    ''' previous state with its handler detached, so nothing is resent.
    ''' </summary>
    Private Sub EnviaEstado()
        ' The Validada flag is only set on lines of the user's own agrupamento. Lines of other
        ' agrupamentos keep their value.
        Dim cc As New CandidaturasController
        If cc.MarcaCandidatura(candidatura.Id, ckbValidada.Checked) = True Then
            For Each l In candidatura.LinhasCandidatura
                If l.CodigoAgrupamento = GetCodAgrupamento() Then
                    l.Validada = ckbValidada.Checked
                End If
            Next
            RaiseEvent AtualizaCandidatura(candidatura)
        Else
            MyMsg.W("Não foi possível comunicar com a central do município")
            ' The handler is detached while the box is reverted, so the revert does not trigger
            ' another EnviaEstado call.
            RemoveHandler ckbValidada.CheckedChanged, AddressOf ckbValidada_CheckedChanged
            Me.ckbValidada.Checked = Not Me.ckbValidada.Checked
            AddHandler ckbValidada.CheckedChanged, AddressOf ckbValidada_CheckedChanged
        End If
    End Sub

    ''' <summary>
    ''' The user confirms first. ConverterCandidatura runs only on yes.
    ''' </summary>
    Private Sub btnAdiarIngresso_Click(sender As Object, e As EventArgs) Handles btnAdiarIngresso.Click
        Dim msg = "Ao adiar o ingresso serão invalidadas as linhas ao 1.º ano e adicionada, se não presente, uma linha para o JI que o candidato já frequenta." & Environment.NewLine & Environment.NewLine & "Deseja adiar o ingresso?"
        MyMsg.YN(msg, AddressOf ConverterCandidatura, Nothing)
    End Sub
    ''' <summary>
    ''' Asks the central to postpone, reloads the candidatura by Id, closes and disposes this form,
    ''' then hands the fresh copy to listeners.
    ''' </summary>
    Private Sub ConverterCandidatura()
        CentralCandidaturasService.EnviaAdiarIngresso(candidatura.Id)
        Dim cc As New CandidaturasController
        Dim c = cc.getCandidaturaByID(candidatura.Id)
        Me.Close()
        Me.Dispose()
        RaiseEvent AtualizaCandidatura(c)

    End Sub
    ''' <summary>
    ''' The reason combo is usable only while exclusion is ticked. Unticking resets it to index 0,
    ''' which btnGuardar treats as no reason.
    ''' </summary>
    Private Sub ckbExcluirDaSeriacao_CheckedChanged(sender As Object, e As EventArgs) Handles ckbExcluirDaSeriacao.CheckedChanged
        Me.cmbMotivoDaExclusao.Enabled = Me.ckbExcluirDaSeriacao.Checked
        If Me.ckbExcluirDaSeriacao.Checked Then
            PreencheMotivosDaExclusao()
        Else
            Me.cmbMotivoDaExclusao.SelectedIndex = 0
        End If
    End Sub
    Private Sub PreencheMotivosDaExclusao()
        ' Fills the list only once per form. Later ticks keep the existing items and selection.
        If cmbMotivoDaExclusao.Items.Any Then Return

        Dim lista = CandidaturasController.GetListaDeJustificacoesExclusao(False)

        Dim tbl As New DataTable

        tbl.SetStructure(Of String, String)
        ' Key and value are the same text, so SelectedValue can be set straight from the stored
        ' justification.
        lista.ForEach(Sub(i) tbl.AddRow(i, i, True))
        cmbMotivoDaExclusao.SetDataSource(tbl, "Key", "Value")
        cmbMotivoDaExclusao.TrySetAutoDropDownWidth()
        cmbMotivoDaExclusao.SelectedIndex = 0
        ' A stored justification not in the current list leaves the selection at index 0.
        If lista.Contains(candidatura.JustificacaoDaExclusao) Then
            cmbMotivoDaExclusao.SelectedValue = candidatura.JustificacaoDaExclusao
        End If

    End Sub

    Private Sub OpenFileDialog1_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        ' Only the first posted file is read. It is kept in memory, and sent again with each save,
        ' until another file is picked.
        Dim f As Gizmox.WebGUI.Common.Resources.HttpPostedFileHandle = OpenFileDialog1.Files.Item(0)

        ' The server-side upload file is opened and copied into memory.
        Using fs = New System.IO.FileStream(f.FileName, IO.FileMode.Open)

            Me.ficheiroRTP = fs.ToByteArray(8192)
            Me.nomeFicheiroRTP = System.IO.Path.GetFileName(f.PostedFileName)
            ' The handler is detached so that ticking the box here does not reopen the file
            ' dialog.
            RemoveHandler CKBReduzTurma.CheckedChanged, AddressOf CKBReduzTurma_CheckedChanged
            CKBReduzTurma.Checked = True
            Me.lblRTP.Visible = True
            AddHandler CKBReduzTurma.CheckedChanged, AddressOf CKBReduzTurma_CheckedChanged
        End Using
    End Sub
    ''' <summary>
    ''' Same as the ReduzTurma picker, but it ticks CEI. Because both share ficheiroRTP, picking
    ''' here replaces any file picked for ReduzTurma.
    ''' </summary>
    Private Sub OpenFileDialog3_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog3.FileOk
        Dim f As Gizmox.WebGUI.Common.Resources.HttpPostedFileHandle = OpenFileDialog3.Files.Item(0)

        Using fs = New System.IO.FileStream(f.FileName, IO.FileMode.Open)

            Me.ficheiroRTP = fs.ToByteArray(8192)
            Me.nomeFicheiroRTP = System.IO.Path.GetFileName(f.PostedFileName)
            RemoveHandler ckbCEI.CheckedChanged, AddressOf ckbCEI_CheckedChanged
            ckbCEI.Checked = True
            Me.lblRTP.Visible = True
            AddHandler ckbCEI.CheckedChanged, AddressOf ckbCEI_CheckedChanged
        End Using
    End Sub
    ''' <summary>
    ''' A file picked in this session is served from memory. Otherwise the stored attachment is
    ''' fetched from the central.
    ''' </summary>
    Private Sub lblRTP_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblRTP.LinkClicked

        If ficheiroRTP IsNot Nothing AndAlso ficheiroRTP.Length > 0 Then

            SendFile(ficheiroRTP, nomeFicheiroRTP)
        Else

            Dim resp = CentralCandidaturasService.GetFile("/api/candidaturas/GetRTP/{0}".FormatWith(candidatura.Id))


            ' Item1 is the file name and Item2 the bytes. An empty name is treated as a failed
            ' download.
            If String.IsNullOrEmpty(resp.Item1) Then
                MyMsg.W("Não foi possivel recuperar o anexo. Por favor submeta-o novamente (usando o visto correspondente).")
            Else
                SendFile(resp.Item2, resp.Item1)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Ticking is undone at once and the file dialog is shown. The box becomes checked only in
    ''' OpenFileDialog1_FileOk, so cancelling leaves it unchecked.
    ''' </summary>
    Private Sub CKBReduzTurma_CheckedChanged(sender As Object, e As EventArgs)
        If CKBReduzTurma.Checked Then
            RemoveHandler CKBReduzTurma.CheckedChanged, AddressOf CKBReduzTurma_CheckedChanged
            CKBReduzTurma.Checked = False
            AddHandler CKBReduzTurma.CheckedChanged, AddressOf CKBReduzTurma_CheckedChanged

            OpenFileDialog1.Title = "Anexar comprovativo da sinalização"
            OpenFileDialog1.ShowDialog()
        Else
            ' The attachment link is hidden even if CEI is still ticked.
            Me.lblRTP.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Works like the ReduzTurma handler, through OpenFileDialog3 and its FileOk handler.
    ''' </summary>
    Private Sub ckbCEI_CheckedChanged(sender As Object, e As EventArgs)
        If ckbCEI.Checked Then
            RemoveHandler ckbCEI.CheckedChanged, AddressOf ckbCEI_CheckedChanged
            ckbCEI.Checked = False
            AddHandler ckbCEI.CheckedChanged, AddressOf ckbCEI_CheckedChanged

            OpenFileDialog3.Title = "Anexar comprovativo da sinalização"
            OpenFileDialog3.ShowDialog()
        Else
            Me.lblRTP.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Opens an annotation control as an overlay on this form, placed just below the panel and
    ''' offset left from its right edge.
    ''' </summary>
    Private Sub pnlAnotacao_Click(sender As Object, e As EventArgs) Handles pnlAnotacao.Click
        Dim anotacao As New ctrlAnotacao With {.Location = New Point(pnlAnotacao.Right - 447, pnlAnotacao.Bottom)}
        ' After saving, the callback stores the text on candidatura and notifies listeners.
        anotacao.Populate(candidatura.Id, candidatura.Anotacoes, Sub(texto)
                                                                     UpdateAnotacao(texto)
                                                                     RaiseEvent AtualizaCandidatura(candidatura)
                                                                 End Sub)
        Me.Controls.Add(anotacao)
        anotacao.BringToFront()
    End Sub
    Private Sub btCondicional_Click(sender As Object, e As EventArgs) Handles btCondicional.Click

        ' The central creates the conditional line. Its school name is then filled in from the
        ' school list, matched on municipality, agrupamento and school.
        Dim linha As CandidaturaLinha = CentralCandidaturasService.CriaLinhaCondicional(candidatura.Id, "")
        Dim escola = CentralCandidaturasService.DaEscolas(New List(Of Integer)({linha.CodigoEscola})).Find(Function(x) x.Cod_Municipio = GetCodMunicipio And x.Cod_Agrupamento = linha.CodigoAgrupamento And x.Cod_Escola = linha.CodigoEscola)
        If escola IsNot Nothing Then
            linha.NomeEscola = escola.Nome
        End If

        candidatura.LinhasCandidatura.Add(linha)
        ' Reruns the Load handler, with Nothing as event args, to rebuild the whole form from the
        ' updated candidatura.
        JMunicipiosFichaDeCandidatura_Load(Me, Nothing)
    End Sub

End Class
