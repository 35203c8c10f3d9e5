' Lets a municipality user review one application line (school choice, siblings, IPSS, ELI,
' optional-subject coverage), send the changes to the central applications service and toggle its
' pre-selection. PopulateForm must run first: it stores the line and its header, loads the
' municipality's groupings, wires the dirty-warning helper and then copies the line's values into
' the controls. On send, the two combos are checked, a DadosDaLinhaDaCandidatura is built from the
' controls, the same values are written back onto the shared line object, the data is posted, and
' the reply is shown in a dialog. AtualizaDados lets the owner refresh after a send or a
' pre-selection change.
Imports System.Text
Imports EnsinoBasico
Imports Gizmox.WebGUI.Forms
Imports InovarDal.DALMISI
Imports InovarMais.Core
Imports InovarMais.Core.Application
Imports InovarMais.Core.Bootstrap
Imports InovarMais.Core.Web
Imports InovarMais.Core.WebGUI
Imports InovarSisoDal
Imports InovarSisoDal.CentralCandidaturas
Public Class JMunicipiosInserirEscolaCandidatura
    Inherits FormBase
    ''' <summary>
    ''' Edited in place by EnviaDados, MarcaColocacao and RecebeIrmanos, so the caller's object sees
    ''' every change.
    ''' </summary>
    Private candidatura As CandidaturaLinha
    Public DoPortalDasEscolas As Boolean
    Dim dirtyWarning As New WarningOnDirty

    Private _CodigoConcelho As Integer
    Property CodigoConcelho() As Integer
        Get
            Return _CodigoConcelho
        End Get
        Set(ByVal value As Integer)
            _CodigoConcelho = value
        End Set
    End Property
    Public DesAno As String
    ''' <summary>
    ''' Read only inside PopulateForm, so it must be set before that call.
    ''' </summary>
    Public PodeEditar As Boolean
    ''' <summary>
    ''' When True, the school combo stays disabled after PopulateForm.
    ''' </summary>
    Public ImportadaDoPortal As Boolean

    Private cab As CandidaturaCab
    ''' <summary>
    ''' Raised after a pre-selection change and in btnEnviar_Click. A send whose reply contains
    ''' "atualizada" also raises it from FinalizaTarefa, so one send can raise it twice.
    ''' </summary>
    Event AtualizaDados(ByVal candidatura As CandidaturaLinha)

    Public Sub PopulateForm(ByVal _candidatura As CandidaturaLinha, ByVal cab As CandidaturaCab)
        candidatura = _candidatura
        Me.cab = cab
        'preSelecionado
        ckbPreSelecionado.Enabled = If(candidatura.CursoProfissional = False AndAlso candidatura.CodigoCurso.IsIn(480, 521, 276, 277, 278, 279, 280, 281), False, True)

        'Controles para deixarem de estar visiveis, mediante o estado de alguns campos
        ckbCobreAsOfertas.Visible = If(candidatura.DisciplinasDesejadas.Any AndAlso candidatura.AnoCurricular.IsIn(14, 15, 16), True, False)


        ' Must be set before PreencheAgrupamentos, which loads groupings by this code.
        CodigoConcelho = GetCodMunicipio()


        dirtyWarning.SetControlsToHandlerWhenDirty(Me)
        dirtyWarning.SetWarningCostumeTemplate("AlertGravarGrande")
        dirtyWarning.SetWarningsToEnableTo(False)

        ' Binding the groupings raises SelectedValueChanged, which fills the school list.
        ' PreencheDados runs afterwards so the stored school code can be found in the list.
        PreencheAgrupamentos()

        btnEnviar.Enabled = PodeEditar
        ToolTip1.SetToolTip(btnEnviar, If(PodeEditar, "Enviar alterações para a central de matriculas", "A central de matriculas não está disponível para receber modificações na candidatura"))

        PreencheDados()

        ' PreencheDados enables both combos for non-imported lines, so the grouping combo is
        ' locked again here. The school combo follows ImportadaDoPortal.
        cmbAgrupamento.Enabled = False
        cmbEscola.Enabled = Not ImportadaDoPortal

        lblCurso.Text = _candidatura.NomeCurso
        lblDisciplinas.Text = String.Join(", ", _candidatura.DisciplinasDesejadas)

    End Sub

    Private Sub PreencheDados()
        cmbAgrupamento.SelectedValue = candidatura.CodigoAgrupamento
        cmbEscola.SelectedValue = candidatura.CodigoEscola

        grpIrmaos.Text = If(candidatura.TemIrmaosNaEscola, "O EE declarou haver irmãos a frequentar a escola", "O EE não declarou haver irmãos a frequentar a escola")


        ckbIPSS.Checked = candidatura.FrequentouIpssDaArea
        txtNomeIrmao.Text = candidatura.NomesIrmaos

        ckbCobreAsOfertas.Checked = candidatura.DisciplinasDeOpcaoSuportadas
        ckbELI.Checked = candidatura.IntegraUnidadeELI


        ' Sibling years are stored as comma-terminated names: "5,7," splits to "5", "7" and "". A
        ' null value becomes "", which gives one empty entry.
        Dim anos As List(Of String) = If(candidatura.AnosFreqIrmaos, "").Split(",").ToList
        For Each obj In FlowLayoutPanel1.Controls

            Dim chk As CheckBox = TryCast(obj, CheckBox)
            If chk Is Nothing Then Continue For
            ' A checkbox named ckb5 gives item "5" and Tag "5,". EnviaDados concatenates these
            ' tags to build the stored string.
            Dim itemName = chk.Name.Replace("ckb", "")

            chk.Tag = itemName & ","
            ' With no stored years, the checkboxes keep their current state instead of being
            ' cleared.
            If Not String.IsNullOrEmpty(candidatura.AnosFreqIrmaos) Then
                chk.Checked = anos.Any(Function(cel) cel = itemName)
            End If
        Next

        ckbPreSelecionado.Checked = candidatura.ColocadaPorForcaMaior
        ckbIPSS.Enabled = True
        txtNomeIrmao.Enabled = True

        If ImportadaDoPortal = False Then
            cmbAgrupamento.Enabled = True
            cmbEscola.Enabled = True
        End If

        ' IPSS is shown only if some line of the same header is for curricular year 5.
        ckbIPSS.Visible = (cab.LinhasCandidatura.Any(Function(x) x.AnoCurricular = 5))
    End Sub
    ''' <summary>
    ''' Returns True when the input is invalid and warns with every missing item at once. Index 0
    ''' counts as no selection, just like -1.
    ''' </summary>
    Private Function badData() As Boolean
        Dim mensagem As String = ""

        If cmbAgrupamento.SelectedIndex <= 0 Then
            mensagem += vbNewLine & "Tem que selecionar um agrupamento"
        End If
        If cmbEscola.SelectedIndex <= 0 Then
            mensagem += vbNewLine & "Tem que selecionar uma escola"
        End If

        If Not String.IsNullOrWhiteSpace(mensagem) Then
            EnsinoBasico.MyMsg.W(mensagem)
            Return True
        End If
        Return False
    End Function
    Private Sub PreencheAgrupamentos()

        Dim agrup = CentralCandidaturasService.DaAgrupamentosConcelho(CodigoConcelho)

        cmbAgrupamento.ValueMember = "Cod_Agrupamento"
        cmbAgrupamento.DisplayMember = "Nome_Agrupamento"
        cmbAgrupamento.DataSource = agrup
    End Sub


    ''' <summary>
    ''' Index -1 (no selection) is ignored. Index 0 binds an empty school list, so a school can only
    ''' be chosen after a real grouping.
    ''' </summary>
    Private Sub cmbAgrupamento_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbAgrupamento.SelectedValueChanged
        If cmbAgrupamento.SelectedIndex < 0 Then Return
        Dim item As Integer = cmbAgrupamento.SelectedValue
        Dim listaEscolas = New List(Of Escolas_Misi)
        If Not cmbAgrupamento.SelectedIndex <= 0 Then

            listaEscolas.AddRange(CentralCandidaturasService.DaEscolaAgrupamento(item))

        End If
        cmbEscola.ValueMember = "Cod_Escola"
        cmbEscola.DisplayMember = "Nome"
        cmbEscola.DataSource = listaEscolas
    End Sub

    Private Sub TrancarFormPorImportacao()
        ' Exits when every line of the header is year 14 or higher. Otherwise it disables each
        ' top-level control, then re-enables the IPSS checkbox and the sibling-name box.
        If cab.LinhasCandidatura.All(Function(x) x.AnoCurricular >= 14) Then Return
        For Each ctrl As Control In Me.Controls
            ctrl.Enabled = False
        Next
        ckbIPSS.Enabled = True
        txtNomeIrmao.Enabled = True
    End Sub

