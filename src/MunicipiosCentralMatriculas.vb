' Lists a municipality's central enrolment applications for one selected year in a grid, and lets
' the user filter, edit, export and open related dialogs. Populate stores the year and a callback
' for offers, then creates the CandidaturasController and fills the filter combo. Populate must
' run before cmbAno_SelectedValueChanged, which uses that controller. On a year change,
' PreencheGrelhaAno rebuilds lCandidaturas and calls PreencheGrelha, and GetOfertas then sends the
' distinct school/course pairs to the callback. lCandidaturas is the shared state: PreencheGrelha
' only reads a clone of it, while the update and delete handlers edit it in place.
Imports Gizmox.WebGUI.Common.Interfaces
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Web

Imports System.ComponentModel
Imports System.Drawing

Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common
Imports CentralMatriculas.SharedFunctions
Imports CentralMatriculas.UiExtensions
Imports EnsinoBasico.UiExtensions

Imports InovarSisoDal.CentralCandidaturas
Imports InovarServices
Imports InovarAlunos.EmbeddedResources
Imports InovarMais.Core.Shared

Public Class MunicipiosCentralMatriculas
    Implements InovarServices.IConfigureAccess

#Region "Properties"

    Public ReadOnly Property Grupo() As String Implements InovarServices.IConfigureAccess.Grupo
        Get
            Return "Área Gestão - Municípios"
        End Get
    End Property
    Public ReadOnly Property NomeDescritivo() As String Implements InovarServices.IConfigureAccess.NomeDescritivo
        Get
            Return "Central de Matriculas"
        End Get
    End Property

