' Lets the user pick a school and course from the offers for a curricular year, tick candidacies
' and send them to the comparator service, showing the returned lines in JComparadorCandidaturas.
' Populate must run first: it stores the year, creates the controller and caches the offers that
' the school handler reads. Choosing a school rebuilds the course list from that cache, and
' choosing a course reloads the grid. The send button checks PodeContinuar, then posts the ticked
' rows as JSON.
Imports InovarSisoDal.CentralMatriculas
Imports InovarSisoDal.CentralCandidaturas
Imports ServiceStack.Text
Imports Gizmox.WebGUI.Forms

Public Class JSeleccaoDeCandidaturasComparacao


    ''' <summary>
    ''' Replaced on each course choice; each grid row's Tag holds its item.
    ''' </summary>
    Private lCandidaturas As New List(Of CandidaturaLinha)
    ''' <summary>
    ''' Filled by PreencheCombos; cmbEscolas_SelectedValueChanged looks up courses here.
    ''' </summary>
    Private ofertas As List(Of OfertasCentral)
    Private candidaturas As CandidaturasController
    Private _idAno As Integer

    Private Sub JSeleccaoDeCandidaturasComparacao_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        colPrioridade.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        colNIF.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
    End Sub

    Sub Populate(idAno As Integer)
        ' vai preencher o formulario com as candidaturas que podem ser colocadas
        _idAno = idAno
        candidaturas = New CandidaturasController

        PreencheCombos(idAno)
    End Sub

    Private Sub PreencheCombos(idAno As Integer)
        dgCandidaturas.Rows.Clear()

        ofertas = candidaturas.getOfertasComparador(idAno)

        ' One entry per offer; the placeholder at index 0 has value -1, so SelectedIndex 0 means
        ' no school chosen.
        Dim listaEscolas As List(Of Tuple(Of Integer, String)) = ofertas.Select(Function(oferta) Tuple.Create(oferta.CodigoEscola, oferta.NomeEscola)).ToList
        listaEscolas.Insert(0, Tuple.Create(-1, "<Selecione uma escola>"))

        cmbEscolas.ValueMember = "Item1"
        cmbEscolas.DisplayMember = "Item2"
        cmbEscolas.DataSource = listaEscolas

        Dim listaCursos As List(Of Tuple(Of Integer, String))

        listaCursos = New List(Of Tuple(Of Integer, String))
        ' Until a school is picked the course list holds only its placeholder.
        listaCursos.Add(Tuple.Create(-1, "<Selecione um curso>"))

        cmbCurso.ValueMember = "Item1"
        cmbCurso.DisplayMember = "Item2"
        cmbCurso.DataSource = listaCursos

        cmbEscolas.SelectedIndex = 0
        cmbCurso.SelectedIndex = 0

    End Sub

    Private Sub btnComprar_Click(sender As Object, e As EventArgs) Handles btnComprar.Click
        If Not PodeContinuar() Then Exit Sub

        Dim dadosComparador = New DadosComparador()
        dadosComparador.AnoLetivo = SharedFunctions.GetAnoLetivoCentral()
        dadosComparador.AnoCurricular = _idAno
        dadosComparador.CodigoEscola = CInt(cmbEscolas.SelectedValue)
        dadosComparador.CodigoMunicipio = SharedFunctions.GetCodMunicipio()


        For Each row As DataGridViewRow In dgCandidaturas.Rows
            If CBool(row.Cells(colSelCan.Name).Value) Then
                Dim candidatura As CandidaturaLinha = CType(row.Tag, CandidaturaLinha)
                ' The row Tag is the CandidaturaLinha stored when the grid was filled; its
                ' identification number fills both fields.
                dadosComparador.Alunos.Add(New AlunosComparador With {.CodigoInterno = candidatura.NumeroDeIdentificacao, .NIF = candidatura.NumeroDeIdentificacao})
            End If
        Next

        ' agora é enviar os dados para o comparador
        Dim response = CentralCandidaturasService.EnviaPedidoComparador(dadosComparador.CodigoMunicipio, dadosComparador.AnoLetivo, SharedFunctions.GetCodAgrupamento, dadosComparador.ToJson)

        If String.IsNullOrEmpty(response) Then
            EnsinoBasico.MyMsg.W("Não foi possível fazer a comparação.")
            Exit Sub
        End If

        ' "\n" here is the literal two-character sequence, not a line break, so it is stripped,
        ' while real carriage returns become Environment.NewLine.
        Dim rRes = response.Replace("\n", "").Replace("\r", Environment.NewLine)

        ' CChar keeps only the first character of Environment.NewLine, so the split is on that
        ' single character.
        Dim linhas = rRes.Split(CChar(Environment.NewLine))
        ' A reply with no line break is shown as a warning instead of opening the dialog.
        If linhas.Length = 1 Then
            EnsinoBasico.MyMsg.W(linhas.First)
            Exit Sub
        End If


        Using f As New JComparadorCandidaturas()
            f.csv = linhas
            f.ShowDialog()
        End Using

    End Sub

    ''' <summary>
    ''' True only if the year is not negative, a real school (index above 0) is chosen and at least
    ''' one row is ticked; e.g. school at index 0 gives False.
    ''' </summary>
    Function PodeContinuar() As Boolean
        If _idAno < 0 Then Return False
        If cmbEscolas.SelectedIndex <= 0 Then Return False

        Dim Sel = 0
        For Each row As DataGridViewRow In dgCandidaturas.Rows
            If CBool(row.Cells(colSelCan.Name).Value) Then
                Sel = Sel + 1
            End If
        Next

        If Sel = 0 Then Return False

        Return True
    End Function


    Private Sub cmbCurso_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbCurso.SelectedValueChanged
        ' With And, not AndAlso, Focus() is called even when the placeholder is selected; both
        ' parts must be true to load.
        If cmbCurso.SelectedIndex > 0 And cmbCurso.Focus() Then

            If _idAno <= 0 Then Exit Sub

            dgCandidaturas.Rows.Clear()
            btnComprar.Enabled = True
            Dim idEscola = cmbEscolas.SelectedValue
            Dim idCurso = cmbCurso.SelectedValue

            lCandidaturas = candidaturas.getCandidaturasComparador(_idAno, CInt(idEscola), CInt(idCurso))

            For Each c In lCandidaturas
                ' The preference order gets an ordinal suffix, e.g. 2 becomes "2.ª".
                dgCandidaturas.Rows.Add(c.NomeAluno, c.NumeroDeIdentificacao, c.OrdemPreferencia & ".ª")
                dgCandidaturas.LastRow.Tag = c
            Next
        End If
    End Sub

    Private Sub cmbEscolas_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbEscolas.SelectedValueChanged
        ' The rows listed belong to the school left behind.
        dgCandidaturas.Rows.Clear()
        If cmbEscolas.SelectedIndex <= 0 Then Exit Sub

        Dim idEscola = cmbEscolas.SelectedValue

        ' tem que carregar os cursos dessa escola
        Dim listaCursos As List(Of Tuple(Of Integer, String))

        ' First throws if no offer has this code; the codes come from the same cached offers.
        listaCursos = ofertas.Where(Function(x) x.CodigoEscola = idEscola).First.Cursos.Select(Function(curso) Tuple.Create(curso.CodigoCurso, curso.NomeCurso)).ToList
        listaCursos.Insert(0, Tuple.Create(-1, "<Selecione um curso>"))

        cmbCurso.ValueMember = "Item1"
        cmbCurso.DisplayMember = "Item2"
        cmbCurso.DataSource = listaCursos

        ' Resetting to the placeholder makes the course handler skip loading, so the grid stays
        ' empty until a course is picked.
        cmbCurso.SelectedIndex = 0
    End Sub


End Class
