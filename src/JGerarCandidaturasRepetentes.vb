' Builds a window for choosing students who were held back in the previous school year and sending
' applications for them to the central applications service. Populate must run first. It stores
' the year and the menu callback, and it collects the IDs of students who already have an
' application or a leaving record so that PreencheDG can hide them. PreencheDG rebuilds the grid
' from the service, applies the year rule and the text filter, and keeps each CandidaturaCab in
' its row Tag. After confirmation, CriaCandidaturas sends the checked rows' records, closes the
' window and shows a summary built by TrataResultadoExportacao.
Imports System.Text
Imports InovarSisoDal.CentralCandidaturas
Imports InovarAlunos.Commons
Imports InovarAlunos.Network
Imports InovarAlunos.Serialization
Imports Gizmox.WebGUI.Forms
Imports System.threading
Imports InovarAlunos.Reporting
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing
Imports InovarMais.Core

Public Class JGerarCandidaturasRepetentes


    ''' <summary>
    ''' Placeholder text for the filter box. PreencheDG treats a box holding exactly this text as
    ''' having no filter.
    ''' </summary>
    Private Const marcaAguaPesquisa As String = "Procurar por nome, processo ou NIF (se vários itens, separar por espaço)"
    Private idAno As Int32
    ''' <summary>
    ''' Normalised IDs of students to hide from the grid. The list is filled once in Populate and
    ''' read on every refresh.
    ''' </summary>
    Private lIDsComCandidatura As List(Of String)
    ''' <summary>
    ''' Called after sending so the caller can refresh its menu.
    ''' </summary>
    Private _refreshMenu As Action


    Public Sub Populate(pkAno As Int32, refreshMenu As Action)
        Me.idAno = pkAno
        _refreshMenu = refreshMenu
        Dim ctrlCand As New CandidaturasController()
        'tenta obter os ids das candidaturas existentes
        Dim lCandidaturas = ctrlCand.getCandidaturas(Me.idAno)
        ' Applications excluded from the ranking do not count, so those students can still be
        ' offered here.
        lCandidaturas.RemoveAll(Function(x) x.ExcluidaDaSeriacao)

        Dim AlunosQueSaemCtrl = New AlunosQueSaemController()
        Dim ListaAlunosQueSaem = AlunosQueSaemCtrl.GetAlunosQueSaem(Me.idAno)


        lIDsComCandidatura = (From x In lCandidaturas Select AlunosQueContinuamController.GetId(x.NumeroDeIdentificacao)).Distinct().ToList()
        ' Leaving records without a central header are skipped. Duplicates between the two lists
        ' do no harm, because the list is only used with Contains.
        lIDsComCandidatura.AddRange((From x In ListaAlunosQueSaem Where x.cabecalhoCentral IsNot Nothing Select AlunosQueContinuamController.GetId(x.cabecalhoCentral.NumeroDeIdentificacao)).Distinct().ToList())

        PreencheDG()

        ShowMsg()
    End Sub

    Private Sub ShowMsg()
        EnsinoBasico.MyMsg.W("ATENÇÃO!" + environment.NewLine + "Apenas alunos com averbamento preenchido serão apresentados nesta janela. Garanta que os averbamentos estão devidamente calculados antes de gerar a candidatura.")
    End Sub

    Private Sub PreencheDG()
        DG.Clear()
        ' Queries the year before the current central school year, sorted by name. The grid is
        ' cleared first, so repeated filtering never duplicates rows.
        For Each aluno In CentralCandidaturasService.DaCandidaturasAlunosReprovados(SharedFunctions.GetAnoLetivoCentral() - 1, SharedFunctions.GetCodAgrupamento(), Me.idAno).OrderBy(Function(x) x.NomeAluno)

            ' Both sides go through GetId, so the same person is matched even when the stored ID
            ' text differs in form.
            If lIDsComCandidatura.Contains(AlunosQueContinuamController.GetId(aluno.NumeroDeIdentificacao)) Then
                Continue For
            End If

            'em princípio só apresenta alunos da turma de 3º e 4º quando o aluno é repdentente. Com indicação do ano da candidatura.
            Dim iAnoCurricular As Integer = aluno.LinhasCandidatura.FirstOrDefault().AnoCurricular

            ' Curricular years up to 4 are always kept, and years above 4 only for repeaters. For
            ' example, a year-3 non-repeater is shown, while a year-6 non-repeater is skipped.
            If iAnoCurricular > 4 AndAlso aluno.Repetente = False Then
                Continue For
            End If

            Dim strAnoCandidatura As String = ""
            ' A year of zero or below, or one missing from AnosCurriculares, leaves the label
            ' empty.
            If iAnoCurricular > 0 Then
                Dim anoC = CentralCandidaturasService.AnosCurriculares().FirstOrDefault(Function(x) x.Item1 = iAnoCurricular)
                If anoC IsNot Nothing Then
                    strAnoCandidatura = anoC.Item2
                End If
            End If

            If Not String.IsNullOrEmpty(txtFiltro.Text) AndAlso txtFiltro.Text.Trim() <> marcaAguaPesquisa Then
                ' Tokens are uppercased, accent-stripped and space-split; a row stays if any token
                ' equals a whole word of the name, the ID number or the year label, or the file number, so
                ' "SILVA 123" keeps every Silva plus file 123.
                Dim filtroValues = Extensions.StringExt.StripAccents(txtFiltro.Text.ToUpper()).Split(" "c).ToList()
                ' Consecutive spaces leave empty tokens after Split, and these are removed here.
                filtroValues.RemoveAll(Function(x) x.Trim() = "")
                Dim campos = New List(Of String)()

                'filtragem tem que ser feita por quatro colunas - nome+apelido, processo, NIF e ano da candidatura
                campos.AddRange(Extensions.StringExt.StripAccents(aluno.NomeAluno).ToUpper().Split(" "c))
                campos.Add(aluno.Processo.ToString())
                campos.AddRange(aluno.NumeroDeIdentificacao.ToUpper().Split(" "c))
                campos.AddRange(Extensions.StringExt.StripAccents(strAnoCandidatura).ToUpper().Split(" "c))
                ' Intersect compares whole words exactly, so "SIL" does not match "SILVA".
                If Not campos.Intersect(filtroValues).Any() Then
                    Continue For
                End If
            End If

            Dim repetenteNA As String = "NA"
            ' The repeater column is only filled from year 5 up. For example, a year-4 repeater
            ' still shows "NA".
            If iAnoCurricular >= 5 Then
                repetenteNA = If(aluno.Repetente, "Sim", "Não")
            End If

            DG.Rows.Add(aluno.NomeAluno, aluno.Processo, aluno.NumeroDeIdentificacao, repetenteNA, strAnoCandidatura)
            ' The row keeps its source record so that CriaCandidaturas can send it without a
            ' lookup.
            DG.LastRow().Tag = aluno
        Next
    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        ' CriaCandidaturas runs only if the user answers yes.
        EnsinoBasico.MyMsg.YN("Confirma a criação das candidaturas?", AddressOf CriaCandidaturas)
    End Sub

    Private Sub CriaCandidaturas()
        ' GUARDAR CANDIDATURAS ENVIADAS
        Dim lAlunos = New List(Of CandidaturaCab)()
        For Each row As DataGridViewRow In DG.Rows
            ' An untouched checkbox cell holds Nothing, which CBool turns into False, so such rows
            ' are not sent.
            If CBool(row.Cells(ckbSelect.Index).Value) Then
                lAlunos.Add(DirectCast(row.Tag, CandidaturaCab))
            End If
        Next

        Dim resultadoExportacao = CentralCandidaturasService.EnviaCandidaturasV2(SharedFunctions.GetCodMunicipio(), SharedFunctions.GetCodAgrupamento(), lAlunos, SharedFunctions.GetAnoLetivoCentral(), SessionHelper.Username, Nothing)
        ' The send finishes before the window is closed and disposed. The menu is refreshed next,
        ' and the summary is shown last.
        Me.Close()
        Me.Dispose()
        _refreshMenu.Invoke()
        EnsinoBasico.MyMsg.W(TrataResultadoExportacao(resultadoExportacao))
    End Sub

    Private Function TrataResultadoExportacao(resultadoExportacao As Dictionary(Of String, System.String)) As String
        If resultadoExportacao.Count = 0 Then
            Return "Não existem candidaturas a enviar."
        End If

        Dim err As String = ""
        Dim sucessoCount As Integer = 0
        For Each item In resultadoExportacao
            ' A result counts as a success if its text contains "sucesso" or "gravadas" in any
            ' case. For example, "Gravadas 1", "Erro X" and "SUCESSO" give a count of 2 and one
            ' error line.
            If item.Value.Trim.ToLower.Contains("sucesso") OrElse item.Value.Trim.ToLower.Contains("gravadas") Then
                sucessoCount += 1
            Else
                err += item.Key + " - " + item.Value + vbCrLf
            End If
        Next

        Dim returnValue As String = "Candidaturas enviadas com sucesso : " & sucessoCount
        Dim sbErr As New StringBuilder
        ' The separator block is added only when at least one send failed.
        If Not err = "" Then
            sbErr.AppendLine("")
            sbErr.AppendLine("")
            sbErr.AppendLine("##############################")
            sbErr.AppendLine("")
            sbErr.AppendLine("")
            sbErr.AppendLine("")
            sbErr.AppendLine("")
            sbErr.AppendLine(err)


            returnValue = returnValue + sbErr.ToString
        End If

        Return returnValue
    End Function

    Private Sub btnFiltro_Click(sender As Object, e As EventArgs) Handles btnFiltro.Click, txtFiltro.EnterKeyDown
        PreencheDG()
    End Sub

    Private Sub btnLimpar_Click(sender As Object, e As EventArgs) Handles btnLimpar.Click
        ' Setting the placeholder makes PreencheDG skip filtering, so every eligible student
        ' returns.
        txtFiltro.Text = marcaAguaPesquisa
        PreencheDG()
    End Sub

    Private Sub ckbAll_CheckedChanged(sender As Object, e As EventArgs) Handles ckbAll.CheckedChanged
        ' The grid is hidden during the bulk change so it is not redrawn for each row.
        DG.Visible = False
        For Each row As DataGridViewRow In DG.Rows
            row.Cells(ckbSelect.Index).Value = ckbAll.Checked
        Next
        DG.Visible = True

        ' The averbamento warning is shown again when selecting all, since that picks every listed
        ' student.
        If ckbAll.Checked Then
            ShowMsg()
        End If
    End Sub

End Class
