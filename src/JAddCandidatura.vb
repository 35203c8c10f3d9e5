' Collects a manual application for one student: student and guardian details, the previous
' curricular year and an ordered list of school preferences, then sends it to the central
' applications service. Populate must run first, since it creates lEscolas, fills the combos and
' arms the unsaved-data warning. The lines live in lEscolas, and each grid row's Tag holds its
' line. PreencheEscolas redraws the grid from the list sorted by OrdemPreferencia, while
' RebuildOrdem renumbers the list from the grid's row order. New and edited lines come back from
' JAdicionarEscolaCandidatura through its AdicionaEscola and UpdateEscola events.
Imports InovarSisoDal
Imports InovarSisoDal.CentralCandidaturas
Imports InovarMais.Core.Web
Imports InovarServices

Public Class JAddCandidatura
    Inherits FormBase
    ''' <summary>
    ''' Populate replaces Nothing with an empty CandidaturaCab, but Save does not read this
    ''' property; it builds a new object from the controls.
    ''' </summary>
    Public Property candidatura As CandidaturaCab
    ''' <summary>
    ''' Its IsInEditMode flag is what FormClosing checks before letting the form close.
    ''' </summary>
    Private dirtyWarning As New EnsinoBasico.WarningOnDirty

    Public Event AtualizaCandidaturas()

    ''' <summary>
    ''' The preference lines to submit; RebuildOrdem replaces this list with a new one.
    ''' </summary>
    Private lEscolas As List(Of CandidaturaLinha)
    Private Utilizador As String
    ''' <summary>
    ''' Preselects cmbAno and seeds the dialog that adds a school.
    ''' </summary>
    Private myIdAno As Integer

    ''' <summary>
    ''' Warnings are switched off while the combos are filled, so loading them does not count as an
    ''' edit; the flag is then reset and warnings re-enabled. The title suffix adds one to the
    ''' number before concatenating, so if the call returns 24 the title gets " PARA 24/25". Because
    ''' &amp;= appends, a second call adds the suffix again.
    ''' </summary>
    Public Sub Populate(ByVal idAno As Integer)
        Utilizador = SessionHelper.Username
        myIdAno = idAno
        Me.Text &= " PARA " & SharedFunctions.GetAnoLetivoCentral() & "/" & SharedFunctions.GetAnoLetivoCentral() + 1
        dirtyWarning.SetControlsToHandlerWhenDirty(Me)
        dirtyWarning.SetWarningCostumeTemplate("AlertGravarGrande")
        dirtyWarning.SetWarningsToEnableTo(False)
        dirtyWarning.SetOriginalWarningControlTemplate()

        If candidatura Is Nothing Then
            candidatura = New CandidaturaCab
        End If

        lEscolas = New List(Of CandidaturaLinha)

        preencheTipoIdent(cmbDocIdenEE)

        PreencheAnos()

        dirtyWarning.IsInEditMode = False
        dirtyWarning.SetWarningsToEnableTo(True)

    End Sub


    Public Sub PreencheAnos()
        ' Item1 of each tuple is the value and Item2 the text; SelectedValue is set after
        ' DataSource so the matching item already exists.
        Dim lAnosC As List(Of System.Tuple(Of Integer, String)) = CentralCandidaturasService.AnosCurriculares()
        cmbAno.ValueMember = "Item1"
        cmbAno.DisplayMember = "Item2"
        cmbAno.DataSource = lAnosC
        cmbAno.SelectedValue = myIdAno

    End Sub
    ''' <summary>
    ''' Save treats a selected value of 0 as no document type chosen.
    ''' </summary>
    Private Sub preencheTipoIdent(ByVal combo As Gizmox.WebGUI.Forms.ComboBox)

        Dim serviceGlobal As New InovarServices.GLOBAL_.UtilService
        combo.DataSource = serviceGlobal.DaTipoIdentificacao(False)
        combo.ValueMember = "PKTipoIdent"
        combo.DisplayMember = "TipoIdent"

    End Sub

    Private Sub dgEscolas_CellClick(sender As Object, e As Gizmox.WebGUI.Forms.DataGridViewCellEventArgs) Handles dgEscolas.CellClick
        ' Header clicks (row -1) and rows without a CandidaturaLinha in Tag ignore clicks.
        If e.RowIndex < 0 Then Exit Sub
        Dim myLinha As CandidaturaLinha = dgEscolas.Rows(e.RowIndex).Tag
        If myLinha Is Nothing Then Exit Sub

        ' The dialog edits this line, and Atualiza receives the result through UpdateEscola.
        If e.ColumnIndex = dgtEditar.Index Then

            Dim f = New JAdicionarEscolaCandidatura()
            f.PopulateForm(myLinha)
            AddHandler f.UpdateEscola, AddressOf Atualiza
            f.ShowDialog()

        End If

        If e.ColumnIndex = dgtApagar.Index Then
            ' Removing a line renumbers the rest. For example, deleting 2 from 1, 2, 3 leaves 1, 2.
            lEscolas.Remove(myLinha)
            dgEscolas.Rows.Remove(dgEscolas.Rows(e.RowIndex))
            RebuildOrdem()
            Exit Sub
        End If

        If e.ColumnIndex = dgtUp.Index Then
            ' On the first row the target index clamps to 0, so the row stays put; otherwise, for
            ' example, row 2 moves to 1 and RebuildOrdem renumbers everyone to match.
            dgEscolas.MoveRow(e.RowIndex, If((e.RowIndex - 1) < 0, 0, (e.RowIndex - 1)))
            dgEscolas.Update()
            RebuildOrdem()
            Exit Sub
        End If

        If e.ColumnIndex = dgtDown.Index Then
            ' On the last row the target is the row itself, so nothing moves.
            dgEscolas.MoveRow(e.RowIndex, If((e.RowIndex + 1) > dgEscolas.Rows.Count - 1, e.RowIndex, (e.RowIndex + 1)))
            dgEscolas.Update()
            RebuildOrdem()
            Exit Sub
        End If
    End Sub

    Private Sub RebuildOrdem()
        Dim o As Integer
        Dim l As New List(Of CandidaturaLinha)

        o = 1
        For Each r As Gizmox.WebGUI.Forms.DataGridViewRow In dgEscolas.Rows
            Dim myLinha As CandidaturaLinha = r.Tag
            myLinha.OrdemPreferencia = o
            l.Add(myLinha)
            o += 1
        Next

        lEscolas = l
        PreencheEscolas()
    End Sub

    ''' <summary>
    ''' The edited line replaces whatever line has the same OrdemPreferencia, which relies on
    ''' numbers being unique, as AtualizaDados and RebuildOrdem keep them.
    ''' </summary>
    Private Sub Atualiza(ByVal linha As CandidaturaLinha)
        ' nova linha 

        lEscolas.RemoveAll(Function(x) x.OrdemPreferencia = linha.OrdemPreferencia)


        lEscolas.Add(linha)

        'ordena e 
        PreencheEscolas()
    End Sub

    Private Sub AtualizaDados(ByVal linha As CandidaturaLinha)

        ' The grid is not watched, so a new line marks the form as unsaved here.
        dirtyWarning.IsInEditMode = True

        ' A new line goes to the end: with numbers 1, 2, 3 it gets 4, and with an empty list it
        ' keeps 1.
        linha.OrdemPreferencia = 1

        If lEscolas.Any Then
            linha.OrdemPreferencia = lEscolas.Max(Function(x) x.OrdemPreferencia) + 1
        End If

        lEscolas.Add(linha)

        'ordena e 
        PreencheEscolas()

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch, sorted by preference, and stores each line in its row's Tag
    ''' so clicks and RebuildOrdem can map rows back to lines.
    ''' </summary>
    Private Sub PreencheEscolas()
        EnsinoBasico.UiExtensions.SetBtEditTemplate(dgtEditar)
        EnsinoBasico.UiExtensions.SetBtDeleteTemplate(dgtApagar, False)

        EnsinoBasico.UiExtensions.SetBtUpTemplate(dgtUp)
        EnsinoBasico.UiExtensions.SetBtDownTemplate(dgtDown)

        dgEscolas.Clear()
        For Each l In lEscolas.OrderBy(Function(x) x.OrdemPreferencia)
            dgEscolas.Rows.Add(l.OrdemPreferencia, l.NomeEscola, l.NomeCurso, l.Disciplinas)

            dgEscolas.LastRow.Tag = l
        Next
    End Sub

    ''' <summary>
    ''' The first close attempt is cancelled and the user is asked; on Yes, Fecha clears the flag
    ''' and closes again, and this time the check lets it through.
    ''' </summary>
    Private Sub JAddCandidatura_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If dirtyWarning.IsInEditMode Then
            EnsinoBasico.MyMsg.YN("Os dados não foram guardados." & vbNewLine & "Deseja sair sem gravar?", AddressOf Fecha, Nothing)
            e.Cancel = True
        End If
    End Sub

    Private Sub Fecha()
        dirtyWarning.IsInEditMode = False
        Me.Close()
    End Sub


    ''' <summary>
    ''' When the student and guardian share a postal code, the guardian's residence locality is
    ''' copied from the student's.
    ''' </summary>
    Private Sub txtLocalidadeAluno_Leave(sender As Object, e As EventArgs) Handles txtLocalidadeAluno.Leave
        If txtCodPostalAluno.Text = txtCodPostalResidenciaEE.Text Then
            txtLocalidadeResidenciaEE.Text = txtLocalidadeAluno.Text
        End If
    End Sub

    ''' <summary>
    ''' Save runs only if the user confirms, because a saved application can no longer be edited.
    ''' </summary>
    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        EnsinoBasico.MyMsg.YN("Depois de guardada, não será possivel adicionar opções ou editar esta candidatura." & vbNewLine & "Deseja, ainda assim, guardar?", AddressOf Save)

    End Sub

    Private Sub Save()

        Dim msgErro As String = ""

        ' Empty, non-numeric or zero text skips the NIF check, so only a non-zero numeric value is
        ' validated.
        If IsNumeric(txtDocIndAluno.Text) AndAlso CInt(txtDocIndAluno.Text) <> 0 AndAlso Not InovarServices.GLOBAL_.UtilService.ValidaNIF(CInt(txtDocIndAluno.Text)) Then
            msgErro &= "NIF inválido." & vbNewLine
        End If

        If String.IsNullOrEmpty(txtNomeAluno.Text.Trim) Then
            msgErro &= "Nome do aluno inválido." & vbNewLine
        End If

        If String.IsNullOrEmpty(txtMoradaAluno.Text.Trim) Then
            msgErro &= "Morada do aluno inválida." & vbNewLine
        End If

        If String.IsNullOrEmpty(txtCodPostalAluno.Text.Trim) Then
            msgErro &= "Código postal do aluno inválido." & vbNewLine
        End If

        If String.IsNullOrEmpty(txtLocalidadeAluno.Text) Then
            msgErro &= "Localidade do aluno inválida." & vbNewLine
        End If

        If Not IsDate(txtDtnNascimento.Text) Then
            msgErro &= "Data de nascimento do aluno inválida." & vbNewLine
        End If


        If CInt(cmbDocIdenEE.SelectedValue) = 0 Then
            msgErro &= "Tipo do doc. identificação do enc. educação inválido." & vbNewLine
        End If


        If String.IsNullOrEmpty(txtDocIndEE.Text.Trim) Then
            msgErro &= "Numero de identificação do enc. educação inválido." & vbNewLine
        End If

        If String.IsNullOrEmpty(txtNomeEE.Text.Trim) Then
            msgErro &= "Nome do enc. educação inválido." & vbNewLine
        End If

        If Not lEscolas.Any Then
            msgErro &= "Tem que adicionar pelo menos uma escola." & vbNewLine
        End If

        If CInt(cmbAno.SelectedValue) = 0 Then
            msgErro &= "Não selecionou o ano em que esteve inscrito." & vbNewLine
        End If


        ' All problems are collected first and shown together in one message.
        If msgErro <> "" Then
            EnsinoBasico.MyMsg.W(msgErro)
            Exit Sub
        End If

        Dim myCandidatura As New CandidaturaCab
        myCandidatura.NumeroDeIdentificacao = txtDocIndAluno.Text.Trim
        myCandidatura.NomeAluno = txtNomeAluno.Text.Trim
        myCandidatura.MoaradaAluno = txtMoradaAluno.Text.Trim
        myCandidatura.CodigoPostalAluno = txtCodPostalAluno.Text.Trim
        myCandidatura.LocalidadeAluno = txtLocalidadeAluno.Text
        ' CDate only runs after IsDate accepted the text above.
        myCandidatura.DataNascimento = CDate(txtDtnNascimento.Text)
        myCandidatura.AnoLetivo = SharedFunctions.GetAnoLetivoCentral()
        myCandidatura.TipoDocIDEncEduc = CInt(cmbDocIdenEE.SelectedValue)
        myCandidatura.DocumentoIDEncEduc = txtDocIndEE.Text.Trim
        myCandidatura.NomeEncEduc = txtNomeEE.Text.Trim
        myCandidatura.MoaradaResidenciaEncEduc = txtMoradaResidenciaEE.Text.Trim
        myCandidatura.CodigoPostalResidenciaEncEduc = txtCodPostalResidenciaEE.Text.Trim
        myCandidatura.LocalidadeResidenciaEncEduc = txtLocalidadeResidenciaEE.Text.Trim


        myCandidatura.MoaradaTrabalhoEncEduc = txtMoradaEmpregoEE.Text.Trim
        myCandidatura.CodigoPostalTrabalhoEncEduc = txtCodPostalEmpregoEE.Text.Trim
        myCandidatura.LocalidadeTrabalhoEncEduc = txtLocalidadeEmpregoEE.Text.Trim

        myCandidatura.CandidaturaManual = True

        myCandidatura.CodAnoAnterior = CInt(cmbAno.SelectedValue)
        ' The agrupamento code fills both the previous-year agrupamento and school fields.
        myCandidatura.CodigoAgrupamentoAnoAnterior = SharedFunctions.GetCodAgrupamento
        myCandidatura.CodigoEscolaAnoAnterior = SharedFunctions.GetCodAgrupamento

        myCandidatura.LinhasCandidatura = lEscolas
        ' One application is sent as a one-element list; each value in the returned dictionary is
        ' a message from the central service.
        Dim resultado = CentralCandidaturasService.EnviaCandidaturasV2(SharedFunctions.GetCodMunicipio(), SharedFunctions.GetCodAgrupamento(), {myCandidatura}.ToList(), SharedFunctions.GetAnoLetivoCentral(), SessionHelper.Username, Nothing)
        ' A refusal keeps the form open with the central's answer.
        If resultado.Values.Any(Function(x) Not x.ToLower.Contains("sucesso") AndAlso Not x.ToLower.Contains("gravadas")) Then
            EnsinoBasico.MyMsg.W(String.Join(vbNewLine, resultado.Values))
            Exit Sub
        End If
        ' Saved: cleared so that closing does not ask about unsaved data.
        dirtyWarning.IsInEditMode = False
        Me.Close()
        Me.Dispose()
        ' Raised after closing so that the listener can refresh its applications.
        RaiseEvent AtualizaCandidaturas()

    End Sub

    ''' <summary>
    ''' A fresh dialog is seeded with the year, and its AdicionaEscola event sends each new line to
    ''' AtualizaDados.
    ''' </summary>
    Private Sub btNovo_Click(sender As Object, e As EventArgs) Handles btNovo.Click
        Dim f = New JAdicionarEscolaCandidatura()
        f.PopulateForm(myIdAno)
        AddHandler f.AdicionaEscola, AddressOf AtualizaDados
        f.ShowDialog()
    End Sub

End Class
