' Hosts three child panels (candidates, pupils leaving, pupils continuing) in tabs and drives them
' all from shared combos, a search box and an options menu. PopulateForm runs only while
' needRefresh is True. It stores the session values, binds the year list, creates each child once
' and places it in its tab. Changing the year refreshes every child, or clears them when index 0
' is chosen. Offer and text filters are passed on to the children. GetListaCandidaturas merges
' what the children have loaded and feeds the import form and the printed lists, whose PDFs are
' sent when each builder raises PodesImprimir.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Objects
Imports InovarSisoDal.CentralCandidaturas

Public Class MenuCM

    Dim anoLetivoCentral As Integer
    Dim ctrlCandidatos As MunicipiosCentralMatriculas
    Dim ctrlQueSaem As MenuAlunosQueSaem
    Dim ctrlQueContinuam As MenuAlunosQueContinuam
    ''' <summary>
    ''' Offers kept after preencheOfertas drops those outside the school's group;
    ''' cmbOfertas_SelectedValueChanged searches this list to turn the selected key back into a
    ''' school and course.
    ''' </summary>
    Dim listaOfertas As List(Of Municipio.EscolaECursoParaCombo)
    ''' <summary>
    ''' Key and display text of the first row of cmbOfertas; selecting it sends empty school and
    ''' course to the children.
    ''' </summary>
    Dim defaultValueForOfertas As String = "<Todas as ofertas>"

    ''' <summary>
    ''' Placeholder text that txtFiltro_Leave puts into an empty search box; CallFiltragem treats it
    ''' as an empty search.
    ''' </summary>
    Const marcaAguaPesquisa = "Procurar por nome, processo ou N.º ID (se vários itens, separar por espaço)"
    Private controllerFicheiros As FicheirosCandidaturaController
    ''' <summary>
    ''' Starts True so the first PopulateForm call runs, and is set False at its end; setting
    ''' _NeedRefresh to True lets the next call rebuild.
    ''' </summary>
    Dim needRefresh As Boolean = True

    <System.ComponentModel.Browsable(False)>
    Public WriteOnly Property _NeedRefresh As Boolean
        Set(value As Boolean)
            needRefresh = value
        End Set
    End Property

    ''' <summary>
    ''' Popula o controlo
    ''' </summary>
    Public Sub PopulateForm _
            (ByVal IdEscola As Integer, ByVal CodigoMunicipio As Integer, ByVal AnoLetivo As Integer, _
             ByVal CodigoAgrupamento As Integer, ByVal Inovar As Boolean, ByVal Username As String)

        If Not needRefresh Then Exit Sub

        ' The button is shown for Inovar users, or when GetCodAgrupamento returns this fixed code
        ' (compared as a string).
        Me.btnNovasCandidaturas.Visible = Inovar OrElse (GetCodAgrupamento() = "1105158")

        ' preencheOfertas, handed to ctrlCandidatos.Populate below and called back on each year
        ' change, reads SessionHelper.IdEscola, so the session values must be set first.
        SessionHelper.IdEscola = IdEscola
        SessionHelper.CodigoMunicipio = CodigoMunicipio
        SessionHelper.AnoLetivo = AnoLetivo
        SessionHelper.CodigoAgrupamento = CodigoAgrupamento
        SessionHelper.Inovar = Inovar
        SessionHelper.Username = Username

        ' The options panel stays disabled until cmbAno_SelectedValueChanged sees a year other
        ' than index 0. Resetting cmbOpcoes to 0 puts it on its placeholder entry, which its
        ' handler ignores.
        Me.PAFuncionalidades.Enabled = False
        cmbOpcoes.SelectedIndex = 0


        ForceRefresh()
        ' A new controller is created on each populate; the same instance decides lblDocs
        ' visibility and is later handed to JDocumentos.
        Me.controllerFicheiros = New FicheirosCandidaturaController

        Me.lblDocs.Visible = Me.controllerFicheiros.TemDocumentosDisponiveis

        ' The caller's AnoLetivo is replaced by the central's school year, and that value is what
        ' ctrlCandidatos receives.
        AnoLetivo = GetAnoLetivoCentral()
        ' Binding the years and selecting index 0 can fire cmbAno_SelectedValueChanged before the
        ' children exist, which is why LimpaMenus and PreencheMenus check each child for Nothing.
        preencheAnos()
        ' Children are created only on the first run; later runs reuse them and only re-add them
        ' to the tabs. preencheOfertas is passed as a callback so the candidates panel can fill
        ' the offers combo.
        If Me.ctrlCandidatos Is Nothing Then
            ctrlCandidatos = New MunicipiosCentralMatriculas With {.Dock = DockStyle.Fill}
            Me.ctrlCandidatos.Populate _
            (AnoLetivo, cmbAno.SelectedValue, cmbAno.GetItemText(cmbAno.SelectedItem), AddressOf preencheOfertas)
        End If

        If Me.ctrlQueSaem Is Nothing Then
            ctrlQueSaem = New MenuAlunosQueSaem With {.Dock = DockStyle.Fill}
            ctrlQueSaem.Populate(cmbAno.SelectedValue)
        End If


        If Me.ctrlQueContinuam Is Nothing Then
            ctrlQueContinuam = New MenuAlunosQueContinuam With {.Dock = DockStyle.Fill}
            ctrlQueContinuam.Populate(cmbAno.SelectedValue)
        End If

        ' Each tab is cleared first so it holds only its single child panel.
        Me.TabCandidatos.Controls.Clear()
        Me.TabCandidatos.Controls.Add(Me.ctrlCandidatos)

        Me.tabAlunoSaida.Controls.Clear()
        Me.tabAlunoSaida.Controls.Add(Me.ctrlQueSaem)

        Me.tabAlunosContinuacao.Controls.Clear()
        Me.tabAlunosContinuacao.Controls.Add(Me.ctrlQueContinuam)

        needRefresh = False

    End Sub

    ''' <summary>
    ''' preenche cmbOfertas com as ofertas que resultam de lista de cursos x escolas
    ''' </summary>
    ''' <param name="lOfertas">Lista de cursos em escolas</param>
    Private Sub preencheOfertas(ByVal lOfertas As List(Of Municipio.EscolaECursoParaCombo))
        ' Names of the schools in the group of SessionHelper.IdEscola; offers whose Escola is not
        ' one of them are removed from the caller's list in place.
        Dim agrupamentos = (New InovarServices.GLOBAL_.EscolaService).DaListaEscolaAgrupamento(SessionHelper.IdEscola, True).Select(Function(x) x.NomeEscola)

        lOfertas.RemoveAll(Function(x) (Not agrupamentos.Contains(x.Escola)))

        listaOfertas = lOfertas

        Dim dtEscolas As New DataTable
        ' Two string columns, bound below as Key and Value.
        dtEscolas.SetStructure(Of String, String)()
        dtEscolas.Rows.Add(defaultValueForOfertas, defaultValueForOfertas)

        ' The handler is detached while the data source is swapped and the index reset, so
        ' rebinding does not filter the children; it is reattached at the end.
        RemoveHandler Me.cmbOfertas.SelectedValueChanged, AddressOf cmbOfertas_SelectedValueChanged

        listaOfertas.ForEach _
            (Sub(x)
                 ' The key is the full "school - course" text, e.g. "A - B" for Escola "A" and
                 ' Curso "B", so the change handler can find the offer again; the display uses
                 ' shortened names.
                 dtEscolas.Rows.Add(x.Escola & " - " & x.Curso, _
                       UiExtensions.ReduzNomeEscolaMunicipio(x.Escola, GetNomeMunicipio) & " - " & UiExtensions.ReduzNomeCursoMunicipio(x.Curso))
             End Sub)

        Me.cmbOfertas.SetDataSource(dtEscolas, "Key", "Value")
        Me.cmbOfertas.SelectedIndex = 0

        AddHandler Me.cmbOfertas.SelectedValueChanged, AddressOf cmbOfertas_SelectedValueChanged

    End Sub

    ''' <summary>
    ''' Only the candidates and continuing panels are filtered. A selected key that matches no offer
    ''' sends empty strings, the same as the default row.
    ''' </summary>
    Private Sub cmbOfertas_SelectedValueChanged(sender As Object, e As EventArgs)

        Dim CurrentStr As String = cmbOfertas.SelectedValue
        Dim escola As String = ""
        Dim curso As String = ""

        If CurrentStr <> defaultValueForOfertas Then
            ' filtra nas ofertas não acompanhadas pelo agrupamento
            Dim currentElement = listaOfertas.
                                FirstOrDefault(Function(x) x.Escola & " - " & x.Curso = CurrentStr)

            If currentElement IsNot Nothing Then
                escola = currentElement.Escola
                curso = currentElement.Curso
            End If

        End If

        ctrlCandidatos.FiltraOferta(escola, curso)
        ctrlQueContinuam.Filtra(escola, curso)

    End Sub

    ''' <summary>
    ''' Preenche o combo de seleção dos anos
    ''' </summary>
    Private Sub preencheAnos()

        ' Years come as tuples: Item1 is the bound value and Item2 the displayed text. Index 0 is
        ' treated as "no year" by the change handler.
        Dim anos = CentralCandidaturasService.AnosCurriculares

        Me.cmbAno.DisplayMember = "Item2"
        Me.cmbAno.ValueMember = "Item1"
        Me.cmbAno.DataSource = anos

        Me.cmbAno.SelectedIndex = 0

    End Sub

    Private Sub cmbAno_SelectedValueChanged(sender As Object, e As System.EventArgs) _
        Handles cmbAno.SelectedValueChanged

        ' Index 0 disables the options and clears the children; any other year refreshes them and
        ' then checks for complaints.
        Me.PAFuncionalidades.Enabled = Not (cmbAno.SelectedIndex = 0)

        If cmbAno.SelectedIndex = 0 Then
            LimpaMenus()
            Exit Sub
        End If

        PreencheMenus()

        ' After every refresh with a real year, pending complaints open a modal JReclamacao. Using
        ' disposes the dialog once it closes.
        Dim CtrlR As New ReclamacaoController
        If CtrlR.Reclamacoes IsNot Nothing AndAlso CtrlR.Reclamacoes.Any Then
            Using NewReclama As New JReclamacao
                NewReclama.PopulateForm(CtrlR)
                NewReclama.ShowDialog()
            End Using
        End If

    End Sub

    Private Sub LimpaMenus()
        If ctrlCandidatos IsNot Nothing _
            Then ctrlCandidatos.Clear()
        If ctrlQueSaem IsNot Nothing _
            Then ctrlQueSaem.Clear()
        If ctrlQueContinuam IsNot Nothing _
            Then ctrlQueContinuam.Clear()
    End Sub

    ''' <summary>
    ''' Also used as the refresh callback by the new-application, import and repeaters dialogs; it
    ''' passes each child the current year value, and the candidates panel also gets the year's
    ''' text.
    ''' </summary>
    Private Sub PreencheMenus()
        If ctrlCandidatos IsNot Nothing Then
            ctrlCandidatos.cmbAno_SelectedValueChanged( _
                cmbAno.SelectedValue,
                cmbAno.GetItemText(cmbAno.SelectedItem))
        End If

        If ctrlQueSaem IsNot Nothing Then
            ctrlQueSaem.CmbAno_SelectedValueChanged(cmbAno.SelectedValue)
        End If
        If ctrlQueContinuam IsNot Nothing Then
            ctrlQueContinuam.cmbAno_SelectedValueChanged(cmbAno.SelectedValue)
        End If

    End Sub


    ''' <summary>
    ''' Disposes the child panels created in PopulateForm together with this control.
    ''' </summary>
    Private Sub MenuCM_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If Me.ctrlCandidatos IsNot Nothing Then
            Me.ctrlCandidatos.Dispose()
        End If
        If Me.ctrlQueSaem IsNot Nothing Then
            Me.ctrlQueSaem.Dispose()
        End If
        If Me.ctrlQueContinuam IsNot Nothing Then
            Me.ctrlQueContinuam.Dispose()
        End If
    End Sub

    Private Sub btnFiltro_Click(sender As Object, e As EventArgs) Handles btnFiltro.Click
        Call CallFiltragem()
    End Sub

    Private Sub txtFiltro_Enter(sender As Object, e As EventArgs) Handles txtFiltro.Enter
        ' Entering the box removes the placeholder so the user types into an empty box;
        ' txtFiltro_Leave puts it back if nothing was typed.
        If Me.txtFiltro.Text = marcaAguaPesquisa Then Me.txtFiltro.Text = ""
        Me.txtFiltro.Focus()
    End Sub

    Private Sub txtFiltro_EnterKeyDown(objSender As Object, objArgs As KeyEventArgs) Handles txtFiltro.EnterKeyDown
        Call CallFiltragem()
    End Sub

    ''' <summary>
    ''' Chama a filtragem em cada um dos menus
    ''' </summary>
    Private Sub CallFiltragem()

        ' Accents are stripped from the search term, and the check against the placeholder uses
        ' the raw text. Every existing child receives the same term.
        Dim PesquisarPor As String = txtFiltro.Text.StripAccents()
        If txtFiltro.Text = marcaAguaPesquisa Then PesquisarPor = ""

        If ctrlCandidatos IsNot Nothing _
            Then ctrlCandidatos.btnFiltro_Click(PesquisarPor)

        If ctrlQueSaem IsNot Nothing _
            Then ctrlQueSaem.btnFiltro_Click(PesquisarPor)

        If ctrlQueContinuam IsNot Nothing _
             Then ctrlQueContinuam.btnFiltro_Click(PesquisarPor)

    End Sub

    ''' <summary>
    ''' Chama a limpeza em cada um dos menus
    ''' </summary>
    Private Sub CallLimpeza()

        ' The box is left empty rather than showing the placeholder; the Leave handler restores
        ' the placeholder when focus moves away.
        txtFiltro.Text = ""

        If ctrlCandidatos IsNot Nothing _
            Then ctrlCandidatos.btnLimpar_Click()

        If ctrlQueSaem IsNot Nothing _
            Then ctrlQueSaem.btnLimpar_Click()

        If ctrlQueContinuam IsNot Nothing _
                 Then ctrlQueContinuam.btnLimpar_Click()
    End Sub

    Private Sub btnLimpar_Click(sender As Object, e As EventArgs) Handles btnLimpar.Click
        Call CallLimpeza()
    End Sub

    ''' <summary>
    ''' Starts with everything the candidates panel has loaded. A continuing application is added
    ''' only if no entry already in the list has the same ID number and school year and shares a
    ''' curricular year with it. For example, with a line for year 5 already present, a continuing
    ''' application with year 5 is skipped, but one with only year 7 is added.
    ''' </summary>
    Private Function GetListaCandidaturas() As List(Of CandidaturaCab)
        Dim LLista As New List(Of CandidaturaCab)

        ' as candidaturas da central municipal podem estar submetidas em rota e no agrupamento, sendo que podem nao ter sido carregadas
        If ctrlCandidatos IsNot Nothing Then LLista.AddRange(ctrlCandidatos.GetCandidaturasCarregadas)

        ' esta sub-lista é a dos alunos de continuação que saem para fora
        If ctrlQueContinuam IsNot Nothing Then
            Dim ListaQueContinuam = ctrlQueContinuam.GetCandidaturasCarregadas
            For Each C In ListaQueContinuam
                Dim aux = C
                ' há-de estar na Central municipal de algum ano, pois têm os dados submetidos em rota

                Dim AnosCurriculares = aux.LinhasCandidatura.Select(Function(x) x.AnoCurricular).ToArray

                Dim encontradas = LLista.Where(Function(x) (x.NumeroDeIdentificacao = aux.NumeroDeIdentificacao And x.AnoLetivo = aux.AnoLetivo) AndAlso x.LinhasCandidatura.Any(Function(an) an.AnoCurricular.IsIn(AnosCurriculares)))
                If Not encontradas.Any Then
                    LLista.Add(aux)
                End If

            Next
        End If

        'O de saída não vai, pois esta sub-lista é para colocar na seriação intermunicipal

        Return LLista

    End Function

    Private Sub cmbOpcoes_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbOpcoes.SelectedValueChanged
        ' Index 0 is the placeholder, so it is ignored; this also stops the reset below from doing
        ' anything.
        If cmbOpcoes.SelectedIndex <= 0 Then Exit Sub
        ' <opções>, "Importar candidaturas do Portal", "Reclamações", "Lista de candidatos redutores", "Lista de candidatos por oferta"

        If cmbOpcoes.SelectedIndex = 1 Then
            'Candidaturas do Portal
            ImportarCandidaturas()
        ElseIf cmbOpcoes.SelectedIndex = 2 Then
            'Reclamações
            MostrarReclamacoes()
        ElseIf cmbOpcoes.SelectedIndex = 3 Then
            ' Lista de candidatos redutores
            ListaRedutores()
        ElseIf cmbOpcoes.SelectedIndex = 4 Then
            'Lista de candidatos por oferta
            ListaCandidatos()
        ElseIf cmbOpcoes.SelectedIndex = 5 Then
            'Lista de candidatos noutros municípios
            ListaIntermunicipais()
        ElseIf cmbOpcoes.SelectedIndex = 6 Then
            ' Comparador de candidaturas
            ComparadorDeCandidaturas()
        ElseIf cmbOpcoes.SelectedIndex = 7 Then
            'Mudança de escola em massa
            ChamaMudadorDeEscola()
        ElseIf cmbOpcoes.SelectedIndex = 8 Then
            'Gerar candidaturas de continuação
            AbreRepetentes()
        End If

        ' Reset to the placeholder with the handler detached, so the same option can be chosen
        ' again without running twice.
        RemoveHandler cmbOpcoes.SelectedValueChanged, AddressOf cmbOpcoes_SelectedValueChanged
        cmbOpcoes.SelectedIndex = 0
        AddHandler cmbOpcoes.SelectedValueChanged, AddressOf cmbOpcoes_SelectedValueChanged
    End Sub


    Private Sub AbreRepetentes()
        Using nc As New JGerarCandidaturasRepetentes
            nc.ShowDialog()
            nc.Populate(cmbAno.SelectedValue, AddressOf PreencheMenus)
        End Using
    End Sub

    Private Sub NovaCandidatura()

        ' Nothing opens unless the central accepts submissions; AtualizaCandidaturas refreshes all
        ' children through PreencheMenus.
        If Not ctrlCandidatos.GetSeCentralPermiteEnvio Then Exit Sub

        Dim NewCandidatura As New JAddCandidatura()

        NewCandidatura.Populate(cmbAno.SelectedValue)
        AddHandler NewCandidatura.AtualizaCandidaturas, AddressOf PreencheMenus
        NewCandidatura.ShowDialog()

    End Sub


    Private Sub ChamaMudadorDeEscola()

        ' Mass school change goes only to the panel of the selected tab; the leaving tab has no
        ' such action.
        If TabControl1.SelectedItem.Name = TabCandidatos.Name Then
            Me.ctrlCandidatos.AbreMudancaDeEscola()
        ElseIf TabControl1.SelectedItem.Name = tabAlunosContinuacao.Name Then
            Me.ctrlQueContinuam.AbreMudancaDeEscola()
        End If

    End Sub


    Private Sub ImportarCandidaturas()
        If ctrlCandidatos Is Nothing Then Exit Sub

        ' A year value of zero or less is refused with a warning before the central's permission
        ' is checked.
        If CInt(cmbAno.SelectedValue) <= 0 Then
            EnsinoBasico.MyMsg.W("Tem de selecionar um ano curricular")
            Exit Sub
        End If

        If Not ctrlCandidatos.GetSeCentralPermiteEnvio Then
            EnsinoBasico.MyMsg.W("A central municipal não está a permitir o envio de novas candidaturas ")
            Exit Sub
        End If


        Dim NewFormImportarCandidatura As New frmImportarCandidaturasPortalEscolas

        ' The form refreshes the children when applications are imported, and again through
        ' RefreshAfterImport when it closes. It receives the merged list of applications already
        ' in the system.
        AddHandler NewFormImportarCandidatura.CandidaturasImportadas, AddressOf PreencheMenus
        NewFormImportarCandidatura.AnoCurricular = cmbAno.SelectedValue
        NewFormImportarCandidatura.AnoCurricularDescricao = cmbAno.GetItemText(cmbAno.SelectedItem)
        NewFormImportarCandidatura.candidaturasNoSistema = GetListaCandidaturas()

        AddHandler NewFormImportarCandidatura.FormClosed, AddressOf RefreshAfterImport
        NewFormImportarCandidatura.ShowDialog()

    End Sub

    Private Sub RefreshAfterImport(sender As Object, e As FormClosedEventArgs)
        ' Calls the year handler directly, so closing the import form repeats the refresh and the
        ' complaints check.
        cmbAno_SelectedValueChanged(cmbAno, Nothing)
    End Sub


    Private Sub MostrarReclamacoes()
        Dim NewFormReclamacoes As New JReclamacao
        NewFormReclamacoes.PopulateForm()
        NewFormReclamacoes.ShowDialog()
    End Sub

    ''' <summary>
    ''' Kept as a field because Ficheirolr reads the PDF from this builder after PodesImprimir is
    ''' raised.
    ''' </summary>
    Dim btnlr As EnsinoBasico.MLR
    Private Sub ListaRedutores()
        ' Reducing candidates are applications flagged NeeReduzTurma and not excluded from the
        ' ranking.
        Dim lLista = GetListaCandidaturas.Where(Function(x) x.NeeReduzTurma And Not x.ExcluidaDaSeriacao).ToList

        If lLista Is Nothing OrElse lLista.Count = 0 Then
            EnsinoBasico.MyMsg.W("Não existem candidatos redutores para imprimir")
            Exit Sub
        End If

        btnlr = New EnsinoBasico.MLR(lLista, _
                        GetCodAgrupamento, _
                        cmbAno.GetItemText(cmbAno.SelectedItem))

        btnlr.Print(False)
        AddHandler btnlr.PodesImprimir, AddressOf Ficheirolr
    End Sub

    ''' <summary>
    ''' The file name is a fixed prefix plus the builder's extension, sent with the builder's file
    ''' type.
    ''' </summary>
    Private Sub Ficheirolr()
        '=== download
        Me.SendFile(btnlr.PDF, _
                    "ListaDeCandidatosRedutores" & btnlr.Extensao, _
                    btnlr.tipoFicheiro)
    End Sub

    ''' <summary>
    ''' Se for selecionado "todos" de cada coluna deve listar-se incluindo processos vazios (em rota), 
    ''' se seleicionar por concreto, apenas os que tiverem sido executado ou recebidos, ou seja, em que pode ver-se o processo
    ''' </summary>
    Private Sub ListaCandidatos()
        Dim lForm As New JOpcoesListagemCandidatos
        lForm.Populate(AddressOf PrintListaCandidatos)
        lForm.ShowDialog()
    End Sub

    Private Sub PrintListaCandidatos(doPortal As Boolean, deContinuacao As Boolean, de1Opcao As Boolean, excluirTardia As Boolean, incluirColunaTardia As Boolean)

        ' Works on a deep clone, so trimming lines below does not change the applications held by
        ' the child panels.
        Dim lLista = GetListaCandidaturas.DeepClone

        'se algum processo for nelas colocado por ter a proridade definida, deve passar a figurar nessa lista com as opções todos podem ter oportunidade
        lLista.ForEach(Sub(x)
                           ' Keeps only lines for the selected curricular year; e.g. with year 5
                           ' selected, an application with lines for 5 and 7 keeps only the year-5
                           ' line.
                           x.LinhasCandidatura.RemoveAll _
                               (Function(f) f.AnoCurricular <> _
                                   CInt(cmbAno.SelectedValue))
                       End Sub)


        ' Origin filters: without doPortal, portal imports are dropped; without deContinuacao, the
        ' non-portal ones are dropped. With both off the list becomes empty and the warning below
        ' is shown.
        If Not doPortal Then lLista.RemoveAll(Function(x) x.ImportadaDoPortal)
        If Not deContinuacao Then lLista.RemoveAll(Function(x) Not x.ImportadaDoPortal)

        If de1Opcao Then
            ' Keeps only first-preference lines in each application.
            lLista.ForEach(Sub(x) x.LinhasCandidatura.RemoveAll(Function(f) f.OrdemPreferencia <> 1))
        End If
        If excluirTardia Then
            lLista.RemoveAll(Function(x) x.CandidaturaTardia)
        End If
        If lLista Is Nothing OrElse Not lLista.Any Then
            EnsinoBasico.MyMsg.W("Não existem candidatos para imprimir")
            Exit Sub
        End If

        btnLC = New EnsinoBasico.MLC(lLista, _
                        GetCodAgrupamento, _
                        cmbAno.GetItemText(cmbAno.SelectedItem),
                        incluirColunaTardia)

        btnLC.Print(False)
        AddHandler btnLC.PodesImprimir, AddressOf Ficheirolc

    End Sub
    Private Sub Ficheirolc()
        '=== download
        Me.SendFile(btnLC.PDF, _
                    "ListaDeCandidatos" & btnLC.Extensao, _
                    btnLC.tipoFicheiro)
    End Sub


    ''' <summary>
    ''' Report builders are held as fields so the download handlers can read their PDF after
    ''' PodesImprimir.
    ''' </summary>
    Dim btnLC As EnsinoBasico.MLC
    Dim btnIM As MLIM

    Private Sub ListaIntermunicipais()
        ' Built from the merged applications with the municipality and group codes. It is printed
        ' only when at least one of its two lists, from outside and going outside, has entries.
        Dim ctrlR As New CandidaturasInterMunicipaisController(GetListaCandidaturas(), GetCodMunicipio, GetCodAgrupamento)

        If (ctrlR.CandidaturasDeFora Is Nothing OrElse _
            ctrlR.CandidaturasDeFora.Count = 0) AndAlso _
           (ctrlR.CandidaturasParaFora Is Nothing OrElse _
            ctrlR.CandidaturasParaFora.Count = 0) Then

            EnsinoBasico.MyMsg.W("Não existem candidatos noutros municípios para listar.")
            Exit Sub

        Else
            btnIM = New MLIM(ctrlR)
            btnIM.Print(False)
            AddHandler btnIM.PodesImprimir, AddressOf FicheiroInter
        End If


    End Sub
    Private Sub FicheiroInter()
        '=== download
        Me.SendFile(btnIM.PDF, _
                    "ListaDeCandidatosNoutrosMunicipios" & btnIM.Extensao, _
                    btnIM.tipoFicheiro)
    End Sub

    Private Sub ComparadorDeCandidaturas()
        Dim nf As New JSeleccaoDeCandidaturasComparacao()
        ' The comparison dialog is scoped to the selected curricular year.
        nf.Populate(cmbAno.SelectedValue)
        nf.ShowDialog()
    End Sub

    Private Sub txtFiltro_Leave(sender As Object, e As EventArgs) Handles txtFiltro.Leave
        ' Puts the placeholder back when the box is left empty, e.g. after CallLimpeza.
        If txtFiltro.Text = "" Then Me.txtFiltro.Text = marcaAguaPesquisa
    End Sub


    Private Sub lblDocs_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblDocs.LinkClicked
        Dim Newform As New JDocumentos
        ' Reuses the documents controller created in PopulateForm.
        Newform.Populate(Me.controllerFicheiros)
        Newform.ShowDialog()
    End Sub

    Private Sub btnNovasCandidaturas_Click(sender As Object, e As EventArgs) Handles btnNovasCandidaturas.Click
        Call NovaCandidatura()
    End Sub
End Class
