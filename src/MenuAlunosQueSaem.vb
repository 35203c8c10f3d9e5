' A user control lists the students leaving in a chosen year in the grid DG, with word filtering,
' Excel export and a candidature form opened on double-click. Populate must run first, because it
' creates the controller that every later reload uses. lAlunos keeps the full loaded list, so
' filtering and clearing rebuild the grid from memory without a new query. Each grid row's Tag
' holds its student object, which the double-click handler reads back.
Imports Gizmox.WebGUI.Forms
Imports InovarServices
Imports InovarSisoDal.CentralCandidaturas
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions

Public Class MenuAlunosQueSaem : Inherits InovarMais.Core.Web.UserControlBase

    Private controller As AlunosQueSaemController
    Private _idAno As Integer
    Private centralPermiteEdicao As Boolean
    ''' <summary>
    ''' Full list from the last load; filter results never replace it, so clearing restores every
    ''' student.
    ''' </summary>
    Private lAlunos As List(Of AlunosQueSaemController.AlunoQueSai)

    Public Sub Populate(ByVal idAno As Integer)

        _idAno = idAno
        controller = New AlunosQueSaemController
        centralPermiteEdicao = SharedFunctions.CentralPermiteEdicao(idAno)

        CarregaEPreenche()

    End Sub

    Public Sub Clear()
        DG.Clear()
    End Sub


    Private Sub CarregaEPreenche()
        lAlunos = controller.GetAlunosQueSaem(_idAno)
        PreencheDG(lAlunos)

    End Sub

    Private Sub PreencheDG(lista As List(Of AlunosQueSaemController.AlunoQueSai))
        DG.Clear()
        ' Rows are ordered by name whatever order the controller returns, and the count label
        ' counts only the rows shown, so it reflects the current filter.
        For Each aluno As AlunosQueSaemController.AlunoQueSai In lista.OrderBy(Function(x) x.nome)
            DG.Rows.Add(aluno.nome, aluno.processo, aluno.nif, aluno.escola.ReduzNomeEscolaMunicipio(SharedFunctions.GetNomeMunicipio), aluno.turma)
            DG.LastRow.Tag = aluno
        Next
        lblNRegistos.Text = "N.º de alunos: " & DG.Rows.Count
    End Sub

    ''' <summary>
    ''' A year change reloads the full list, replacing any filtered view, and shows the last import
    ''' date.
    ''' </summary>
    Public Sub CmbAno_SelectedValueChanged(ByVal idAno As Integer)
        _idAno = idAno
        centralPermiteEdicao = SharedFunctions.CentralPermiteEdicao(idAno)
        lblAviso.Text = New CandidaturasController().getLastImportDate(idAno)
        CarregaEPreenche()
    End Sub

    ''' <summary>
    ''' Builds search tokens by upper-casing each field and splitting on spaces; name, NIF, school
    ''' and class also lose their accents, e.g. name "João Silva" gives "JOAO" and "SILVA".
    ''' </summary>
    Private Function GetValuesFromCandidaturaCab(ByVal cand As AlunosQueSaemController.AlunoQueSai) As List(Of String)
        Dim ret As New List(Of String)
        If cand.nome IsNot Nothing Then ret.AddRange(cand.nome.StripAccents().ToUpper.Split(CChar(" ")))
        If cand.processo.ToString IsNot Nothing Then ret.AddRange(cand.processo.ToString.ToUpper.Split(CChar(" ")))
        If cand.nif IsNot Nothing Then ret.AddRange(cand.nif.StripAccents().ToUpper.Split(CChar(" ")))
        If cand.escola IsNot Nothing Then ret.AddRange(cand.escola.StripAccents().ToUpper.Split(CChar(" ")))
        If cand.turma IsNot Nothing Then ret.AddRange(cand.turma.StripAccents().ToUpper.Split(CChar(" ")))
        ' An empty ID number is left out so it never becomes a searchable token.
        If cand.cabecalhoCentral IsNot Nothing AndAlso Not String.IsNullOrEmpty(cand.cabecalhoCentral.NumeroDeIdentificacao) Then ret.AddRange(cand.cabecalhoCentral.NumeroDeIdentificacao.ToUpper.Split(CChar(" ")))
        Return ret
    End Function

    Public Sub btnFiltro_Click(ByVal txtFiltro As String)

        If txtFiltro.Trim = "" Then
            PreencheDG(lAlunos)
            Exit Sub
        End If

        Dim lFiltros As List(Of String) = txtFiltro.ToUpper.Split(CChar(" ")).ToList
        ' Repeated spaces in the filter text leave empty entries, which would otherwise be
        ' compared as tokens.
        lFiltros.RemoveAll(Function(x) x.Trim = "")
        Dim lRet As New List(Of AlunosQueSaemController.AlunoQueSai)

        For Each x In lAlunos
            Dim values = GetValuesFromCandidaturaCab(x)
            ' A student matches when any one filter word equals any whole token, so "SILVA 5A"
            ' keeps both Silvas and anyone in class 5A.
            If values.Intersect(lFiltros).Any Then
                lRet.Add(x)
            End If
        Next
        PreencheDG(lRet)
    End Sub

    Public Sub btnLimpar_Click()
        PreencheDG(lAlunos)
    End Sub

    Private Sub btExcel_Click(sender As Object, e As EventArgs) Handles btExcel.Click
        If DG.Rows.Count = 0 Then Exit Sub       'bug Gizmox

        ' Exports the grid as currently shown, so a filtered view exports only its filtered rows.
        Dim excelBytes = EnsinoBasico.UiExtensions.ExportToNewByteArrayExcel(DG.ToDataTableByHeaderText(True, Nothing), False)
        Me.SendFile(excelBytes, "AlunosQueSaem.xls", DownloadContentType.Excel)
    End Sub


    Private Sub DG_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.SkipCellClick(e) Then Exit Sub

        Dim aluno = DirectCast(DG.CurrentRow.Tag, AlunosQueSaemController.AlunoQueSai)
        Dim idCabecalho = aluno.cabecalhoCentral.Id

        Dim controllerCand As New CandidaturasController
        Dim cabecalhoAlterado = controllerCand.getCandidaturaByID(idCabecalho)
        ' The record is fetched again by id; a different id is treated as a communication failure
        ' and the form is not opened.
        If cabecalhoAlterado.Id <> idCabecalho Then
            EnsinoBasico.MyMsg.W("Ocorreu um erro a comunicar com a central municipal de candidaturas")
            Exit Sub
        End If
        Using frm = New JMunicipiosFichaDeCandidatura
            frm.candidatura = cabecalhoAlterado
            frm.CentralPermiteEdicao = centralPermiteEdicao
            frm.ShowDialog()
            frm.SetReadOnly()
        End Using

    End Sub

End Class
