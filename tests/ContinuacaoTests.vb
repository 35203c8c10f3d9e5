Imports InovarSisoDal.CentralCandidaturas
Imports SWF = System.Windows.Forms
Imports System.Drawing

''' <summary>
''' Continuation applications (tab "Alunos de continuação", edit cell → JExclusaoDaSeriacao) and the merge with a portal
''' application (JPesquisaCandidaturaPortal). Most tests put their own continuation application on the central: Gonçalo
''' Lemos Barros (1017, 1st year "Retido" at 343902, so in the continuation list of the 1st year) for the 1st year at
''' 343902, and take it away at the end, leaving the seed as it was; one merges the seed's own applications.
''' </summary>
Public Class ContinuacaoTests
    Private Const Nome = "Gonçalo Lemos Barros", Ident = "CC 310000176ZY8"
    Private Shared menu As MenuCM

    Private Shared Function Candidatura(portal As String, anoCurricular As Integer, escola As Integer, agrupamento As Integer) As CandidaturaCab
        Return New CandidaturaCab With {
            .AnoLetivo = 2021, .CodigoMunicipio = 1110, .CodigoAgrupamentoMISIEnvio = agrupamento, .NumeroDeIdentificacao = Ident,
            .NomeAluno = Nome, .NomeEncEduc = "Sónia Lemos", .DataNascimento = New Date(2014, 1, 15), .Processo = 1017,
            .CodigoEscolaAnoAnterior = 343902, .CodigoAgrupamentoAnoAnterior = 172376,
            .ImportadaDoPortal = portal IsNot Nothing, .IdMatriculaDoPortal = portal,
            .LinhasCandidatura = New List(Of CandidaturaLinha) From {New CandidaturaLinha With {
                .AnoLetivo = 2021, .AnoCurricular = anoCurricular, .CodigoEscola = escola, .CodigoAgrupamento = agrupamento,
                .CodigoMunicipio = 1110, .CodigoCurso = 521, .NomeCurso = "1.º Ciclo do Ensino Básico", .OrdemPreferencia = 1}}}
    End Function

    ''' <summary>Sends an application to the central as the program sends new ones.</summary>
    Private Shared Sub Envia(c As CandidaturaCab)
        Assert.Equal(200, CInt(CentralCandidaturasService.EnviaCandidaturas(1110, 2021, 172376, c, "/api/candidaturas/NovaCandidatura").Status))
    End Sub

    ''' <summary>A portal application of the same pupil, sent by the other group of the municipality, at its school.</summary>
    Private Shared Sub EnviaDoPortal(numero As String, anoCurricular As Integer)
        Envia(Candidatura(numero, anoCurricular, 344002, 172431))
    End Sub

    ''' <summary>Gonçalo's continuation application as the central has it now (by the id of his row in the tab).</summary>
    Private Shared Function Central(tab As MenuAlunosQueContinuam) As CandidaturaCab
        Dim linha = CType(tab.DG.Rows(Auxiliares.Fila(tab.DG, Nome)).Tag, MenuAlunosQueContinuam.DGRowObject)
        Return New CandidaturasController().getCandidaturaByID(linha.OriginalObject.Id)
    End Function

    ''' <summary>Puts Gonçalo's continuation application, opens the menu on the 1st year and returns the tab.</summary>
    Private Shared Function Separador() As MenuAlunosQueContinuam
        menu = Ambiente.AbreMenu()
        Envia(Candidatura(Nothing, 5, 343902, 172376))
        Ambiente.EscolheAno(menu, 5)
        EnsinoBasico.MyMsg.Mostradas.Clear()
        Return menu.tabAlunosContinuacao.Controls.OfType(Of MenuAlunosQueContinuam)().Single()
    End Function

    ''' <summary>The edit cell of Gonçalo's row.</summary>
    Private Shared Function Abre(tab As MenuAlunosQueContinuam) As JExclusaoDaSeriacao
        Ambiente.Clica(tab.DG, tab.dgtEditar.Index, Auxiliares.Fila(tab.DG, Nome))
        Return Ambiente.Aberto(Of JExclusaoDaSeriacao)()
    End Function

    Private Shared Function Cor(tab As MenuAlunosQueContinuam) As Color
        Return tab.DG.Rows(Auxiliares.Fila(tab.DG, Nome)).DefaultCellStyle.BackColor
    End Function

    Private Shared Sub Limpa(ParamArray portal As String())
        CentralCandidaturasService.ApagaCandidaturaDeContinuacao(Ident, 2021, 172376, 1110, 5, "")
        For Each p In portal
            CentralCandidaturasService.DeleteByIdPortal(p)
        Next
        Ambiente.FechaTudo()
    End Sub

    <Fact>
    Public Sub GuardaExclusaoCEIReduzTurmaEEscalaoEDescarta()
        Dim tab = Separador()
        Dim f = Abre(tab)
        Assert.True(f.btFundir.Visible)
        f.ckbCEI.Checked = True
        f.CKBReduzTurma.Checked = True
        f.cmbAbonoFam.SelectedValue = 3
        f.ckbExcluirDaSeriacao.Checked = True
        f.cmbMotivoDaExclusao.SelectedValue = "Impossibilidade de confirmar o pedido de matrícula/renovação"
        f.btnGuardar.PerformClick()
        Application.DoEvents()

        Assert.False(f.Visible)
        Assert.Equal({"Candidatura atualizada com sucesso."}, EnsinoBasico.MyMsg.Mostradas)
        Assert.Equal(Color.LightPink, Cor(tab))
        menu.btnLimpar.PerformClick()
        Assert.Equal(Color.LightPink, Cor(tab))
        Dim c = Central(tab)
        Assert.True(c.NeeCei AndAlso c.NeeReduzTurma AndAlso c.ExcluidaDaSeriacao)
        Assert.Equal(3, c.EscalaoAbonoFamilia)
        Assert.Equal("Impossibilidade de confirmar o pedido de matrícula/renovação", c.JustificacaoDaExclusao)

        ' reopened, it shows what was saved; then discarded: gone from the central and from the tab
        f = Abre(tab)
        Assert.True(f.ckbExcluirDaSeriacao.Checked AndAlso f.ckbCEI.Checked AndAlso f.CKBReduzTurma.Checked)
        Assert.Equal(3, CInt(f.cmbAbonoFam.SelectedValue))
        Dim n = tab.DG.Rows.Count
        f.btDescartarCandidatura.PerformClick()
        Ambiente.Espera(Function() Not f.Visible)
        Application.DoEvents()
        Assert.Equal(n - 1, tab.DG.Rows.Count)
        ' and it stays out when the grid is drawn again (the menu's "clear filter")
        menu.btnLimpar.PerformClick()
        Assert.Equal(n - 1, tab.DG.Rows.Count)
        Assert.DoesNotContain(Nome, Auxiliares.Linhas(tab.DG, 0))
        Assert.Contains("Candidatura removida", EnsinoBasico.MyMsg.Mostradas)
        Assert.Equal(0, New CandidaturasController().getCandidaturaByID(c.Id).Id)
        Ambiente.FechaTudo()
    End Sub

    <Fact>
    Public Sub ExcluirPedeJustificacaoDaListaDeContinuacao()
        Dim tab = Separador()
        Dim f = Abre(tab)
        f.ckbExcluirDaSeriacao.Checked = True
        Dim motivos = f.cmbMotivoDaExclusao.Items.Cast(Of Object)().Select(Function(i) f.cmbMotivoDaExclusao.GetItemText(i)).ToList()
        Assert.Contains("Aluno aceite em escola fora do município", motivos)
        Assert.DoesNotContain("Candidatura criada por engano", motivos)
        f.btnGuardar.PerformClick()
        Assert.True(f.Visible)
        Assert.Equal({"Tem de selecionar uma justificação para excluir a candidatura." & vbCrLf & "Candidaturas excluídas não serão colocadas pela central."}, EnsinoBasico.MyMsg.Mostradas)
        Assert.False(Central(tab).ExcluidaDaSeriacao)
        Limpa()
    End Sub

    <Fact>
    Public Sub MarcaVerificadaEAvisaQuandoACentralNaoAceita()
        ' the school's record of Gonçalo has no process number: his process cell stays empty, also once marked
        Ambiente.Garantir()
        Ambiente.Executa("ident", "UPDATE I_IdentAluno SET NumeroProcesso = 0 WHERE PK_IdentAluno = 17")
        Dim tab = Separador()
        Ambiente.Executa("ident", "UPDATE I_IdentAluno SET NumeroProcesso = 1017 WHERE PK_IdentAluno = 17")
        Dim f = Abre(tab)
        f.ckbValidada.Checked = True
        Application.DoEvents()
        Assert.True(Central(tab).LinhasCandidatura.All(Function(l) l.Validada))
        Assert.Equal(Color.MediumAquamarine, Cor(tab))
        menu.btnLimpar.PerformClick()
        Assert.Equal("", tab.DG.Rows(Auxiliares.Fila(tab.DG, Nome)).Cells(1).Value)

        ' meanwhile the application left the central: the unmarking is refused and the box goes back
        CentralCandidaturasService.ApagaCandidaturaDeContinuacao(Ident, 2021, 172376, 1110, 5, "")
        f.ckbValidada.Checked = False
        Assert.True(f.ckbValidada.Checked)
        Assert.Equal({"Não foi possível comunicar com a central do município"}, EnsinoBasico.MyMsg.Mostradas)
        Limpa()
    End Sub

    <Fact>
    Public Sub AdiaOIngressoNo1AnoEDepoisMostraOAviso()
        Dim tab = Separador()
        Dim f = Abre(tab)
        Assert.True(f.btnAdiarIngresso.Visible)
        Assert.False(f.lblAvisoAdiamento.Visible)
        f.btnAdiarIngresso.PerformClick()
        Ambiente.Espera(Function() Not f.Visible)

        Dim c = Central(tab)
        Assert.Equal("Adiamento de ingresso aceite.", c.JustificacaoDaExclusao)
        Assert.True(c.LinhasCandidatura.Single(Function(l) l.AnoCurricular = 5).InvalidadaPorForcaMaior)
        ' the year picked again: the card shows the notice instead of the reasons and the button
        Ambiente.EscolheAno(menu, 1)
        Ambiente.EscolheAno(menu, 5)
        f = Abre(tab)
        Assert.True(f.lblAvisoAdiamento.Visible)
        Assert.False(f.btnAdiarIngresso.Visible OrElse f.cmbMotivoDaExclusao.Visible)
        ' excluded while the notice shows: saved with the stored justification
        f.ckbExcluirDaSeriacao.Checked = True
        f.btnGuardar.PerformClick()
        Application.DoEvents()
        Assert.False(f.Visible)
        Assert.True(Central(tab).ExcluidaDaSeriacao)
        Assert.Equal("Adiamento de ingresso aceite.", Central(tab).JustificacaoDaExclusao)
        Limpa()
    End Sub

    <Fact>
    Public Sub FundeComACandidaturaDoPortal()
        Dim tab = Separador()
        EnviaDoPortal("20219017", 5)
        Dim f = Abre(tab)
        f.btFundir.PerformClick()
        Dim p = Ambiente.Aberto(Of JPesquisaCandidaturaPortal)()
        Assert.False(p.btnGuardar.Enabled)
        p.txtNumCand.Text = "20219017"
        p.btnFiltro.PerformClick()
        Assert.Equal(Nome, p.lblNome.Text)
        p.btnGuardar.PerformClick()
        Application.DoEvents()

        Assert.False(p.Visible OrElse f.Visible)
        Assert.Equal(Color.LightPink, Cor(tab))
        Dim c = Central(tab)
        Assert.True(c.ExcluidaDaSeriacao)
        Assert.Equal("Candidatura duplicada (várias para o mesmo candidato/aluno)", c.JustificacaoDaExclusao)
        Limpa("20219017")
    End Sub

    <Fact>
    Public Sub FundeComUmaCandidaturaDoPortalDaSemente()
        menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, 14)
        Dim tab = menu.tabAlunosContinuacao.Controls.OfType(Of MenuAlunosQueContinuam)().Single()
        Ambiente.Clica(tab.DG, tab.dgtEditar.Index, Auxiliares.Fila(tab.DG, "Catarina Luís Vieira"))
        Ambiente.Aberto(Of JExclusaoDaSeriacao)().btFundir.PerformClick()
        Dim p = Ambiente.Aberto(Of JPesquisaCandidaturaPortal)()
        ' João's portal number.
        p.txtNumCand.Text = "20210007"
        p.btnFiltro.PerformClick()
        Assert.Equal("João Conceição Gonçalves", p.lblNome.Text)
        p.btnGuardar.PerformClick()
        Application.DoEvents()
        Assert.True(New CandidaturasController().getCandidaturaByID(9).ExcluidaDaSeriacao)
        Ambiente.FechaTudo()
    End Sub

    <Fact>
    Public Sub PesquisaDoPortalRecusaNumerosInvalidosEOutroAno()
        Dim f = Abre(Separador())
        EnviaDoPortal("20219018", 6)
        f.btFundir.PerformClick()
        Dim p = Ambiente.Aberto(Of JPesquisaCandidaturaPortal)()
        ' a portal number that is not a number, a number the central does not know, an application for the 2nd year
        For Each numero In {"M20210001", "99999999", "20219018"}
            p.txtNumCand.Text = numero
            p.btnFiltro.PerformClick()
            Assert.Equal("", p.txtNumCand.Text)
        Next
        Assert.Equal({"N.º candidatura do portal inválido.", "N.º candidatura do portal inválido.", "O ano curricular da candidatura não corresponde."}, EnsinoBasico.MyMsg.Mostradas)
        Assert.False(p.btnGuardar.Enabled)
        Limpa("20219018")
    End Sub
End Class