#Region "Métodos Gravar"
    ''' <summary>
    ''' Keyed by the header identification number. An entry stays between sends, and a later send
    ''' for the same header overwrites it.
    ''' </summary>
    Private resultadoExportacao As New Dictionary(Of String, String)
    Private Sub FinalizaTarefa()
        ' With no result recorded, no dialog is shown.
        If resultadoExportacao.Count = 0 Then Return

        Dim sb As New StringBuilder
        resultadoExportacao.ForEach(Sub(x) sb.AppendLine(x.Key & " - " & x.Value))
        ' Lower-cases the reply before searching, so "Atualizada" also matches.
        If resultadoExportacao.Any(Function(x) x.Value.ToLower.Contains("atualizada")) Then
            RaiseEvent AtualizaDados(candidatura)
        End If

        Using _Erros As New JErrosProgressBar

            _Erros.SetTitulo("RESULTADO DO ENVIO")
            _Erros.Erro = sb.ToString
            _Erros.PopulateForm()

            _Erros.ShowDialog()
        End Using


    End Sub
    Private Sub EnviaDados()
        ' badData has already ensured the school index is above 0, so this cast gets a real item.
        Dim escola As Escolas_Misi = CType(cmbEscola.SelectedItem, Escolas_Misi)
        Dim texto As String = ""
        For Each ctrl As Control In FlowLayoutPanel1.Controls
            Dim chk As CheckBox = TryCast(ctrl, CheckBox)
            If chk Is Nothing Then Continue For
            If chk.Checked = False Then
                Continue For

            End If

            ' With ckb5 and ckb7 checked this yields "5,7,", the same format PreencheDados parses.
            texto += chk.Tag.ToString

        Next

        ' CodigoEscolaAntiga reads candidatura.CodigoEscola before that field is overwritten
        ' further down, so the payload carries both the old and the new school.
        Dim dadosLinha As New DadosDaLinhaDaCandidatura With
            {
                .Fk_CandidaturasCab = candidatura.Fk_CandidaturaCab,
                .AnoCurricular = candidatura.AnoCurricular,
                .AnoLetivo = candidatura.AnoLetivo,
                .CodigoCurso = candidatura.CodigoCurso,
                .NomeCurso = candidatura.NomeCurso,
                .CodigoEscola = escola.Cod_Escola,
                .CodigoEscolaAntiga = candidatura.CodigoEscola,
                .CodigoMunicipio = candidatura.CodigoMunicipio,
                .CodigoAgrupamento = cmbAgrupamento.SelectedValue,
                .AnosEscolariedadeDosIrmaos = texto,
                .NomeDosIrmaos = txtNomeIrmao.Text,
                .IPSS = ckbIPSS.Checked,
                .TemIrmaoNaEscola = If(String.IsNullOrEmpty(txtNomeIrmao.Text.Trim) AndAlso String.IsNullOrEmpty(texto),
                                       False, True),
                .ProcessosDosIrmaos = candidatura.ProcessosDosIrmaos,
                .DisciplinasDeOpcaoSuportadas = ckbCobreAsOfertas.Checked,
                .IntegraUnidadeELI = ckbELI.Checked,
                .Disciplinas = candidatura.DisciplinasDesejadas
            }

        ' The line object is updated from the controls before the reply is known, so it holds the
        ' new values even if the service rejects them.
        candidatura.TemIrmaosNaEscola = dadosLinha.TemIrmaoNaEscola
        candidatura.AnosFreqIrmaos = texto
        candidatura.NomesIrmaos = txtNomeIrmao.Text
        candidatura.FrequentouIpssDaArea = ckbIPSS.Checked

        candidatura.DisciplinasDeOpcaoSuportadas = ckbCobreAsOfertas.Checked
        candidatura.CodigoEscola = escola.Cod_Escola
        candidatura.NomeEscola = escola.Nome
        candidatura.CodigoAgrupamento = cmbAgrupamento.SelectedValue
        candidatura.IntegraUnidadeELI = ckbELI.Checked

        ' Only the reply's Mensagem is kept. FinalizaTarefa then shows it and checks it for
        ' "atualizada".
        resultadoExportacao.Item(cab.NumeroDeIdentificacao) =
            CentralCandidaturasService.EnviaCandidaturas(candidatura.CodigoMunicipio,
                                                         candidatura.AnoLetivo,
                                                         GetCodAgrupamento(),
                                                         dadosLinha,
                                                         "/api/candidaturas/AtualizaDadosDaLinhaDaCandidatura",
                                                         "").Mensagem
        FinalizaTarefa()
    End Sub


