' A dialog for choosing a curricular year, school grouping, school, course and desired subjects
' for one application line, either building a new line or editing one handed in. One PopulateForm
' overload must run first; the one taking a line stores it in _linhaEdicao, and every later fill
' routine checks that field to choose between restoring stored values and picking defaults.
' Choosing a year fills the courses, choosing a grouping fills the schools, and choosing a course
' fills the subject grid. Saving checks the combos, closes the form and then raises AdicionaEscola
' with a new line or UpdateEscola with the edited one.
Imports EnsinoBasico
Imports Gizmox.WebGUI.Forms
Imports InovarDal
Imports InovarSisoDal.CentralCandidaturas
Public Class JAdicionarEscolaCandidatura
    Inherits InovarMais.Core.Web.FormBase

#Region "Eventos emitidos"
    ''' <summary>
    ''' Raised after the form is closed and disposed, carrying a newly built line.
    ''' </summary>
    Public Event AdicionaEscola(ByVal linha As CandidaturaLinha)
    ''' <summary>
    ''' Raised with the same object given to PopulateForm, whose fields have been overwritten in
    ''' place.
    ''' </summary>
    Public Event UpdateEscola(ByVal linha As CandidaturaLinha)

#End Region

#Region "Variáveis"
    ''' <summary>
    ''' Nothing in add mode; only the overload that takes a line sets it.
    ''' </summary>
    Private _linhaEdicao As CandidaturaLinha
    Dim dirtyWarning As New WarningOnDirty
