' Loads the applications of students who continue for a chosen year, keeps them as row snapshots
' in a master list, and draws a grid sorted by name from a deep clone of that list.
' GetCandidaturasAndFill builds the list and PreencheGrelha redraws the grid, applying the text
' filter and then the school and course filter each time. Clicking the edit column opens a dialog
' whose events patch the clicked row and the master list in place, using the saved row index
' instead of redrawing. Populate must run first, since it creates the controller that every later
' reload uses.
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions
Imports InovarSisoDal.CentralCandidaturas
Imports Microsoft.VisualBasic.CompilerServices

Public Class MenuAlunosQueContinuam

    ''' <summary>
    ''' Year whose applications are loaded; RefreshMenu reuses it to reload the same year.
    ''' </summary>
    Private _idAno As Integer
    ''' <summary>
    ''' Created only in Populate and read by GetCandidaturasAndFill, so reloads through
    ''' cmbAno_SelectedValueChanged or RefreshMenu need Populate to have run.
    ''' </summary>
    Private controller As AlunosQueContinuamController

    ' Guarda uma lista de todas as candidaturas, que são usadas para manipular o DG
    Private lCandidaturas As List(Of DGRowObject)
    ' guarda se a central está fechada ou nao
    Private centralPermiteEdicao As Boolean

#Region "DG filters"
    ''' <summary>
    ''' Combo filters set by Filtra and cleared on a year change; an empty string means no filter.
    ''' </summary>
    Private filtroCurso As String
    Private filtroEscola As String
    ''' <summary>
    ''' Free text from btnFiltro_Click, which PreencheGrelha splits into words.
    ''' </summary>
    Private filtroTexto As String
#End Region

    ' guarda o row index do Cell Click, para o usar no retorno da janela de transferencia
    Private rowIndexClick As Integer

#Region "Código comum"

    Public Sub Populate(idAno As Integer)
        _idAno = idAno
        controller = New AlunosQueContinuamController()
        GetCandidaturasAndFill()
    End Sub

    ''' <summary>
    ''' Returns the source applications of the whole master list, whatever filters the grid
    ''' currently shows.
    ''' </summary>
    Public Function GetCandidaturasCarregadas() As List(Of CandidaturaCab)
        Return lCandidaturas.Select(
            Function(x)
                Return x.OriginalObject
            End Function).ToList()
    End Function


    Public Sub Clear()
        UiExtensions.Clear(DG)
    End Sub

    ''' <summary>
    ''' Rebuilds the master list from scratch, so edits held only in the list are replaced by what
    ''' the controller returns.
    ''' </summary>
    Private Sub GetCandidaturasAndFill()
        lCandidaturas = New List(Of DGRowObject)()
        EnsinoBasico.UiExtensions.SetBtConfigTemplate(dgtEditar)

        For Each candidatura In controller.GetAlunos(_idAno)

            ' Applications with no lines, or with no first-preference line whose school code is
            ' above zero, are left out of both the list and the grid.
            If candidatura.LinhasCandidatura IsNot Nothing Then

                If candidatura.LinhasCandidatura.Any(
                    Function(l)
                        Return l.OrdemPreferencia = 1 AndAlso l.CodigoEscola > 0
                    End Function) Then
                    ' School, course, year and subjects shown for the student come from this
                    ' first-preference line only.
                    Dim lPrim = candidatura.LinhasCandidatura.First(
                        Function(l)
                            Return l.OrdemPreferencia = 1 AndAlso l.CodigoEscola > 0
                        End Function)

                    If lPrim.CodigoEscola >= 0 Then
                        ' Fills the line's year description from the service's (number,
                        ' description) pairs; a year not found there leaves the description
                        ' unchanged.
                        If lPrim.AnoCurricular > 0 Then
                            Dim ano =
                            CentralCandidaturasService.AnosCurriculares().
                                FirstOrDefault(Function(x) x.Item1 = lPrim.AnoCurricular)
                            If ano IsNot Nothing Then lPrim.AnoDescricao = ano.Item2
                        End If

                        ' The process number stays empty when it is zero or when ProcessoOculto
                        ' hides it for this identification number.
                        Dim processo = ""
                        If Not SharedFunctions.ProcessoOculto(candidatura.NumeroDeIdentificacao) Then
                            processo = If(candidatura.Processo <> 0,
                                      candidatura.Processo.ToString(),
                                      "")
                        End If

                        Dim dgr As New DGRowObject With {.NomeAluno = candidatura.NomeAluno, .Processo = processo, .NumeroIdentificacao = candidatura.NumeroDeIdentificacao, .NomeEscola = lPrim.NomeEscola, .NomeCurso = lPrim.NomeCurso, .AnoDescricao = lPrim.AnoDescricao, .Disciplinas = lPrim.Disciplinas(), .ImportadaDoPortal = candidatura.ImportadaDoPortal, .OriginalObject = candidatura}
                        lCandidaturas.Add(dgr)
                    End If

                End If
            End If
        Next
        PreencheGrelha()
    End Sub

    Public Sub Filtra(escola As String, curso As String)
        filtroEscola = escola
        filtroCurso = curso
        PreencheGrelha()
    End Sub

    ''' <summary>
    ''' Redraws from a deep clone, so filtering never removes entries from the master list, and each
    ''' row's Tag holds a copy rather than the list's own object.
    ''' </summary>
    Private Sub PreencheGrelha()
        UiExtensions.Clear(DG)

        Dim lAux As List(Of DGRowObject) = lCandidaturas.DeepClone()

#Region "Filtrar por Texto"
        If Not String.IsNullOrEmpty(filtroTexto) Then
            'separar o texto por espaços
            Dim names As List(Of String) = filtroTexto.ToUpper().Split(" "c).ToList()
            names.RemoveAll(
                Function(x)
                    Return x.Trim() = ""
                End Function)

            ' A row survives only if at least one of its words equals one of the typed words
            ' exactly, as a whole word and not a substring. Rows matching none are removed from
            ' the clone by identification number, which also removes any other row sharing that
            ' number.
            For Each candidatura As DGRowObject In lCandidaturas
                Dim numidentificacao As String = candidatura.NumeroIdentificacao
                Dim values = GetValuesFromCandidaturaCab(candidatura)
                If Not values.Intersect(names).Any() Then
                    lAux.RemoveAll(
                        Function(x)
                            Return x.NumeroIdentificacao = numidentificacao
                        End Function)
                End If
            Next

        End If
#End Region

#Region "Filtrar por ComboBoxes"
        ' When either combo value is set, a row stays only if its school name and its course name
        ' both equal the filter values exactly.
        If Not String.IsNullOrEmpty(filtroEscola) OrElse Not String.IsNullOrEmpty(filtroCurso) Then
            lAux.RemoveAll(
                Function(x)
                    Return x.NomeEscola <> filtroEscola OrElse x.NomeCurso <> filtroCurso
                End Function)
        End If
#End Region

        For Each d In lAux.OrderBy(Function(x) x.NomeAluno)
            DG.Rows.Add(d.NomeAluno,
                        d.Processo,
                        d.NumeroIdentificacao,
                        UiExtensions.ReduzNomeEscolaMunicipio(d.NomeEscola, SharedFunctions.GetNomeMunicipio()),
                        UiExtensions.ReduzNomeCursoMunicipio(d.NomeCurso),
                        d.Disciplinas,
                        d.ImportadaDoPortal)
            ' The Tag carries the row object so the click handler and dialog callbacks can get
            ' back to the application.
            DirectCast(UiExtensions.LastRow(DG), DataGridViewBand).Tag = d
            Dim anyValida As Boolean = d.OriginalObject.LinhasCandidatura.Any(Function(x) _
            x.CodigoAgrupamento = SharedFunctions.GetCodAgrupamento AndAlso x.Validada)

            If anyValida Then UiExtensions.LastRow(DG).DefaultCellStyle.BackColor = Color.MediumAquamarine
            ' Set after the green colour, so an application excluded from seriation shows pink
            ' even when one of its lines for this grouping is validated.
            If d.OriginalObject.ExcluidaDaSeriacao Then UiExtensions.LastRow(DG).DefaultCellStyle.BackColor = Color.LightPink
        Next

        ' Counts the rows actually drawn, that is, after both filters.
        Label6.Text = "N.º de alunos: " & DG.Rows.Count
    End Sub

#End Region

#Region "atualizar todas as candidaturas"

    Public Sub cmbAno_SelectedValueChanged(idAno As Integer)
        _idAno = idAno
        ' As in the applications tab, a new year starts unfiltered: MenuCM refills the offer combo
        ' with "<Todas as ofertas>" selected without calling Filtra.
        filtroEscola = "" : filtroCurso = "" : filtroTexto = ""
        ' Stored for the dialogs opened from the grid, which receive it to decide whether editing
        ' is allowed.
        centralPermiteEdicao = SharedFunctions.CentralPermiteEdicao(idAno)

        ' A local controller of another type, used only for the last import date label; the reload
        ' below still uses the field.
        Dim controller As New CandidaturasController
        lblAviso.Text = controller.getLastImportDate(idAno)

        GetCandidaturasAndFill()
    End Sub
#End Region

#Region "pesquisar texto"

    ''' <summary>
    ''' Collects a row's searchable words: each text field is accent-stripped, upper-cased and split
    ''' on spaces, and the portal enrolment id is added whole, as stored.
    ''' </summary>
    Private Function GetValuesFromCandidaturaCab(cand As DGRowObject) As List(Of String)
        Dim lista As New List(Of String)
        If cand.NomeAluno IsNot Nothing Then lista.AddRange(cand.NomeAluno.StripAccents().ToUpper.Split(" "))
        If cand.Processo IsNot Nothing Then lista.AddRange(cand.Processo.StripAccents().ToUpper.Split(" "))
        If cand.NumeroIdentificacao IsNot Nothing Then lista.AddRange(cand.NumeroIdentificacao.StripAccents().ToUpper.Split(" "))
        If cand.NomeEscola IsNot Nothing Then lista.AddRange(cand.NomeEscola.StripAccents().ToUpper.Split(" "))
        If cand.NomeCurso IsNot Nothing Then lista.AddRange(cand.NomeCurso.StripAccents().ToUpper.Split(" "))
        If cand.AnoDescricao IsNot Nothing Then lista.AddRange(cand.AnoDescricao.StripAccents().ToUpper.Split(" "))
        If cand.Disciplinas IsNot Nothing Then lista.AddRange(cand.Disciplinas.StripAccents().ToUpper.Split(" "))
        If Not String.IsNullOrEmpty(cand.OriginalObject.IdMatriculaDoPortal) Then lista.Add(cand.OriginalObject.IdMatriculaDoPortal)

        Return lista
    End Function

    Public Sub btnFiltro_Click(txtFiltro As String)
        filtroTexto = txtFiltro
        PreencheGrelha()
    End Sub

    Public Sub btnLimpar_Click()
        filtroTexto = ""
        PreencheGrelha()
    End Sub

#End Region

#Region "Transferência Escolar"

    Private Sub DG_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DG.CellClick

        ' Saved on every click, header clicks with -1 included, so the dialog callbacks know which
        ' row to patch.
        rowIndexClick = e.RowIndex
        If e.ColumnIndex = dgtEditar.Index AndAlso e.RowIndex >= 0 Then

            Dim rowObj As DGRowObject = DirectCast(DirectCast(DG.Rows(e.RowIndex), DataGridViewBand).Tag, DGRowObject)
            ' Portal-imported applications open the application form; the others open the
            ' exclusion dialog, which can also remove the application.
            If rowObj.ImportadaDoPortal Then
                Using frm As New JMunicipiosFichaDeCandidatura
                    frm.candidatura = rowObj.OriginalObject
                    frm.CentralPermiteEdicao = centralPermiteEdicao
                    AddHandler frm.AtualizaCandidatura, AddressOf AtualizaCandidatura
                    frm.ShowDialog()
                End Using
            Else
                Dim frmExclusao As New JExclusaoDaSeriacao
                frmExclusao.Populate(rowObj.OriginalObject, centralPermiteEdicao)
                AddHandler frmExclusao.AtualizaInformacao, AddressOf AtualizaExclusao
                AddHandler frmExclusao.AtualizaCandidatura, AddressOf AtualizaCandidatura
                AddHandler frmExclusao.RemoveCandidaturaAluno, AddressOf RemoveCandidatura

                frmExclusao.ShowDialog()
            End If

        End If
    End Sub

    Private Sub RemoveCandidatura()
        ' Depends on rowIndexClick still pointing at the row that opened the dialog. The row's object
        ' is a copy, so the application is also taken out of the list the grid is drawn from.
        lCandidaturas.RemoveAll(Function(x) x.OriginalObject.Id = DirectCast(DirectCast(DG.Rows(rowIndexClick), DataGridViewBand).Tag, DGRowObject).OriginalObject.Id)
        DG.Rows.Remove(DG.Rows(rowIndexClick))
    End Sub

    Private Sub AtualizaCandidatura(_candidatura As CandidaturaCab)
        ' Curricular years of the updated application, used to find the list entries it replaces.
        Dim anosDaCandOriginal = _candidatura.LinhasCandidatura.Select(Function(x) x.AnoCurricular).ToArray()
        ' Drops every entry with the same identification number that shares a curricular year with
        ' the update; for example, an entry with years 7 and 8 is dropped by an update with year
        ' 8.
        lCandidaturas.RemoveAll(
            Function(c)
                Return (c.OriginalObject.NumeroDeIdentificacao = _candidatura.NumeroDeIdentificacao) AndAlso
                       c.OriginalObject.LinhasCandidatura.Any(
                           Function(x)
                               Return x.AnoCurricular.IsIn(anosDaCandOriginal)
                           End Function)
            End Function)

        ' First throws if the updated application has no first-preference line whose school code
        ' is above zero.
        Dim lPrim = _candidatura.LinhasCandidatura.First(
            Function(l)
                Return l.OrdemPreferencia = 1 AndAlso l.CodigoEscola > 0
            End Function)
        Dim dgo As New DGRowObject With {.NomeAluno = _candidatura.NomeAluno, .Processo = If(_candidatura.Processo <> 0, _candidatura.Processo.ToString(), ""), .NumeroIdentificacao = _candidatura.NumeroDeIdentificacao, .NomeEscola = lPrim.NomeEscola, .NomeCurso = lPrim.NomeCurso, .AnoDescricao = lPrim.AnoDescricao, .Disciplinas = lPrim.Disciplinas(), .ImportadaDoPortal = _candidatura.ImportadaDoPortal, .OriginalObject = _candidatura}
        If SharedFunctions.ProcessoOculto(_candidatura.NumeroDeIdentificacao) Then dgo.Processo = ""
        lCandidaturas.Add(dgo)

        Dim anyValida As Boolean = _candidatura.LinhasCandidatura.Any(Function(x) _
           x.CodigoAgrupamento = SharedFunctions.GetCodAgrupamento AndAlso x.Validada)

        Dim r As DataGridViewRow = DG.Rows(rowIndexClick)
        ' The row shows and holds the rebuilt entry, as PreencheGrelha draws it.
        r.SetValues(dgo.NomeAluno, dgo.Processo, dgo.NumeroIdentificacao, UiExtensions.ReduzNomeEscolaMunicipio(dgo.NomeEscola, SharedFunctions.GetNomeMunicipio()), UiExtensions.ReduzNomeCursoMunicipio(dgo.NomeCurso), dgo.Disciplinas, dgo.ImportadaDoPortal)
        DirectCast(r, DataGridViewBand).Tag = dgo
        ' Reset to white first so a colour from before the update doesn't stay; pink is applied
        ' last and wins over green.
        r.DefaultCellStyle.BackColor = Color.White
        If anyValida Then r.DefaultCellStyle.BackColor = Color.MediumAquamarine
        If _candidatura.ExcluidaDaSeriacao Then r.DefaultCellStyle.BackColor = Color.LightPink
    End Sub

    ''' <summary>
    ''' Copies the exclusion dialog's results onto the clicked row's application and recolours that
    ''' row without redrawing the grid.
    ''' </summary>
    Private Sub AtualizaExclusao(excluido As Boolean, cei As Boolean, reduz As Boolean, abono As Integer)
        Dim rowObj As DGRowObject = DirectCast(DirectCast(DG.Rows(rowIndexClick), DataGridViewBand).Tag, DGRowObject)
        rowObj.OriginalObject.ExcluidaDaSeriacao = excluido
        rowObj.OriginalObject.NeeCei = cei
        rowObj.OriginalObject.NeeReduzTurma = reduz
        rowObj.OriginalObject.EscalaoAbonoFamilia = abono
        ' The row's object is a copy of the list's; the list keeps it, so a redrawn grid shows the same.
        lCandidaturas(lCandidaturas.FindIndex(Function(x) x.OriginalObject.Id = rowObj.OriginalObject.Id)) = rowObj

        Dim anyValida As Boolean = rowObj.OriginalObject.LinhasCandidatura.Any(Function(x) _
            x.CodigoAgrupamento = SharedFunctions.GetCodAgrupamento AndAlso x.Validada)

        Dim r As DataGridViewRow = DG.Rows(rowIndexClick)

        r.DefaultCellStyle.BackColor = Color.White
        If anyValida Then r.DefaultCellStyle.BackColor = Color.MediumAquamarine
        If excluido Then r.DefaultCellStyle.BackColor = Color.LightPink
    End Sub

#End Region

#Region "Mudança de escola em massa"

    ''' <summary>
    ''' Passes every loaded application, not only the filtered rows; RefreshMenu then reloads the
    ''' year, which also clears all filters.
    ''' </summary>
    Public Sub AbreMudancaDeEscola()
        Dim frm As New JMudancaDeEscolaEmMass
        frm.Populate(lCandidaturas.Select(Function(x) x.OriginalObject).ToList(), AddressOf RefreshMenu)
        frm.ShowDialog()
    End Sub

    Private Sub RefreshMenu()
        cmbAno_SelectedValueChanged(_idAno)
    End Sub

#End Region

    ''' <summary>
    ''' Per-row snapshot: display strings worked out at load time plus the application they came
    ''' from; the text filter searches these strings.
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