#End Region

#Region "Botões"
    Private Sub btnEnviar_Click(sender As Object, e As EventArgs) Handles btnEnviar.Click

        ' Nothing is sent while either combo lacks a selection.
        If badData() Then Return
        EnviaDados()
        RaiseEvent AtualizaDados(candidatura)
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles ckbPreSelecionado.CheckedChanged
        ' Reacts only to user clicks; values set by code in PreencheDados or cancela leave the
        ' control unfocused and are skipped.
        If Not ckbPreSelecionado.Focused Then Return

        If candidatura.ColocadaPorForcaMaior Then
            MyMsg.YN("Deseja remover a pré-seleção?", AddressOf RemoverMarcacao, AddressOf cancela)
        Else
            ' ordemMenor is supplied by the caller. If any of its lines has a lower
            ' OrdemPreferencia value than this line, marking is refused: a minimum of 1 against
            ' this line's 3 shows the warning.
            If Me.ordemMenor IsNot Nothing AndAlso ordemMenor.Count <> 0 AndAlso ordemMenor.Min(Function(x) x.OrdemPreferencia) < candidatura.OrdemPreferencia Then
                MyMsg.W("Não é possível marcar esta opção, uma vez que existe pelo menos uma escola com ordem de preferência maior")
            Else
                MarcaColocacao(candidatura.Id, True)
            End If
        End If
    End Sub

    Public ordemMenor As List(Of CandidaturaLinha)
    Private Sub cancela()
        ' Puts the tick back after the user declines removal, with the handler detached so the
        ' change does not trigger it again.
        RemoveHandler ckbPreSelecionado.CheckedChanged, AddressOf CheckBox1_CheckedChanged
        ckbPreSelecionado.Checked = True
        AddHandler ckbPreSelecionado.CheckedChanged, AddressOf CheckBox1_CheckedChanged
    End Sub
    Private Sub RemoverMarcacao()
        MarcaColocacao(candidatura.Id, False)
    End Sub

    ''' <summary>
    ''' On success, updates ColocadaPorForcaMaior and notifies the owner; on failure, only warns. In
    ''' both cases edit mode is cleared afterwards.
    ''' </summary>
    Private Sub MarcaColocacao(ByVal idLinha As Integer, ByVal colocado As Boolean)
        Dim controller = New CandidaturasController

        If controller.MarcaColocacao(idLinha, colocado) Then
            Dim mensagem = "Remoção da pré-seleção da linha de candidatura feita com sucesso."
            If colocado Then
                mensagem = "Pré-seleção da linha de candidatura feita com sucesso."
            End If
            EnsinoBasico.MyMsg.W(mensagem)

            candidatura.ColocadaPorForcaMaior = colocado

            RaiseEvent AtualizaDados(candidatura)
        Else
            EnsinoBasico.MyMsg.W("Não foi possível comunicar com a central do município")

        End If

        dirtyWarning.IsInEditMode = False
    End Sub
    ''' <summary>
    ''' Clicking the panel opens the same sibling search as the button.
    ''' </summary>
    Private Sub btPesquisa_Click(sender As Object, e As EventArgs) Handles btPesquisa.Click, Panel1.Click

        Using nf As New JPesquisaIrmaos
            nf.ShowDialog()

            nf.Populate(cab, candidatura, AddressOf RecebeIrmanos)
        End Using
    End Sub

    ''' <summary>
    ''' Callback handed to JPesquisaIrmaos. Names are joined with "; ", and each year checkbox is
    ''' ticked only if some sibling has that year, so all others are cleared.
    ''' </summary>
    Private Sub RecebeIrmanos(irmanos As List(Of PesquisaIrmaosService.Irmao))
        txtNomeIrmao.Text = String.Join("; ", irmanos.Select(Function(x) x.Nome))

        Dim lista As List(Of String) = irmanos.Select(Function(x) x.Ano).ToList
        For Each obj In FlowLayoutPanel1.Controls

            Dim chk As CheckBox = TryCast(obj, CheckBox)
            If chk Is Nothing Then Continue For
            Dim itemName = chk.Name.Replace("ckb", "")
            chk.Tag = itemName & ","
            chk.Checked = lista.Contains(itemName)

        Next

        ' These process numbers are sent unchanged as ProcessosDosIrmaos in the next EnviaDados.
        candidatura.ProcessosDosIrmaos = irmanos.Select(Function(x) x.Processo).ToList

    End Sub

#End Region
End Class