#End Region

    Public Sub PopulateForm(ByVal idAno As Integer)
        dirtyWarning.SetControlsToHandlerWhenDirty(Me)
        dirtyWarning.SetWarningCostumeTemplate("AlertGravarGrande")
        dirtyWarning.SetWarningsToEnableTo(False)

        PreencheAnos(idAno)
        PreencheAgrupamentos()

    End Sub


    Public Sub PopulateForm(ByVal linha As CandidaturaLinha)
        _linhaEdicao = linha

        dirtyWarning.SetControlsToHandlerWhenDirty(Me)
        dirtyWarning.SetWarningCostumeTemplate("AlertGravarGrande")
        dirtyWarning.SetWarningsToEnableTo(False)

        PreencheAnos(linha.AnoCurricular)
        ' In edit mode the year is locked, so the courses and subjects stay tied to the stored
        ' year.
        Me.cmbAno.Enabled = False
        PreencheAgrupamentos()

    End Sub

    Public Sub PreencheAnos(ByVal idAno As Integer)
        Dim nAnos = CentralCandidaturasService.AnosCurriculares()
        ' The handler is detached while binding and resetting the index, so PreencheCurso skips
        ' those intermediate selections; reattaching it before assigning idAno lets that last
        ' assignment fill the courses.
        RemoveHandler cmbAno.SelectedValueChanged, AddressOf cmbAno_SelectedValueChanged
        cmbAno.ValueMember = "Item1"
        cmbAno.DisplayMember = "Item2"
        cmbAno.DataSource = nAnos
        cmbAno.SelectedIndex = -1
        AddHandler cmbAno.SelectedValueChanged, AddressOf cmbAno_SelectedValueChanged
        cmbAno.SelectedValue = idAno
    End Sub
    Private Sub PreencheAgrupamentos()

        Dim nAgrup = CentralCandidaturasService.DaAgrupamentosConcelho(SharedFunctions.GetCodMunicipio())
        ' Groupings inside the municipality come first, followed by those outside it, in one list.
        nAgrup.AddRange(CentralCandidaturasService.DaAgrupamentosForaDoConcelho(SharedFunctions.GetCodMunicipio()))

        cmbAgrupamento.ValueMember = "Cod_Agrupamento"
        cmbAgrupamento.DisplayMember = "Nome_Agrupamento"
        cmbAgrupamento.DataSource = nAgrup

        ' Choosing a grouping here leads cmbAgrupamento_SelectedValueChanged to refill the
        ' schools.
        If _linhaEdicao IsNot Nothing Then
            cmbAgrupamento.SelectedValue = _linhaEdicao.CodigoAgrupamento
        Else
            cmbAgrupamento.SelectedValue = SharedFunctions.GetCodAgrupamento()
        End If
    End Sub

    Private Sub cmbAgrupamento_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAgrupamento.SelectedValueChanged

        ' With no grouping selected, the school list is left as it was.
        If cmbAgrupamento.SelectedIndex < 0 Then Exit Sub

        Dim nCodAgrupamento As Integer = cmbAgrupamento.SelectedValue
        Dim nEscolas As New List(Of DALMISI.Escolas_Misi)
        ' The grouping at index 0 gets an empty school list, so SelectedValue stays Nothing and
        ' saving reports a missing school.
        If cmbAgrupamento.SelectedIndex > 0 Then
            nEscolas.AddRange(CentralCandidaturasService.DaEscolaAgrupamento(nCodAgrupamento))
        End If

        cmbEscola.ValueMember = "Cod_Escola"
        cmbEscola.DisplayMember = "Nome"
        cmbEscola.DataSource = nEscolas

        If _linhaEdicao IsNot Nothing Then
            cmbEscola.SelectedValue = _linhaEdicao.CodigoEscola
        Else
            ' In add mode the first school whose code starts with the digit 4 is preselected; if
            ' none matches, the binding's own selection stays.
            Dim nEscola = nEscolas.FirstOrDefault(Function(x) x.Cod_Escola.ToString().StartsWith("4"))
            If nEscola IsNot Nothing Then
                cmbEscola.SelectedValue = nEscola.Cod_Escola
            End If
        End If

    End Sub

    Private Sub PreencheCurso()

        Dim nAno As Integer
        nAno = cmbAno.SelectedValue
        Dim nCursos = CentralCandidaturasService.CursosPorAno(nAno)
        ' The placeholder has value 0 at index 0; saving treats 0 as no course, and the course
        ' handler ignores index 0.
        nCursos.Insert(0, Tuple.Create(0, "<Escolher o curso>"))
        cmbCurso.DisplayMember = "Item2"
        cmbCurso.ValueMember = "Item1"
        cmbCurso.DataSource = nCursos


        If _linhaEdicao IsNot Nothing Then
            cmbCurso.SelectedValue = _linhaEdicao.CodigoCurso
        Else
            ' A year with no courses keeps the placeholder.
            cmbCurso.SelectedValue = If(nCursos.FirstOrDefault(Function(x) x.Item1 <> 0)?.Item1, 0)
        End If


    End Sub

    Private Sub cmbcurso_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCurso.SelectedValueChanged
        ' Index 0 is the placeholder, so the grid is not rebuilt for it.
        If cmbCurso.SelectedIndex <= 0 Then Exit Sub

        Dim nIdCurso As Integer = cmbCurso.SelectedValue
        Dim nIdAno As Integer = cmbAno.SelectedValue

        dg.Rows.Clear()
        For Each opc In CentralCandidaturasService.DaOpcoes(nIdAno, nIdCurso)
            Dim nEscolhida = False
            If _linhaEdicao IsNot Nothing Then
                ' In edit mode a subject is ticked when its name, Item3, is among the stored
                ' desired subjects.
                If _linhaEdicao.DisciplinasDesejadas.Contains(opc.Item3) Then nEscolhida = True
            End If
            dg.Rows.Add(opc.Item3, nEscolhida)
            ' Each row keeps the full option tuple in its Tag.
            dg.LastRow.Tag = opc
        Next
    End Sub

    Private Sub btnGuardar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGuardar.Click
        Dim nErrorString As String = ""

        'Validar a selecção
        If CInt(cmbAno.SelectedValue) = 0 Then nErrorString &= "Não selecionou um ano curricular." & vbNewLine
        ' Nothing is checked before converting, so an empty or unselected combo is reported like a
        ' zero code.
        If cmbAgrupamento.SelectedValue Is Nothing OrElse CInt(cmbAgrupamento.SelectedValue) = 0 Then nErrorString &= "Não selecionou um agrupamento." & vbNewLine
        If cmbEscola.SelectedValue Is Nothing OrElse CInt(cmbEscola.SelectedValue) = 0 Then nErrorString &= "Não selecionou uma escola." & vbNewLine
        If cmbCurso.SelectedValue Is Nothing OrElse CInt(cmbCurso.SelectedValue) = 0 Then nErrorString &= "Não selecionou um curso." & vbNewLine

        If nErrorString <> "" Then
            MyMsg.W(nErrorString)
            Exit Sub
        End If

        Dim nDiciplinas As New List(Of String)
        For Each r As DataGridViewRow In dg.Rows
            ' Only ticked rows count, and their displayed subject text is collected.
            If Not CType(r.Cells(ckb.Index).Value, Boolean) Then Continue For
            nDiciplinas.Add(r.Cells(dgtDisciplinas.Index).Value.ToString())
        Next

        If _linhaEdicao IsNot Nothing Then
            _linhaEdicao.CodigoEscola = cmbEscola.SelectedValue
            _linhaEdicao.NomeEscola = cmbEscola.GetItemText(cmbEscola.SelectedItem)
            _linhaEdicao.CodigoAgrupamento = cmbAgrupamento.SelectedValue
            _linhaEdicao.AnoCurricular = cmbAno.SelectedValue
            _linhaEdicao.CodigoCurso = cmbCurso.SelectedValue
            _linhaEdicao.NomeCurso = cmbCurso.GetItemText(cmbCurso.SelectedItem)
            _linhaEdicao.DisciplinasDesejadas = nDiciplinas
            ' Closing and disposing come before the event, so its handlers run after the dialog is
            ' gone.
            Me.Close()
            Me.Dispose()
            RaiseEvent UpdateEscola(_linhaEdicao)
        Else
            Dim nNovaLinha = New CandidaturaLinha()
            nNovaLinha.CodigoEscola = cmbEscola.SelectedValue
            nNovaLinha.NomeEscola = cmbEscola.GetItemText(cmbEscola.SelectedItem)
            nNovaLinha.AnoCurricular = cmbAno.SelectedValue
            nNovaLinha.CodigoAgrupamento = cmbAgrupamento.SelectedValue
            nNovaLinha.CodigoCurso = cmbCurso.SelectedValue
            nNovaLinha.NomeCurso = cmbCurso.GetItemText(cmbCurso.SelectedItem)
            nNovaLinha.DisciplinasDesejadas = nDiciplinas
            Me.Close()
            Me.Dispose()
            RaiseEvent AdicionaEscola(nNovaLinha)
        End If
    End Sub

    Private Sub cmbAno_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Wired only through AddHandler in PreencheAnos, since it has no Handles clause.
        PreencheCurso()
    End Sub
End Class
