Imports EnsinoBasico

Public Class JMudancaDeEscolaEmMass
    Private controller As MudancaDeEscolaController
    Private actionRefresh As Action


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.


    End Sub

    Public Overloads Sub Populate(lCandidaturas As List(Of InovarSisoDal.CentralCandidaturas.CandidaturaCab), refreshAct As Action)
        controller = New MudancaDeEscolaController
        controller.SetCandidaturas(lCandidaturas)
        Me.actionRefresh = refreshAct

        PreencheListagemDeEscolas()
    End Sub

    Private Sub PreencheListagemDeEscolas()
        RemoveHandler cmbEscola.SelectedValueChanged, AddressOf cmbEscola_SelectedValueChanged

        cmbEscola.SetDataSource(controller.GetListaEscolas(True).ToDataTable, "Key", "Value")
        cmbEscolaDestino.SetDataSource(controller.GetListaEscolas(False).ToDataTable, "Key", "Value")

        cmbEscola.SelectedIndex = -1
        cmbEscolaDestino.SelectedIndex = -1

        AddHandler cmbEscola.SelectedValueChanged, AddressOf cmbEscola_SelectedValueChanged
    End Sub

    Private Sub cmbEscola_SelectedValueChanged(sender As Object, e As EventArgs)
        PreencheDG()
    End Sub

    Private Sub PreencheDG()
        DG.Clear

        For Each candidatura As MudancaDeEscolaController.CandidaturaCab In controller.GetCandidaturasDaEscola(CInt(cmbEscola.SelectedValue)).OrderBy(Function(x) x.Nome)
            DG.Rows.Add(False, candidatura.NumIdent, candidatura.Nome, candidatura.Preferencia)
            DG.LastRow.Tag = candidatura
        Next
    End Sub

    Private Sub btGuardar_Click(sender As Object, e As EventArgs) Handles btGuardar.Click
        If cmbEscolaDestino.SelectedValue Is Nothing OrElse CInt(cmbEscolaDestino.SelectedValue) = 0 Then
            MyMsg.W("Não selecionou uma escola destino.")
        Else
            MyMsg.YN("Tem a certeza que deseja mudar a escola das candidaturas selecionadas?", AddressOf AlterarEscolas)
        End If
    End Sub

    Private Sub AlterarEscolas()
        Dim lCandidaturas As New List(Of MudancaDeEscolaController.CandidaturaCab)

        For Each linha As DataGridViewRow In DG.Rows
            If Not CBool(linha.Cells.Item(ckbSelecionado.Index).Value) Then Continue For
            lCandidaturas.Add(CType(linha.Tag, MudancaDeEscolaController.CandidaturaCab))
        Next

        controller.SetEscolaNova(lCandidaturas, CInt(cmbEscolaDestino.SelectedValue))

        actionRefresh.Invoke

        Me.Close()
        Me.Dispose()

        MyMsg.W("Alterações enviadas com sucesso.")
    End Sub

    Private Sub ckbAll_CheckedChanged(sender As Object, e As EventArgs) Handles ckbAll.CheckedChanged
        DG.CheckUncheckAll(ckbSelecionado, ckbAll.Checked, True)
    End Sub
End Class