#End Region
#Region "Fields"
    ''' <summary>
    ''' Set for the current year by MudaEstadoButoesCriarImportar and handed to the application
    ''' form, so each year change recomputes it.
    ''' </summary>
    Private CentralPermiteEdicao As Boolean
    Private centralPermiteEnvio As Boolean
    ''' <summary>
    ''' Rows loaded for the current year. It feeds the grid, the offers, the text search and the
    ''' dialogs. PreencheGrelhaAno replaces it as a whole, and AtualizaCandidatura and
    ''' ApagarCandidatura change it in place.
    ''' </summary>
    Private lCandidaturas As New List(Of DGRowObject)
    Private AnoLetivo As Integer
    Private IdAno As Integer
    Private NomeAno As String
    Private candidaturas As CandidaturasController
    ''' <summary>
    ''' The three filters count as off when empty. cmbAno_SelectedValueChanged resets all three to
    ''' "".
    ''' </summary>
    Private filtroCurso As String
    Private filtroEscola As String
    Private filtroTexto As String
    ''' <summary>
    ''' Grid index of the row whose edit button was clicked; AtualizaCandidatura restyles or removes
    ''' that same row without rebuilding the grid.
    ''' </summary>
    Private rowIndexEdicao As Integer
    Private actionOfertas As Action(Of List(Of Municipio.EscolaECursoParaCombo))


#End Region
    ''' <summary>
    ''' Returns a new list that holds the same CandidaturaCab objects as the loaded rows, in load
    ''' order and not filtered.
    ''' </summary>
    Public Function GetCandidaturasCarregadas() As List(Of CandidaturaCab)
        Return (From x In lCandidaturas Select x.OriginalObject).ToList
    End Function

    Public Function GetSeCentralPermiteEnvio() As Boolean
        Return centralPermiteEnvio
    End Function

    Public Sub Clear()
        dgMatriculas.Clear()
    End Sub

    ''' <summary>
    ''' Stores the context only. No applications are loaded until cmbAno_SelectedValueChanged runs.
    ''' </summary>
    Public Sub Populate(anoLetivo As Integer, idAno As Integer, nomeAno As String, preencheOfertasAction As Action(Of List(Of Municipio.EscolaECursoParaCombo)))
        Me.AnoLetivo = anoLetivo
        Me.IdAno = idAno
        Me.NomeAno = nomeAno
        Me.actionOfertas = preencheOfertasAction
        FinishLoad()
    End Sub

    Private Sub FinishLoad()
        Me.btnNovasCandidaturas.Visible = SessionHelper.Inovar


        candidaturas = New CandidaturasController
        MudaEstadoButoesCriarImportar()

        PreencheFiltros()
    End Sub


    Private Sub PreencheFiltros()
        ' Detaching the handler while the data source is set stops PreencheGrelha from running
        ' during the rebind. Detaching first also means a repeated call does not attach the
        ' handler twice.
        RemoveHandler cmbFiltros.SelectedValueChanged, AddressOf cmbFiltros_SelectedValueChanged

        Dim dt As New DataTable
        dt.SetStructure()
        ' Key 0 is the "no filter" entry. PreencheGrelha has no case for it, so every row passes,
        ' and keys 1 to 5 match its Select Case.
        dt.Rows.Add(0, "<Filtros>")
        dt.Rows.Add(1, "Mostrar candidaturas por verificar")
        dt.Rows.Add(2, "Mostrar candidaturas com sinalização NEE")
        dt.Rows.Add(3, "Mostrar candidaturas com sinalização de irmãos")
        dt.Rows.Add(4, "Mostrar candidatos com uma só preferência")
        dt.Rows.Add(5, "Mostrar candidaturas com anotações")

        cmbFiltros.SetDataSource(dt, "Key", "Value")
        cmbFiltros.TrySetAutoDropDownWidth()

        AddHandler cmbFiltros.SelectedValueChanged, AddressOf cmbFiltros_SelectedValueChanged

    End Sub

    Private Sub GetOfertas()
        ' With no loaded rows the callback is not invoked at all.
        If Not lCandidaturas.Any Then Exit Sub

        Dim lEscolaCurso As New List(Of Municipio.EscolaECursoParaCombo)


        ' The school is the full name of the row's own-group line, not the shown NomeEscola with
        ' its "Nª Opção - " prefix: MenuCM keeps only the group's school names, and FiltraOferta and
        ' the continuation tab compare against the full name.
        Dim lOfertas = From l In lCandidaturas Select NomeEscola = l.OriginalObject.LinhasCandidatura.First(Function(x) x.CodigoAgrupamento = GetCodAgrupamento).NomeEscola, l.NomeCurso Distinct

        ' Distinct has already removed repeated school/course pairs, so each pair is sent once.
        lOfertas.ForEach(Sub(x)
                             lEscolaCurso.Add(New Municipio.EscolaECursoParaCombo With {.Curso = x.NomeCurso, .Escola = x.NomeEscola})
                         End Sub)

        actionOfertas.Invoke(lEscolaCurso)

    End Sub


