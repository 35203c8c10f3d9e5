' Fills and displays a candidacy form for the central enrolment process from a CandidaturaCab
' object. The Load handler sets the titles from the central school year and sets up the
' dirty-change warning on the data group. It then fills the combos, the schools grid and the form
' fields, and enables saving according to CentralPermiteEdicao. The candidatura property and
' CentralPermiteEdicao are shared by most fill routines, so the candidacy should be assigned
' before Load runs. Warnings stay off while the fill runs, and checkbox handlers are detached
' while their values are set, so the fill is not treated as user edits.
Imports InovarMais.Core.Web
Imports System.Drawing
Imports Gizmox.WebGUI.Common.Resources
Imports InovarAlunos.EmbeddedResources
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions
Imports InovarMais.Core
Imports InovarServices.EnsinoBasico
Imports InovarSisoDal.CentralCandidaturas
Imports InovarDal.DALIDENT
Imports InovarAlunos.Commons
Imports InovarServices.GLOBAL_
Imports InovarServices


Partial Public Class JMunicipiosFichaDeCandidatura
    Inherits FormBase

    ''' <summary>
    ''' The candidacy shown by the form; the caller may assign it before Load, otherwise Load
    ''' creates an empty one so the fill routines have an object to read.
    ''' </summary>
    Public Property candidatura As CandidaturaCab


    Private Sub JMunicipiosFichaDeCandidatura_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Utilizador = SessionHelper.Username

        Dim anoLetivoCentral = SharedFunctions.GetAnoLetivoCentral()
        ' The title shows the year before the central year. For example, a value of 2024 gives
        ' "2023/2024" in the labels and "FICHA DE CANDIDATURA PARA 2024/2025" as the form title.
        Dim anoLectivoNomeAnterior = (anoLetivoCentral - 1).ToString & "/" & anoLetivoCentral.ToString
        'Actualizar titulos
        Label8.Text = "Agrupamento em " & anoLectivoNomeAnterior
        Label9.Text = "Escola em " & anoLectivoNomeAnterior
        Me.Text = "FICHA DE CANDIDATURA PARA " & anoLetivoCentral.ToString & "/" & (anoLetivoCentral + 1).ToString

        ' Every control inside GroupBox3 is watched for changes except ckbValidada, and warnings
        ' stay disabled until the end of Load.
        dirtyWarning.SetControlsToHandlerWhenDirty(GroupBox3)
        dirtyWarning.RemoveControlToHandlerWhenDirty(ckbValidada)
        dirtyWarning.SetWarningCostumeTemplate("AlertGravarGrande")
        dirtyWarning.SetWarningsToEnableTo(False)
        dirtyWarning.SetOriginalWarningControlTemplate()
        If candidatura Is Nothing Then
            candidatura = New CandidaturaCab()
        End If
        ' Only recomputed when there are lines, from the highest curricular year among them, and
        ' before the fill below reads it. With no lines, CentralPermiteEdicao keeps whatever value
        ' the caller set, False by default.
        If candidatura.LinhasCandidatura.Any Then
            CentralPermiteEdicao = SharedFunctions.CentralPermiteEdicao(candidatura.LinhasCandidatura.Max(Function(l) l.AnoCurricular))
        End If
        ' The options group is disabled while the grid and data are being filled and enabled again
        ' once GereCondicional has run.
        grpOpcoes.Enabled = False

        ' Combos are bound before PreencheDados because it later assigns SelectedValue or Text on
        ' cmbDocIdenEE, cmbAgrupamento, cmbProveniencia and cmbAbonoFam, which needs their data
        ' sources in place.
        preencheTipoIdent(cmbDocIdenEE)

        PreencheAgrupamentos()
        PreencheProveniencia()
        PreencheEscolas()
        PreencheEscalaoAbonoFamilia()
        PreencheDados()
        ' Passing the current value back refreshes the annotation icon and tooltip without
        ' changing the text.
        UpdateAnotacao(candidatura.Anotacoes)
        pnlAnotacao.Visible = True
        GereCondicional()
        grpOpcoes.Enabled = True
        btnAreaInfluencia.Enabled = True

        btnGuardar.Enabled = CentralPermiteEdicao
        ' IIf returns Object, hence the ToString; the tooltip is empty when editing is allowed.
        ToolTip1.SetToolTip(btnGuardar, IIf(CentralPermiteEdicao, "", "Central de matriculas não está disponível para receber modificações na candidatura").ToString())
        ' Warnings are re-armed only after all values have been set, so only later user changes
        ' mark the form as dirty.
        dirtyWarning.IsInEditMode = False
        dirtyWarning.SetWarningsToEnableTo(True)
    End Sub

    ''' <summary>
    ''' Stores the annotation on the candidacy and shows an open or closed eye; Nothing and an empty
    ''' string both count as no annotations.
    ''' </summary>
    Private Sub UpdateAnotacao(ByVal anotacao As String)
        candidatura.Anotacoes = anotacao
        ToolTip1.SetToolTip(pnlAnotacao, If(String.IsNullOrEmpty(candidatura.Anotacoes), "Sem anotações", "Com anotações"))
        pnlAnotacao.BackgroundImage = If(String.IsNullOrEmpty(candidatura.Anotacoes), MyResources.GetIcon(MyResourcesIcons.eye_off), MyResources.GetIcon(MyResourcesIcons.eye_on))
    End Sub
    ''' <summary>
    ''' Bloqueia os controlos do form.
    ''' </summary>
    Public Sub SetReadOnly()
        ' Disabling the form also disables every child control.
        Me.Enabled = False
    End Sub

    Private Sub PreencheEscolas()
        ' Clearing first keeps a repeated call from duplicating rows.
        dgEscolas.Rows.Clear()

        If Not candidatura.LinhasCandidatura.Any Then
            'não há escolas, nada a fazer 
            Return
        End If
        ' The text takes the year description from the first line in list order.
        grpOpcoes.Text = "Opções " & String.Format("({0})", candidatura.LinhasCandidatura.FirstOrDefault().AnoDescricao)

        Dim AnosCurriculares = CentralCandidaturasService.AnosCurriculares()

        ' Rows are added in ascending preference order, whatever the order of the list.
        For Each linha As CandidaturaLinha In (From e In candidatura.LinhasCandidatura Order By e.OrdemPreferencia)
            ' The tuple whose Item1 matches the line's teaching type supplies, through Item2, the
            ' text shown before the course name.
            Dim AnosCurricularesConverted = AnosCurriculares.FirstOrDefault(Function(ap) linha.TipoEnsino = ap.Item1)


            dgEscolas.Rows.Add(linha.OrdemPreferencia,
                               UiExtensions.ReduzNomeEscolaMunicipio(linha.NomeEscola, SharedFunctions.GetNomeMunicipio()),
                                       AnosCurricularesConverted.Item2 & " / " & UiExtensions.ReduzNomeCursoMunicipio(linha.NomeCurso),
                                       linha.Disciplinas,
                                        BoolToPT(linha.FrequentouIpssDaArea),
                                        GetStatusIrmaos(linha),
                                        BoolToPT(linha.SitInfluenciaMoradaResidenciaEncEduc = 1),
                                        BoolToPT(linha.SitInfluenciaMoradaTrabalhoEncEduc = 1),
                                        BoolToPT(linha.SitInfluenciaMoradaAluno = 1),
                                        BoolToPT(linha.ColocadaPorForcaMaior))


            ' Lines of the current agrupamento, or of an agrupamento outside ListaAgrupamentos,
            ' get a help icon and carry the line in the row Tag; other rows have no Tag.
            If linha.CodigoAgrupamento = SharedFunctions.GetCodAgrupamento() OrElse Not SharedFunctions.ListaAgrupamentos.Contains(linha.CodigoAgrupamento) Then
                dgEscolas.LastRow().Cells(dgtImagem.Index).Value = MyResources.GetIcon(MyResourcesIcons.help)
                dgEscolas.LastRow().Tag = linha
            End If

            If (linha.CodigoAgrupamento <> SharedFunctions.GetCodAgrupamento()) Then
                dgEscolas.LastRow().DefaultCellStyle.BackColor = Color.FromArgb(241, 241, 241)
            End If

            ' Set after the grey background, so an invalidated line shows pink even when it
            ' belongs to another agrupamento.
            If linha.InvalidadaPorForcaMaior Then
                dgEscolas.LastRow.ToolTipText(linha.JustificacaoForcaMaior)
                dgEscolas.LastRow().DefaultCellStyle.BackColor = Color.LightPink
            End If

            If linha.ColocadaPorForcaMaior Then
                dgEscolas.LastRow().Cells(dgtPS.Index).ToolTipText = "Candidato pré-selecionado para esta oferta"
            End If

        Next
    End Sub

    ''' <summary>
    ''' Recorded sibling years give "Sim" even if the flag is False; the flag alone gives "Talvez";
    ''' neither gives an empty cell.
    ''' </summary>
    Private Function GetStatusIrmaos(ByVal l As CandidaturaLinha) As String
        If Not String.IsNullOrEmpty(l.AnosFreqIrmaos) Then Return "Sim"
        If l.TemIrmaosNaEscola Then Return "Talvez"
        Return ""
    End Function

    ''' <summary>
    ''' False maps to an empty cell rather than a "no", so the grid only marks positives.
    ''' </summary>
    Private Function BoolToPT(ByVal val As Boolean) As String
        Return If(val, "Sim", "")
    End Function

    ''' <summary>
    ''' Builds the family allowance tiers: key 0 shown as "--" for no tier, then keys 1 to 6 shown
    ''' as themselves.
    ''' </summary>
    Private Sub PreencheEscalaoAbonoFamilia()
        Dim dtAbono As New DataTable()
        dtAbono.SetStructure()
        dtAbono.Rows.Add(0, "--")
        For index = 1 To 6
            dtAbono.Rows.Add(index, index)
        Next
        dtAbono.AcceptChanges()

        cmbAbonoFam.SetDataSource(dtAbono, "Key", "Value")
    End Sub
    Private Sub preencheTipoIdent(ByVal combo As Gizmox.WebGUI.Forms.ComboBox)
        Dim u As New UtilService
        combo.DataSource = u.DaTipoIdentificacao(False)
        combo.ValueMember = "PKTipoIdent"
        combo.DisplayMember = "TipoIdent"
    End Sub
    Sub PreencheProveniencia()
        Dim proveniencias = CentralCandidaturasService.Proveniencia
        ' The provenance items are tuples: Item1 is the value and Item2 the displayed text.
        cmbProveniencia.ValueMember = "Item1"
        cmbProveniencia.DisplayMember = "Item2"
        cmbProveniencia.DataSource = proveniencias
    End Sub
    Sub PreencheDados()
        Dim descrNEE = "Com necessidades educativas específicas de acordo com o previsto nos artigos 27.º e 36.º do Decreto -Lei n.º 54/2018, de 6 de julho, na redação conferida pela Lei n.º 116/2019, de 13 de setembro."
        Dim descrCEI = "PEI ou apoio CAA"

        ' The preselection column shows when some line is preselected or no line can be selected;
        ' for example two selectable lines with none preselected hide it, and the options column
        ' takes the freed 25 pixels.
        dgtPS.Visible = candidatura.LinhasCandidatura.Any(Function(c) c.ColocadaPorForcaMaior) Or Not candidatura.LinhasCandidatura.Any(Function(c) c.PodeSerSelecionado)
        If dgtPS.Visible = False Then
            dgtOpcoes.Width += 25
        End If
        ckbCEI.Text = descrCEI

        ToolTip1.SetToolTip(ckbCEI, descrNEE)
        ToolTip1.SetToolTip(btnCei, descrNEE)

        ' A deferred admission replaces the exclusion checkbox and motive with a notice; otherwise
        ' the exclusion state comes from the candidacy.
        If CandidaturasController.VerificaSeAdiamento(candidatura.JustificacaoDaExclusao) Then
            ckbExcluirDaSeriacao.Visible = False
            cmbMotivoDaExclusao.Visible = False
            lblAvisoAdiamento.Text = CandidaturasController.GetTextoAdiamento()
            lblAvisoAdiamento.Visible = True
        Else
            ckbExcluirDaSeriacao.Visible = True
            cmbMotivoDaExclusao.Visible = True
            lblAvisoAdiamento.Visible = False
            ckbExcluirDaSeriacao.Checked = candidatura.ExcluidaDaSeriacao
        End If


        ' For some identification numbers the process number stays hidden; a process of 0 shows as
        ' empty.
        If Not SharedFunctions.ProcessoOculto(candidatura.NumeroDeIdentificacao) Then
            txtProcesso.Text = If(candidatura.Processo <> 0, candidatura.Processo.ToString, "")
        End If

        lblIDMatricula.Visible = False
        txtIDMatricula.Visible = False
        If Not String.IsNullOrEmpty(candidatura.IdMatriculaDoPortal) Then
            lblIDMatricula.Visible = True
            txtIDMatricula.Visible = True
            txtIDMatricula.Text = candidatura.IdMatriculaDoPortal
        End If

        txtDocIndAluno.Text = candidatura.NumeroDeIdentificacao
        txtNomeAluno.Text = candidatura.NomeAluno
        ' 1900-01-01 means no date, and the field then shows today's date instead.
        txtDtnNascimento.Text = If(candidatura.DataNascimento <> New DateTime(1900, 1, 1), candidatura.DataNascimento.ToLocalTime().ToString("dd-MM-yyyy"), Dates.To_ddmmyyyy_ZeroPadded(DateTime.Now))

        txtMoradaAluno.Text = candidatura.MoaradaAluno
        ' The placeholder postal code "0000-000" is shown as empty; the same applies to the
        ' guardian's residence and work postal codes below.
        txtCodPostalAluno.Text = If(candidatura.CodigoPostalAluno = "0000-000", "", candidatura.CodigoPostalAluno)
        txtLocalidadeAluno.Text = candidatura.LocalidadeAluno

        ckbNEEDeclarado.Checked = candidatura.NEEDeclarado
        ' Handlers are detached while Checked is set so loading a value does not run the change
        ' logic.
        RemoveHandler CKBReduzTurma.CheckedChanged, AddressOf CKBReduzTurma_CheckedChanged
        CKBReduzTurma.Checked = candidatura.NeeReduzTurma
        AddHandler CKBReduzTurma.CheckedChanged, AddressOf CKBReduzTurma_CheckedChanged
        RemoveHandler ckbCEI.CheckedChanged, AddressOf ckbCEI_CheckedChanged
        ckbCEI.Checked = candidatura.NeeCei
        AddHandler ckbCEI.CheckedChanged, AddressOf ckbCEI_CheckedChanged

        ' The first line, by preference, whose agrupamento is central names who may edit the
        ' candidacy data.
        Dim linha As CandidaturaLinha = (From Lin In candidatura.LinhasCandidatura Order By Lin.OrdemPreferencia Where UiExtensions.EscolaCentral(Lin.CodigoAgrupamento)).FirstOrDefault()
        If linha IsNot Nothing Then
            GroupBox3.Text = "Dados da candidatura (editável por " + CentralCandidaturasService.DaNomeAgrupamentoOuEscola(linha.CodigoAgrupamento) + ")"
        Else
            GroupBox3.Text = "Dados da candidatura"
        End If
        lblRTP.Visible = CKBReduzTurma.Checked

        CKBPaisMenoresEEstudantes.Checked = candidatura.PaisEstudantesMenores
        ckbEncarregadoDelegadoNaoResidente.Checked = candidatura.EncarregadoDelegadoNaoResidente
        ckbTardia.Checked = candidatura.CandidaturaTardia

        cmbDocIdenEE.SelectedValue = candidatura.TipoDocIDEncEduc
        txtDocIndEE.Text = candidatura.DocumentoIDEncEduc
        txtNomeEE.Text = candidatura.NomeEncEduc

        txtMoradaResidenciaEE.Text = candidatura.MoaradaResidenciaEncEduc
        txtCodPostalResidenciaEE.Text = If(candidatura.CodigoPostalResidenciaEncEduc = "0000-000", "", candidatura.CodigoPostalResidenciaEncEduc)
        txtLocalidadeResidenciaEE.Text = candidatura.LocalidadeResidenciaEncEduc

        ' Empty contacts are dropped before joining, so a guardian with only an email shows it
        ' without a separator.
        Dim listaContactos As List(Of String) = New List(Of String) From {candidatura.TelemovelEncEduc, candidatura.EmailEncEduc}
        listaContactos.RemoveAll(Function(str) String.IsNullOrEmpty(str))
        txtContactos.Text = String.Join("; ", listaContactos)

        txtMoradaEmpregoEE.Text = candidatura.MoaradaTrabalhoEncEduc
        txtCodPostalEmpregoEE.Text = If(candidatura.CodigoPostalTrabalhoEncEduc = "0000-000", "", candidatura.CodigoPostalTrabalhoEncEduc)
        txtLocalidadeEmpregoEE.Text = candidatura.LocalidadeTrabalhoEncEduc

        ckbRepetente.Checked = candidatura.Repetente
        cmbAgrupamento.SelectedValue = candidatura.CodigoAgrupamentoAnoAnterior
        cmbAbonoFam.SelectedValue = candidatura.EscalaoAbonoFamilia
        RemoveHandler ckbValidada.CheckedChanged, AddressOf ckbValidada_CheckedChanged
        ' Checked when any line is in the Validada state; its handler is detached meanwhile and
        ' the checkbox is excluded from the dirty check.
        ckbValidada.Checked = candidatura.LinhasCandidatura.Any(Function(l) l.EstadoSeriacao = CandidaturaLinha.EstadosEscola.Validada)
        AddHandler ckbValidada.CheckedChanged, AddressOf ckbValidada_CheckedChanged

        ' A known process number locks the student's identity fields.
        If txtProcesso.Text <> "" Then
            txtProcesso.Enabled = False
            txtDocIndAluno.Enabled = False
            txtCodPostalAluno.Enabled = False
            txtMoradaAluno.Enabled = False
            txtDtnNascimento.Enabled = False
            txtNomeAluno.Enabled = False
        End If

        ' The agrupamento is assigned again right before the school, keeping that order.
        cmbAgrupamento.SelectedValue = candidatura.CodigoAgrupamentoAnoAnterior
        cmbEscola.SelectedValue = candidatura.CodigoEscolaAnoAnterior

        cmbProveniencia.Text = candidatura.Proveniencia

        ' Candidacies imported from the portal lock the form.
        If candidatura.ImportadaDoPortal = True Then
            TrancarFormPorImportacao()
        End If


        ckbTardia.Visible = candidatura.LinhasCandidatura.Any(Function(l) l.InvalidadaPorForcaMaior)
        CKBPaisMenoresEEstudantes.Visible = candidatura.LinhasCandidatura.Any(Function(l) l.PercursoSimplificado = True)
        ' Shown when some line is neither Anulada nor Desmarcada and the central allows edits, or
        ' whenever SessionHelper.Inovar is True.
        btnAdiarIngresso.Visible = (candidatura.LinhasCandidatura.Any(Function(s) s.EstadoSeriacao <> CandidaturaLinha.EstadosEscola.Anulada And s.EstadoSeriacao <> CandidaturaLinha.EstadosEscola.Desmarcada) And CentralPermiteEdicao) Or SessionHelper.Inovar
    End Sub
    ''' <summary>
    ''' Sets EditaCamposExtra only when last year's agrupamento is the current one, the process
    ''' number matches a student record, that student has an enrolment in the previous year and the
    ''' central allows edits; it never sets it back to False.
    ''' </summary>
    Private Sub DestrancaFormParaEscolaAnoAnterior()
        'Se o aluno ja esteve nesta escola desbloqueia as areas associadas
        If candidatura.CodigoAgrupamentoAnoAnterior <> SharedFunctions.GetCodAgrupamento() Then
            Return
        End If
        ' For example an AnoLetivo of 2024 looks for an enrolment in 2023.
        Dim anoletivoAnterior = candidatura.AnoLetivo - 1
        Dim dtIdenAux = New IdentAluno(IdentAluno.Columns.NumeroProcesso, candidatura.Processo)
        ' IsNew means no student record was found for this process number.
        If dtIdenAux.IsNew Then Return 'não é aluno desta escola 
        Dim mser = New InovarServices.EnsinoBasico.MatriculaService
        Dim idMatriculaOutroLectivo As Integer = mser.DaIDMatriculaPeloAnoLectivo(dtIdenAux.Pk_IdentAluno, anoletivoAnterior)

        If idMatriculaOutroLectivo > 0 AndAlso CentralPermiteEdicao Then
            EditaCamposExtra = True
        End If
    End Sub

End Class
