' Lets a user move a candidate to another course: enter a process number, search, pick a new
' course, tick subjects and a destination school, then save. The search creates a controller that
' loads the process, and saving uses that controller and then clears it, so each save needs a
' successful search first. The identification numbers passed to PopulateForm stop a save for a
' candidate already in that list.
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common
Imports InovarDTOs.Candidaturas
Imports InovarMais.WebControls
Imports InovarMais.UIExtensions
Imports InovarMais.Core
Imports InovarMais.Core.Exceptions
Imports InovarServices.DALDTOs
Imports InovarServices.GLOBAL_
Imports EnsinoBasico

Public Class JCandidaturasMudancaCurso

    Private controller As CandidaturasMudancaCursoController
    ''' <summary>
    ''' Set by PopulateForm and read with Contains when saving, so PopulateForm must run before a
    ''' save.
    ''' </summary>
    Private Property nrsID As List(Of String)

    Public Sub PopulateForm(_nrsID As List(Of String))
        PreencheEscolas()
        nrsID = _nrsID
    End Sub

    Private Sub btnProcurar_Click(sender As Object, e As EventArgs) Handles btnProcurar.Click
        Dim processo As Integer
        If String.IsNullOrWhiteSpace(txtProcesso.Text) Then
            MyMsg.W("Número de processo em falta")
            Exit Sub
        End If
        ' TryParse leaves processo at 0 when it fails, so text such as "12a" and a literal "0"
        ' both get the invalid-number warning.
        Integer.TryParse(txtProcesso.Text, processo)
        If processo = 0 Then MyMsg.W("Número de processo inválido") : Exit Sub

        controller = New CandidaturasMudancaCursoController()
        Dim r = controller.LoadProcesso(processo, SessionHelper.AnoLetivo, SharedFunctions.GetCodMunicipio, SessionHelper.Username)
        If Not r.Sucesso Then
            MyMsg.W(r.Mensagem)
            Exit Sub
        End If

        txtNome.Text = controller.Candidatura.NomeAluno
        txtNrID.Text = controller.Candidatura.NumeroDeIdentificacao
        Dim lCursos = CentralCandidaturasService.CursosPorAno(AnoEnsinoLetivo.Secundario)
        ' Drops the candidate's current course, matched on Item1, so it cannot be chosen as the
        ' new one.
        lCursos.RemoveAll(Function(x) x.Item1 = controller.CodigoInternoCurso)
        ' The placeholder gets value 0 at index 0, which the selection handler skips.
        lCursos.Insert(0, Tuple.Create(Of Integer, String)(0, "<Escolher o curso>"))
        cmbcurso.DisplayMember = "Item2"
        cmbcurso.ValueMember = "Item1"
        cmbcurso.DataSource = lCursos
    End Sub

    Private Sub cmbcurso_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbcurso.SelectedValueChanged
        ' Index 0 is the placeholder and -1 means no selection, so neither case reloads the grid.
        If cmbcurso.SelectedIndex <= 0 Then Exit Sub
        Dim idCurso = cmbcurso.SelectedValue
        dg.Rows.Clear()
        Dim opcoes = CentralCandidaturasService.DaOpcoes(AnoEnsinoLetivo.Secundario, CInt(idCurso))
        For Each op In opcoes
            ' The row shows the option's Item3 and keeps the whole tuple in Tag.
            dg.Rows.Add(op.Item3)
            dg.LastRow.Tag = op
        Next
    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        If controller Is Nothing Then
            MyMsg.W("Número de processo em falta")
            Exit Sub
        End If

        If nrsID.Contains(controller.Candidatura.NumeroDeIdentificacao) Then
            MyMsg.W("Já existe uma candidatura com este número de identificação")
            Exit Sub
        End If

        Dim idCurso = cmbcurso.SelectedValue
        Dim designacaoCurso = cmbcurso.Text
        Dim disciplinas = New List(Of String)
        For Each row As DataGridViewRow In dg.Rows
            ' Only rows whose selection cell is True add their subject text.
            If row.Cells(colSel.Index).Value = True Then disciplinas.Add(row.Cells(colDisciplina.Index).Value.ToString)
        Next

        Dim idEscolaDestino As Integer
        ' The "<Escola>" row, with key 0, or a value that fails to parse, gives 0.
        Integer.TryParse(CStr(cmbEscolas.SelectedValue), idEscolaDestino)

        Dim res = controller.AtribuirCursoEEnviar(CInt(idCurso), designacaoCurso, disciplinas, idEscolaDestino)
        If res.Sucesso Then
            Using f As New JErrosProgressBar
                f.SetTitulo("RESULTADO DO ENVIO")
                f.Erro = res.Mensagem
                f.PopulateForm()
                f.ShowDialog()
            End Using
            ' Clearing the controller makes the next save warn until another search succeeds.
            controller = Nothing
            txtNome.Text = ""
            txtProcesso.Text = ""
            dg.Rows.Clear()
            ' Returns the course list to the placeholder, so the selection handler exits without
            ' reloading the grid.
            cmbcurso.SelectedIndex = 0
        Else
            MyMsg.W(res.Mensagem)
        End If
    End Sub

    Private Sub txtProcesso_EnterKeyDown(objSender As Object, objArgs As KeyEventArgs) Handles txtProcesso.EnterKeyDown
        btnProcurar.PerformClick()
    End Sub

    Private Sub PreencheEscolas()
        Dim dt = New DataTable
        dt.SetStructure()
        dt.Rows.Add(0, "<Escola>")
        For Each e As DTOEscolasAgrup In New EscolaService().DaListaEscolaAgrupamento(SessionHelper.IdEscola)
            dt.Rows.Add(e.PK_EscolaAgrupamento, e.NomeEscola)
        Next
        dt.AcceptChanges()
        cmbEscolas.SetDataSource(dt, "Key", "Value")
    End Sub

End Class