#Region "Grelha"

    Private Sub dgMatriculas_CellClick(sender As Object, e As Gizmox.WebGUI.Forms.DataGridViewCellEventArgs) Handles dgMatriculas.CellClick

        ' Only the edit column acts; clicks on any other cell are ignored.
        If e.ColumnIndex = dgtEditar.Index Then
            rowIndexEdicao = e.RowIndex

            ' After these steps, allcan holds only applications that have a line in the current
            ' grouping flagged with siblings at the school. It is a copy: the loaded applications keep
            ' all their lines for the filters.
            Dim allcan = DeepClone((From c In lCandidaturas Select c.OriginalObject).ToList)
            allcan.ForEach(Sub(x)
                               x.LinhasCandidatura.RemoveAll(Function(f) Not f.TemIrmaosNaEscola)
                           End Sub)
            allcan.ForEach(Sub(x)
                               x.LinhasCandidatura.RemoveAll(Function(f) Not f.CodigoAgrupamento = GetCodAgrupamento)
                           End Sub)
            allcan.RemoveAll(Function(x) Not (x.LinhasCandidatura.Any))

            ' The Id comes from the clone kept in the row's Tag, and the application is then
            ' fetched again from the controller, so the dialogs work on the central's current data
            ' and not on the grid copy.
            Dim idCand As Integer = CType(dgMatriculas.Rows(e.RowIndex).Tag, DGRowObject).OriginalObject.Id
            Dim candidatura As CandidaturaCab = candidaturas.getCandidaturaByID(idCand)

            ' A returned Id that differs from the requested one is taken as a communication
            ' failure, and nothing opens.
            If candidatura.Id <> idCand Then
                EnsinoBasico.MyMsg.W("Ocorreu um erro a comunicar com a central municipal de candidaturas")
                Exit Sub
            End If

            ' Under the siblings filter the siblings dialog opens instead of the form. The clicked
            ' application goes first, followed by the other flagged applications. The RemoveAll
            ' stops the clicked one from appearing twice.
            If CInt(cmbFiltros.SelectedValue) = 3 Then
                Dim lcands As New List(Of CandidaturaCab)
                lcands.Add(candidatura)
                allcan.RemoveAll(Function(x) x.Id = candidatura.Id)
                lcands.AddRange(allcan)

                'Abre diretamdnete a caixa de irmãos

                Using frmIrmaos As New JIrmaosGeral()
                    frmIrmaos.Populate(lcands)
                    frmIrmaos.ShowDialog()
                End Using

            Else

                Using frm As New JMunicipiosFichaDeCandidatura
                    frm.candidatura = candidatura
                    frm.CentralPermiteEdicao = CentralPermiteEdicao
                    ' The form's AtualizaCandidatura event updates lCandidaturas and the clicked
                    ' row. The handler lives only as long as this dialog.
                    AddHandler frm.AtualizaCandidatura, AddressOf AtualizaCandidatura
                    frm.ShowDialog()
                End Using
            End If

        End If

    End Sub

    ''' <summary>
    ''' Removes every loaded row with the same identification number that shares at least one
    ''' curricular year with this application. For example, an application with year-10 lines drops
    ''' a row with year-10 lines but keeps one with only year-7 lines. The grid is then rebuilt.
    ''' </summary>
    Private Sub ApagarCandidatura(_candidatura As CandidaturaCab)

        Dim anosDaCandOriginal = (From c In _candidatura.LinhasCandidatura Select c.AnoCurricular).ToArray
        lCandidaturas.RemoveAll(Function(c) c.OriginalObject.NumeroDeIdentificacao = _candidatura.NumeroDeIdentificacao AndAlso
                                    (c.OriginalObject.LinhasCandidatura.Any(Function(x) x.AnoCurricular.isIn(anosDaCandOriginal))))

        PreencheGrelha()
    End Sub

    ''' <summary>
    ''' Swaps the stale loaded rows for a fresh one, matched as in ApagarCandidatura, then restyles
    ''' the clicked grid row in place so that the other rows and their order stay as they are.
    ''' </summary>
    Private Sub AtualizaCandidatura(_candidatura As CandidaturaCab)

        Dim anosDaCandOriginal = (From c In _candidatura.LinhasCandidatura Select c.AnoCurricular).ToArray
        lCandidaturas.RemoveAll(Function(c) c.OriginalObject.NumeroDeIdentificacao = _candidatura.NumeroDeIdentificacao AndAlso
                                    (c.OriginalObject.LinhasCandidatura.Any(Function(x) x.AnoCurricular.isIn(anosDaCandOriginal))))


        Dim newRow As DataGridViewRow
        ' The row is rebuilt as PreencheGrelhaAno builds it, from the first line of the current
        ' grouping. First throws if the application has none.
        Dim linha As CandidaturaLinha = _candidatura.LinhasCandidatura.First(Function(l) l.CodigoAgrupamento = GetCodAgrupamento) 'assume que se for editado 1 ano, já nao tem mais não validados nos outros
        Dim row As New DGRowObject With {.NomeAluno = _candidatura.NomeAluno,
            .Processo = _candidatura.Processo,
            .NumeroIdentificacao = _candidatura.NumeroDeIdentificacao,
            .NomeEscola = linha.OrdemPreferencia & "ª Opção - " & linha.NomeEscola.ReduzNomeEscolaMunicipio(SharedFunctions.GetNomeMunicipio),
            .NomeCurso = linha.NomeCurso,
            .AnoDescricao = linha.AnoDescricao,
            .Disciplinas = linha.Disciplinas,
            .ImportadaDoPortal = _candidatura.ImportadaDoPortal,
            .OriginalObject = _candidatura}

        If ProcessoOculto(_candidatura.NumeroDeIdentificacao) Then row.Processo = ""

        lCandidaturas.Add(row)
        Dim validadas As Boolean = _candidatura.LinhasCandidatura.Any(Function(x) x.CodigoAgrupamento = GetCodAgrupamento AndAlso
                                x.Validada = True)

        newRow = dgMatriculas.Rows(Me.rowIndexEdicao)
        ' Reset to white first so that a row that lost its validation also loses the colour. Pink
        ' is set after aquamarine, so exclusion wins.
        newRow.DefaultCellStyle.BackColor = Color.White

        If validadas Then newRow.DefaultCellStyle.BackColor = Color.MediumAquamarine
        If _candidatura.ExcluidaDaSeriacao Then newRow.DefaultCellStyle.BackColor = Color.LightPink

        ' Only filters 1 to 3 are checked again here. Under filters 4 and 5 the row stays until
        ' the next PreencheGrelha.
        Select Case CInt(cmbFiltros.SelectedValue)
            Case 1
                If validadas Then
                    dgMatriculas.Rows.Remove(newRow)
                End If
            Case 2
                If Not _candidatura.NEEDeclarado Then
                    dgMatriculas.Rows.Remove(newRow)
                End If
            Case 3
                Dim irmaos As Boolean = _candidatura.LinhasCandidatura.Any(Function(x) x.CodigoAgrupamento = GetCodAgrupamento AndAlso
                                x.TemIrmaosNaEscola = True)
                If Not irmaos Then
                    dgMatriculas.Rows.Remove(newRow)
                End If
        End Select

    End Sub


    ''' <summary>
    ''' Called from outside when an offer is chosen. The values are compared exactly in
    ''' PreencheGrelha against the full school name and the course name.
    ''' </summary>
    Public Sub FiltraOferta(escola As String, curso As String)
        filtroEscola = escola
        filtroCurso = curso

        PreencheGrelha()
    End Sub

    Private Sub PreencheGrelhaAno()
        ' With no year selected, lCandidaturas and the grid are left as they were.
        If IdAno <= 0 Then Exit Sub

        Dim newList As New List(Of DGRowObject)

        For Each c In candidaturas.getCandidaturas(IdAno)
            If c.LinhasCandidatura Is Nothing Then Continue For
            ' An application is kept only if it has a first preference with a positive school code
            ' and either comes from the portal or was created by hand.
            If Not c.LinhasCandidatura.Any(Function(l) l.OrdemPreferencia = 1 AndAlso l.CodigoEscola > 0) Then Continue For
            If String.IsNullOrEmpty(c.IdMatriculaDoPortal) AndAlso Not c.CandidaturaManual Then Continue For


            Dim lPrim As CandidaturaLinha = c.LinhasCandidatura.First(Function(l) l.CodigoAgrupamento = GetCodAgrupamento)
            If lPrim.CodigoEscola < 0 Then Continue For

            If lPrim.AnoCurricular > 0 Then
                ' Sets the year description on the line object itself, so the OriginalObject the
                ' row carries also shows it.
                Dim tAno = CentralCandidaturasService.AnosCurriculares().FirstOrDefault(Function(x) x.Item1 = lPrim.AnoCurricular)
                If Not tAno Is Nothing Then lPrim.AnoDescricao = tAno.Item2
            End If

            Dim processo As String = ""
            ' A process number of 0 becomes an empty string.
            If Not ProcessoOculto(c.NumeroDeIdentificacao) Then processo = If(c.Processo <> 0, c.Processo.ToString, "")

            Dim row As New DGRowObject With {.NomeAluno = c.NomeAluno,
                                         .Processo = processo,
                                         .NumeroIdentificacao = c.NumeroDeIdentificacao,
                                         .NomeEscola = lPrim.OrdemPreferencia & "ª Opção - " & lPrim.NomeEscola.ReduzNomeEscolaMunicipio(SharedFunctions.GetNomeMunicipio),
                                         .NomeCurso = lPrim.NomeCurso,
                                         .AnoDescricao = lPrim.AnoDescricao,
                                         .Disciplinas = lPrim.Disciplinas,
                                         .OriginalObject = c
                                        }

            If ProcessoOculto(c.NumeroDeIdentificacao) Then row.Processo = ""

            newList.Add(row)

        Next

        ' The list is swapped as a whole, so rows removed earlier by the update or delete handlers
        ' come back from the service.
        lCandidaturas = newList

        PreencheGrelha()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from a deep clone of lCandidaturas, so the filters' RemoveAll calls never
    ''' shrink the loaded list.
    ''' </summary>
    Private Sub PreencheGrelha()
        dgtEditar.SetBtConfigTemplate()

        dgMatriculas.Rows.Clear()
        ' Set before the early exits, so an empty list still shows 0.
        Label6.Text = "N.º de candidatos: " & "0"

        If lCandidaturas Is Nothing Then Exit Sub
        If Not lCandidaturas.Any Then Exit Sub

        Dim tNewList = DeepClone(lCandidaturas)

        If Not String.IsNullOrEmpty(filtroTexto) Then

            ' The search is split on spaces and upper-cased, and blank words are dropped. A row is
            ' kept if any word equals a whole token of its fields. "SILVA 123" matches a row whose
            ' name has SILVA, but "SIL" matches nothing.
            Dim palavras = (filtroTexto.ToUpper.Split(New Char() {" "c})).ToList
            palavras.RemoveAll(Function(x) x.Trim = "")

            For Each row In lCandidaturas
                Dim lvalues = GetValuesFromCandidaturaCab(row)
                Dim numidentificacao As String = row.NumeroIdentificacao

                ' Removal is by identification number, so it drops every cloned row that carries
                ' that number.
                If Not lvalues.Intersect(palavras).Any Then tNewList.RemoveAll(Function(x) x.NumeroIdentificacao = numidentificacao)

            Next
        End If

        If Not String.IsNullOrEmpty(filtroEscola) OrElse Not String.IsNullOrEmpty(filtroCurso) Then
            ' When either value is set, both must match exactly. An empty filtroCurso therefore
            ' drops rows whose course is not empty.
            tNewList.RemoveAll(Function(x) x.OriginalObject.LinhasCandidatura.First(Function(l) l.CodigoAgrupamento = GetCodAgrupamento).NomeEscola <> filtroEscola OrElse x.NomeCurso <> filtroCurso)

        End If

        ' Rows appear sorted by student name whatever the load order.
        For Each row In tNewList.OrderBy(Function(x) x.NomeAluno)

            Select Case CInt(cmbFiltros.SelectedValue)
                Case 1 'Mostrar candidaturas não validadas
                    If row.OriginalObject.LinhasCandidatura.Any(Function(linha) linha.CodigoAgrupamento = GetCodAgrupamento AndAlso
                                linha.Validada) Then Continue For
                Case 2 'mostra nee
                    If Not row.OriginalObject.NEEDeclarado Then Continue For
                Case 3 'IRMAOS
                    If Not row.OriginalObject.LinhasCandidatura.Any(Function(linha) linha.CodigoAgrupamento = GetCodAgrupamento AndAlso
                                linha.TemIrmaosNaEscola = True) Then Continue For
                Case 4 'So uma preferencia
                    ' Kept only when the application has exactly one line and that line belongs to
                    ' the current grouping.
                    If row.OriginalObject.LinhasCandidatura.Count > 1 Then Continue For
                    If row.OriginalObject.LinhasCandidatura.First.CodigoAgrupamento <> GetCodAgrupamento Then Continue For
                Case 5 'anotações
                    If String.IsNullOrEmpty(row.OriginalObject.Anotacoes) Then Continue For


            End Select

            dgMatriculas.Rows.Add(row.OriginalObject.IdMatriculaDoPortal, row.NomeAluno, row.Processo, row.NumeroIdentificacao,
                                  row.NomeEscola, row.NomeCurso.ReduzNomeCursoMunicipio, row.Disciplinas, MyResources.GetIcon(MyResourcesIcons.Remove))
            ' The Tag holds the cloned row object, which CellClick reads to get the application
            ' Id.
            dgMatriculas.LastRow.Tag = row

            Dim validada As Boolean = row.OriginalObject.LinhasCandidatura.Any(Function(x) x.CodigoAgrupamento = GetCodAgrupamento AndAlso
                                x.Validada = True)

            ' Later assignments win: manual (yellow) overrides excluded (pink), which overrides
            ' validated (aquamarine).
            If validada Then dgMatriculas.LastRow.DefaultCellStyle.BackColor = Color.MediumAquamarine
            If row.OriginalObject.ExcluidaDaSeriacao Then dgMatriculas.LastRow.DefaultCellStyle.BackColor = Color.LightPink
            If row.OriginalObject.CandidaturaManual Then dgMatriculas.LastRow.DefaultCellStyle.BackColor = Color.Yellow

        Next

        ' Counts only the rows shown after every filter.
        Label6.Text = "N.º de candidatos: " & dgMatriculas.RowCount

    End Sub


#End Region

#Region "Filtro e botões"

    ''' <summary>
    ''' Changing year clears the text and offer filters before reloading, so they never apply to the
    ''' new year; the cmbFiltros choice is kept.
    ''' </summary>
    Public Sub cmbAno_SelectedValueChanged(idAno As Integer, nomeAno As String)
        Me.IdAno = idAno
        Me.NomeAno = nomeAno

        Me.filtroCurso = ""
        Me.filtroEscola = ""
        Me.filtroTexto = ""

        ' Permissions are refreshed before loading, so the edit form gets the flag for the new
        ' year.
        MudaEstadoButoesCriarImportar()

        PreencheGrelhaAno()

        ' Runs after the reload so the offers come from the new year's rows.
        Me.GetOfertas()

        lblAviso.Text = candidaturas.getLastImportDate(idAno)


    End Sub


    ''' <summary>
    ''' Builds the search tokens for one row: each text field with accents removed, upper-cased and
    ''' split on spaces. Fields that are Nothing are skipped.
    ''' </summary>
    Private Function GetValuesFromCandidaturaCab(cand As DGRowObject) As List(Of String)

        Dim lRet As New List(Of String)
        If cand.NomeAluno IsNot Nothing Then lRet.AddRange(cand.NomeAluno.StripAccents.ToUpper.Split(New Char() {" "c}))
        If cand.Processo IsNot Nothing Then lRet.AddRange(cand.Processo.StripAccents.ToUpper.Split(New Char() {" "c}))
        If cand.NumeroIdentificacao IsNot Nothing Then lRet.AddRange(cand.NumeroIdentificacao.StripAccents.ToUpper.Split(New Char() {" "c}))
        If cand.NomeEscola IsNot Nothing Then lRet.AddRange(cand.NomeEscola.StripAccents.ToUpper.Split(New Char() {" "c}))
        If cand.NomeCurso IsNot Nothing Then lRet.AddRange(cand.NomeCurso.StripAccents.ToUpper.Split(New Char() {" "c}))
        If cand.AnoDescricao IsNot Nothing Then lRet.AddRange(cand.AnoDescricao.StripAccents.ToUpper.Split(New Char() {" "c}))
        If cand.Disciplinas IsNot Nothing Then lRet.AddRange(cand.Disciplinas.StripAccents.ToUpper.Split(New Char() {" "c}))

        'filtrar por id do portal
        If Not String.IsNullOrEmpty(cand.OriginalObject.IdMatriculaDoPortal) Then lRet.Add(cand.OriginalObject.IdMatriculaDoPortal)

        Return lRet

    End Function

    Public Sub btnFiltro_Click(txtFiltro As String)
        ' An empty or Nothing value turns the text search off.
        filtroTexto = txtFiltro
        PreencheGrelha()

    End Sub

    Public Sub btnLimpar_Click()

        filtroTexto = ""

        PreencheGrelha()
    End Sub

#End Region

    Private Sub btExcel_Click(sender As Object, e As EventArgs) Handles btExcel.Click
        ' Exports the grid as currently shown, with filters applied, using the column header
        ' texts.
        SendFile(dgMatriculas.ToDataTableByHeaderText(True, Nothing).ExportToNewByteArrayExcel(False), "Candidaturas.xls", DownloadContentType.Excel)
    End Sub


    Private Sub MudaEstadoButoesCriarImportar()

        ' Both flags depend only on the selected year.
        centralPermiteEnvio = SharedFunctions.CentralPermiteEnvio(IdAno)

        CentralPermiteEdicao = SharedFunctions.CentralPermiteEdicao(IdAno)

    End Sub

    Private Sub NovaCandidaturaReingresso()
        Dim JNovaCand As JCandidaturasMudancaCurso

        ' Reingresso applications need an IdAno of at least 14. A value of 0 or 13 gets the same
        ' warning.
        If IdAno <= 0 Then
            EnsinoBasico.MyMsg.W("Deve ter selecionado o 10.º ano para poder criar candidaturas de reingresso")
            Exit Sub
        End If

        If IdAno < 14 Then '10.º ano
            EnsinoBasico.MyMsg.W("Deve ter selecionado o 10.º ano para poder criar candidaturas de reingresso")
            Exit Sub
        End If

        ' Identification numbers already loaded, each once, are handed to the form.
        Dim lnumIdentificacoes = (From l In lCandidaturas Select l.NumeroIdentificacao Distinct).ToList

        JNovaCand = New JCandidaturasMudancaCurso
        JNovaCand.PopulateForm(lnumIdentificacoes)

        JNovaCand.ShowDialog()

    End Sub

    Private Sub btnNovasCandidaturas_Click(sender As Object, e As EventArgs) Handles btnNovasCandidaturas.Click

        NovaCandidaturaReingresso()

    End Sub

    Private Sub ckbNaoValidadas_CheckedChanged(sender As Object, e As EventArgs)
        PreencheGrelha()
    End Sub

    Public Sub AbreMudancaDeEscola()
        Dim j As New JMudancaDeEscolaEmMass

        ' RefreshMenu is passed as the callback. It replays the year change, which clears the text
        ' and offer filters and reloads from the service.
        j.Populate((From C In lCandidaturas Select C.OriginalObject).ToList, AddressOf RefreshMenu)

        j.ShowDialog()

    End Sub

    Private Sub RefreshMenu()
        cmbAno_SelectedValueChanged(IdAno, NomeAno)
    End Sub

    Private Sub cmbFiltros_SelectedValueChanged(sender As Object, e As EventArgs)
        PreencheGrelha()

    End Sub

    ''' <summary>
    ''' Display form of one application. NomeEscola holds the prefixed, shortened name, and
    ''' OriginalObject holds the source application that the filters and styling read.
    ''' </summary>
    Friend Class DGRowObject
        Public Property NomeAluno As String
        Public Property Processo As String
        Public Property NumeroIdentificacao As String
        Public Property NomeEscola As String
        Public Property NomeCurso As String
        Public Property AnoDescricao As String
        Public Property Disciplinas As String
        Public Property ImportadaDoPortal As Boolean
        Public Property OriginalObject As CandidaturaCab
    End Class

End Class
