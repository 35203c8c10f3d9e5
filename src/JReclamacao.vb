' Shows the complaints held by a ReclamacaoController in a grid, one row per complaint, with each
' row tagged with its complaint object. PopulateForm sets the controller, either a new one or a
' supplied one, and must run before PopulateGrid, which reads from it. Clicking an action cell
' accepts or rejects the complaint, or opens its candidature in a modal dialog, and then the grid
' is rebuilt.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Imports InovarMais.Core
Imports InovarMais.Core.Extensions

Public Class JReclamacao
    Inherits FormBase

#Region "PROPRIEDADES"

    Private _reclamacoesCtrl As ReclamacaoController
    Public Property reclamacoesCtrl() As ReclamacaoController
        Get
            Return _reclamacoesCtrl
        End Get
        Set(ByVal value As ReclamacaoController)
            _reclamacoesCtrl = value
        End Set
    End Property

#End Region


#Region "Métodos"

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Public Sub PopulateForm()
        reclamacoesCtrl = New ReclamacaoController
        PopulateGrid()
    End Sub

    Public Sub PopulateForm(ByVal _ctrl As ReclamacaoController)
        reclamacoesCtrl = _ctrl
        PopulateGrid()
    End Sub

    Public Sub PopulateGrid()

        dg.Rows.Clear()
        Dim _reclamacao As Reclamacao, _localReclama As String
        For Each _reclamacao In Me.reclamacoesCtrl.Reclamacoes
            ' The grouping and school names are joined with a line break so that both show in one
            ' cell.
            _localReclama = _reclamacao.NomeAgrupamentoReclama & vbNewLine & _reclamacao.NomeEscolaReclama
            dg.Rows.Add(New Object() {Dates.To_ddmmyyyy_ZeroPadded(_reclamacao.DataReclamacao), _reclamacao.Nome, _reclamacao.MoradaReclamada, _localReclama, "Aceitar", "Contestar", "Visualizar"})
            ' The tag lets the click handler get the complaint back from its row.
            dg.LastRow.Tag = _reclamacao
        Next

    End Sub

#End Region

#Region "Eventos"

    Private Sub dg_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dg.CellClick
        ' Header clicks give a negative row index and are ignored.
        If e.RowIndex < 0 Then Exit Sub
        Dim _reclamacao As Reclamacao = dg.Rows.Item(e.RowIndex).Tag
        If _reclamacao Is Nothing Then Exit Sub
        If e.ColumnIndex = colAceitar.Index Then
            Me.reclamacoesCtrl.AceitaReclamacao(_reclamacao)
        ElseIf e.ColumnIndex = colManter.Index Then
            Me.reclamacoesCtrl.NaoAceitaReclamacao(_reclamacao)
        ElseIf e.ColumnIndex = colConsultar.Index Then
            Dim _ctrl As New CandidaturasController
            Dim _frm As New JMunicipiosFichaDeCandidatura
            _frm.candidatura = _ctrl.getCandidaturaByID(_reclamacao.IDCandidatura)
            _frm.ShowDialog()
            _ctrl.TryDispose()
        End If

        ' Runs after any click on a row that holds a complaint, even in columns with no action, so
        ' the grid shows the controller's current list.
        PopulateGrid()

    End Sub



#End Region

End Class
