Imports System.IO
Imports System.Reflection
Imports InovarSisoDal.CentralCandidaturas
Imports SWF = System.Windows.Forms

''' <summary>
''' The application card (JMunicipiosFichaDeCandidatura) and its dialogs, opened from the grid cells as a user does, on the
''' seeded databases and the central's seed store (put back at each menu opened). The central's windows in the seed: the
''' 10.º ano (14) closed for editing and sending, the 6.º ano (10) closed for sending, every other year open.
''' </summary>
Public Class FichaTests
    Implements IDisposable

    ''' <summary>Leaves the ground as other tests expect it: prompts answered Yes, no file picked, no form open (dialogs first).</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        EnsinoBasico.MyMsg.Resposta = Function(p) True
        Gizmox.WebGUI.Forms.OpenFileDialog.Escolher = Nothing
        For Each f In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
            f.Close()
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>Opens the menu (the central back at its seed), changes the central's store if asked, picks the year.</summary>
    Private Shared Function Menu(idAno As Integer, Optional altera As Action(Of Global.Central.Armazem) = Nothing) As MenuCM
        EnsinoBasico.MyMsg.Mostradas.Clear()
        EnsinoBasico.MyMsg.Resposta = Function(p) True
        Dim m = Ambiente.AbreMenu()
        If altera IsNot Nothing Then Ambiente.AlteraCentral(altera)
        Ambiente.EscolheAno(m, idAno)
        Return m
    End Function

    Private Shared Function Candidatos(idAno As Integer, Optional altera As Action(Of Global.Central.Armazem) = Nothing) As MunicipiosCentralMatriculas
        Return Menu(idAno, altera).TabCandidatos.Controls.OfType(Of MunicipiosCentralMatriculas)().Single()
    End Function

    ''' <summary>Clicks the edit cell of the pupil's row in the candidates tab.</summary>
    Private Shared Function Abre(cand As MunicipiosCentralMatriculas, nome As String) As JMunicipiosFichaDeCandidatura
        Dim antes = Application.OpenForms.OfType(Of JMunicipiosFichaDeCandidatura)().ToList()
        antes.ForEach(Sub(f) f.Close())
        Ambiente.Espera(Function() antes.All(Function(f) f.IsDisposed))
        Ambiente.Clica(cand.dgMatriculas, cand.dgtEditar.Index, Ambiente.Linha(cand.dgMatriculas, cand.dgtNome.Index, nome))
        Return Ambiente.Aberto(Of JMunicipiosFichaDeCandidatura)()
    End Function

    Private Shared Function AbreFicha(idAno As Integer, nome As String) As JMunicipiosFichaDeCandidatura
        Return Abre(Candidatos(idAno), nome)
    End Function

    Private Shared Function NaCentral(id As Integer) As CandidaturaCab
        Return New CandidaturasController().getCandidaturaByID(id)
    End Function

    Private Shared Function Mostrou(parte As String) As Boolean
        Return Ambiente.Espera(Function() EnsinoBasico.MyMsg.Mostradas.ToList().Any(Function(m) m.Contains(parte)))
    End Function

    <Fact>
    Public Sub AbreDasTresGrelhasPreenchidaESoGravaComAJanelaDeEdicaoDoAnoAberta()
        ' Candidates tab, 10.º ano, whose editing window the central keeps closed (the other years' are open).
        Dim f = AbreFicha(14, "Sofia Ribeiro Costa")
        Assert.Equal("CC 310000087ZZ8", f.txtDocIndAluno.Text)
        Assert.True(f.CKBReduzTurma.Checked AndAlso f.ckbCEI.Checked AndAlso f.lblRTP.Visible)
        Assert.Equal({"1", "2"}, f.dgEscolas.Rows.Cast(Of SWF.DataGridViewRow)().Select(Function(r) CStr(r.Cells(f.dgtOpcao.Index).Value)))
        Assert.Equal("Sim", f.dgEscolas.Rows(0).Cells(f.dgtRA.Index).Value)
        ' Only the own group's line (and one of a group outside the central's list) opens a dialog.
        Assert.NotNull(f.dgEscolas.Rows(0).Tag)
        Assert.Null(f.dgEscolas.Rows(1).Tag)
        Assert.False(f.btnGuardar.Enabled)
        Assert.Equal("Central de matriculas não está disponível para receber modificações na candidatura", f.ToolTip1.GetToolTip(f.btnGuardar))

        ' Continuation tab: the edit cell of an application imported from the portal opens the card (every line placed: locked).
        Dim cont = Menu(14, Sub(a) a.Candidatura(7).LinhasCandidatura.ForEach(Sub(l) l.Colocada = True)).tabAlunosContinuacao.Controls.OfType(Of MenuAlunosQueContinuam)().Single()
        Ambiente.Clica(cont.DG, cont.dgtEditar.Index, Ambiente.Linha(cont.DG, cont.dgtNome.Index, "João Conceição Gonçalves"))
        f = Ambiente.Aberto(Of JMunicipiosFichaDeCandidatura)()
        Assert.Equal("João Conceição Gonçalves", f.txtNomeAluno.Text)
        Assert.False(f.btnGuardar.Enabled OrElse f.ckbCEI.Enabled)

        ' Leaving tab, 5.º ano (open window): a double click opens it read-only.
        Dim sai = Menu(9).tabAlunoSaida.Controls.OfType(Of MenuAlunosQueSaem)().Single()
        Ambiente.Clica(sai.DG, 0, Ambiente.Linha(sai.DG, 0, "Rui Pedro Antunes"), duplo:=True)
        f = Ambiente.Aberto(Of JMunicipiosFichaDeCandidatura)()
        Assert.Equal("Rui Pedro Antunes", f.txtNomeAluno.Text)
        Assert.False(f.Enabled)

        ' Complaints list (it passes no editing flag): Beatriz's, sent by the own group, opens editable in the open 1.º ano.
        Menu(5, Sub(a) a.Reclamacoes.Single().IDCandidatura = 1)
        Dim rec = Ambiente.Aberto(Of JReclamacao)()
        Ambiente.Clica(rec.dg, rec.colConsultar.Index, 0)
        f = Ambiente.Aberto(Of JMunicipiosFichaDeCandidatura)()
        Assert.Equal("Beatriz Sousa Martins", f.txtNomeAluno.Text)
        Assert.True(f.ckbCEI.Enabled)
    End Sub

    <Fact>
    Public Sub GuardaOsDadosComOComprovativoEscolhidoEDescarregaODeNovo()
        Dim prova = Path.Combine(Path.GetTempPath(), "rtp-rui.pdf")
        File.WriteAllText(prova, "relatorio tecnico-pedagogico do Rui")
        Gizmox.WebGUI.Forms.OpenFileDialog.Escolher = Function() prova
        Dim cand = Candidatos(9)
        Dim f = Abre(cand, "Rui Pedro Antunes")
        Assert.True(f.btnGuardar.Enabled)
        ' Reduz turma is ticked but no proof is stored yet: the link says so.
        Ambiente.Invoca(f.lblRTP, "OnLinkClicked", New SWF.LinkLabelLinkClickedEventArgs(f.lblRTP.Links(0)))
        Assert.True(Mostrou("Não foi possivel recuperar o anexo"))
        f.CKBReduzTurma.Checked = False
        Assert.False(f.lblRTP.Visible)
        f.CKBReduzTurma.Checked = True
        Assert.True(f.CKBReduzTurma.Checked AndAlso f.lblRTP.Visible)
        f.ckbRepetente.Checked = True
        f.btnGuardar.PerformClick()
        Assert.True(Mostrou("Candidatura atualizada com sucesso."))
        Dim c = NaCentral(4)
        Assert.True(c.NeeReduzTurma AndAlso c.Repetente)
        Dim anexo = CentralCandidaturasService.GetFile("/api/candidaturas/GetRTP/4")
        Assert.Equal("rtp-rui.pdf", anexo.Item1)
        Assert.Equal(File.ReadAllBytes(prova), anexo.Item2)

        ' Opened again, the link fetches the stored proof and hands it over.
        Dim entregue = Ambiente.Ficheiro("rtp-rui.pdf")
        f = Abre(cand, "Rui Pedro Antunes")
        Ambiente.Invoca(f.lblRTP, "OnLinkClicked", New SWF.LinkLabelLinkClickedEventArgs(f.lblRTP.Links(0)))
        Assert.Equal(File.ReadAllBytes(prova), File.ReadAllBytes(entregue))
    End Sub

    <Fact>
    Public Sub ExcluiDaSeriacaoComJustificacaoEOComprovativoCEI()
        Dim prova = Path.Combine(Path.GetTempPath(), "pei-diogo.pdf")
        File.WriteAllText(prova, "programa educativo individual do Diogo")
        Gizmox.WebGUI.Forms.OpenFileDialog.Escolher = Function() prova
        Dim f = AbreFicha(9, "Diogo Ferreira Lopes")
        f.ckbExcluirDaSeriacao.Checked = True
        Assert.True(f.cmbMotivoDaExclusao.Enabled)
        ' Without a reason nothing is sent.
        f.btnGuardar.PerformClick()
        Assert.True(Mostrou("Tem de selecionar uma justificação"))
        Assert.False(NaCentral(5).ExcluidaDaSeriacao)

        f.cmbMotivoDaExclusao.SelectedIndex = 2
        f.ckbCEI.Checked = True
        Assert.True(f.ckbCEI.Checked AndAlso f.lblRTP.Visible)
        f.btnGuardar.PerformClick()
        Assert.True(Mostrou("Candidatura atualizada com sucesso."))
        Dim c = NaCentral(5)
        Assert.True(c.ExcluidaDaSeriacao AndAlso c.NeeCei)
        Assert.Equal("Candidatura criada por engano", c.JustificacaoDaExclusao)
        Assert.Equal("pei-diogo.pdf", CentralCandidaturasService.GetFile("/api/candidaturas/GetRTP/5").Item1)
        ' The candidates grid shows the row as excluded.
        Dim cand = Ambiente.Aberto(Of Form1)().Controls.OfType(Of MenuCM)().Single().TabCandidatos.Controls.OfType(Of MunicipiosCentralMatriculas)().Single()
        Dim r = cand.dgMatriculas.Rows(Ambiente.Linha(cand.dgMatriculas, cand.dgtNome.Index, "Diogo Ferreira Lopes"))
        Assert.Equal(Drawing.Color.LightPink, r.DefaultCellStyle.BackColor)
    End Sub

    <Fact>
    Public Sub MarcaComoVerificadaEDesmarcaQuandoACentralRecusa()
        Dim f = AbreFicha(9, "Rui Pedro Antunes")
        Dim antes = f.ckbValidada.Checked
        f.ckbValidada.Checked = Not antes
        Assert.Equal(Not antes, NaCentral(4).LinhasCandidatura.Single(Function(l) l.Id = 106).Validada)
        f.ckbValidada.Checked = antes
        Assert.Equal(antes, NaCentral(4).LinhasCandidatura.Single(Function(l) l.Id = 106).Validada)

        ' The central refuses an application with no line of this group (here taken away after the card opened).
        Ambiente.AlteraCentral(Sub(a) a.Candidatura(4).LinhasCandidatura.RemoveAll(Function(l) l.Id = 106))
        f.ckbValidada.Checked = True
        Assert.True(Mostrou("Não foi possível comunicar com a central do município"))
        Assert.False(f.ckbValidada.Checked)
    End Sub

    <Fact>
    Public Sub AdiaOIngressoDepoisDeConfirmado()
        Dim cand = Candidatos(5)
        Dim f = Abre(cand, "Beatriz Sousa Martins")
        Assert.True(f.btnAdiarIngresso.Visible)
        EnsinoBasico.MyMsg.Resposta = Function(p) Not p.Contains("adiar o ingresso")
        f.btnAdiarIngresso.PerformClick()
        Ambiente.Espera(Function() False, 1)
        Assert.True(f.Visible)
        Assert.DoesNotContain(NaCentral(1).LinhasCandidatura, Function(l) l.InvalidadaPorForcaMaior)

        EnsinoBasico.MyMsg.Resposta = Function(p) True
        f.btnAdiarIngresso.PerformClick()
        Assert.True(Ambiente.Espera(Function() f.IsDisposed))
        Dim c = NaCentral(1)
        Assert.Equal("Adiamento de ingresso aceite.", c.JustificacaoDaExclusao)
        Assert.True(c.LinhasCandidatura.Where(Function(l) l.AnoCurricular = 5).All(Function(l) l.InvalidadaPorForcaMaior))
        Assert.Contains(c.LinhasCandidatura, Function(l) l.AnoCurricular = 1 AndAlso l.CodigoEscola = 343903)
        ' Opened again, the card shows the deferral instead of the exclusion.
        f = Abre(cand, "Beatriz Sousa Martins")
        Assert.True(f.lblAvisoAdiamento.Visible)
        Assert.False(f.ckbExcluirDaSeriacao.Visible)
    End Sub

    <Fact>
    Public Sub AreasDeInfluenciaMarcaERemoveERefazAFichaAoFechar()
        Dim f = AbreFicha(6, "Leonor Matos Fonseca")
        f.btnAreaInfluencia.PerformClick()
        Dim a = Ambiente.Aberto(Of JEditarAreasInfluencia)()
        ' Row 0 is the first preference, of another group: read-only. Row 1 is the own school.
        Ambiente.Clica(a.dg, a.colRA.Index, 0)
        Ambiente.Clica(a.dg, a.colRA.Index, 1)
        Assert.Equal("Área de influência", a.dg.Rows(1).Cells(a.colRA.Index).Value)
        Assert.Equal({0, 1}, NaCentral(10).LinhasCandidatura.OrderBy(Function(l) l.OrdemPreferencia).Select(Function(l) l.SitInfluenciaMoradaAluno))
        a.Close()
        Ambiente.Espera(Function() a.IsDisposed)
        Assert.Equal("Sim", f.dgEscolas.Rows(1).Cells(f.dgtRA.Index).Value)

        f.btnAreaInfluencia.PerformClick()
        a = Ambiente.Aberto(Of JEditarAreasInfluencia)()
        Ambiente.Clica(a.dg, a.colRA.Index, 1)
        Assert.True(Ambiente.Espera(Function() NaCentral(10).LinhasCandidatura.Single(Function(l) l.Id = 116).SitInfluenciaMoradaAluno = 0))
        Assert.True(Ambiente.Espera(Function() CStr(a.dg.Rows(1).Cells(a.colRA.Index).Value) = "Marcar"))
    End Sub

    <Fact>
    Public Sub AreaDeInfluenciaComCodigoPostalDeForaDoMunicipioPerguntaAntes()
        Dim f = AbreFicha(9, "Rui Pedro Antunes")
        f.btnAreaInfluencia.PerformClick()
        Dim a = Ambiente.Aberto(Of JEditarAreasInfluencia)()
        Dim pergunta As String = Nothing
        EnsinoBasico.MyMsg.Resposta = Function(p)
                                          pergunta = p
                                          Return False
                                      End Function
        Ambiente.Clica(a.dg, a.colEEE.Index, 1)
        Assert.True(Ambiente.Espera(Function() pergunta IsNot Nothing))
        Assert.Contains("'4730-120' não foi detetado", pergunta)
        Assert.Equal(0, NaCentral(4).LinhasCandidatura.Single(Function(l) l.Id = 106).SitInfluenciaMoradaTrabalhoEncEduc)
        ' answered Yes: marked, and the dialog shows it
        EnsinoBasico.MyMsg.Resposta = Function(p) True
        Ambiente.Clica(a.dg, a.colEEE.Index, 1)
        Assert.True(Ambiente.Espera(Function() NaCentral(4).LinhasCandidatura.Single(Function(l) l.Id = 106).SitInfluenciaMoradaTrabalhoEncEduc = 1))
        Assert.True(Ambiente.Espera(Function() CStr(a.dg.Rows(1).Cells(a.colEEE.Index).Value) = "Área de influência"))
    End Sub

    <Fact>
    Public Sub AreaDeInfluenciaMudaDeEscolaNoAgrupamentoEReclamaDaDeOutroAgrupamento()
        ' Leonor gets a third preference at another own school (343901); the pupil's área is at the own 343902 (line 116),
        ' the guardian's residence área at the other group's 344002 (line 115).
        Dim f = Abre(Candidatos(6, Sub(a)
                                       Dim c = a.Candidatura(10)
                                       c.LinhasCandidatura.Single(Function(l) l.Id = 116).SitInfluenciaMoradaAluno = 1
                                       c.LinhasCandidatura.Single(Function(l) l.Id = 115).SitInfluenciaMoradaResidenciaEncEduc = 1
                                       c.LinhasCandidatura.Add(New CandidaturaLinha With {.Id = 9301, .AnoCurricular = 6, .OrdemPreferencia = 3,
                                           .CodigoEscola = 343901, .CodigoAgrupamento = 172376, .CodigoMunicipio = 1110, .CodigoCurso = 521, .AnoLetivo = 2021})
                                   End Sub), "Leonor Matos Fonseca")
        f.btnAreaInfluencia.PerformClick()
        Dim d = Ambiente.Aberto(Of JEditarAreasInfluencia)()
        ' Move: the central refuses a second área; the own group's other school gives it up and this one takes it.
        Ambiente.Clica(d.dg, d.colRA.Index, 2)
        Dim linhas = NaCentral(10).LinhasCandidatura
        Assert.Equal({0, 1}, {linhas.Single(Function(l) l.Id = 116).SitInfluenciaMoradaAluno, linhas.Single(Function(l) l.Id = 9301).SitInfluenciaMoradaAluno})
        Assert.Equal("Área de influência", d.dg.Rows(2).Cells(d.colRA.Index).Value)

        ' Complaint: another group's school holds the área; the prompt answered Yes files the complaint against it.
        Dim pergunta As String = Nothing
        EnsinoBasico.MyMsg.Resposta = Function(p)
                                          pergunta = p
                                          Return True
                                      End Function
        Ambiente.Clica(d.dg, d.colREE.Index, 1)
        Assert.True(Ambiente.Espera(Function() NaCentral(10).LinhasCandidatura.Single(Function(l) l.Id = 116).SitInfluenciaMoradaResidenciaEncEduc = 2))
        Assert.Equal("Não é possivel atribuir-lhe área de influência. Deseja reclamar?", pergunta)
        Assert.Equal(1, NaCentral(10).LinhasCandidatura.Single(Function(l) l.Id = 115).SitInfluenciaMoradaResidenciaEncEduc)
        Dim r = Global.Central.Armazem.Carrega(Path.Combine(Ambiente.Pasta, "central.json")).Reclamacoes.Single(Function(x) x.IDCandidatura = 10)
        Assert.Equal({343902, 172431, 344002, 1}, {r.CodigoEscolaReclama, r.CodigoAgrupamentoReclamado, r.CodigoEscolaReclamada, r.TipoMorada})
        Assert.Equal(Global.Central.EstadoReclamacao.Pendente, r.Estado)
    End Sub

    <Fact>
    Public Sub PreSelecaoMarcadaNaLinhaEDepoisRemovida()
        ' Rafael's line is of a vocational course, where the editor enables pre-selection; made visible in the candidates tab.
        Dim f = Abre(Candidatos(15, Sub(a) a.Candidatura(14).CandidaturaManual = True), "Rafael Gaspar Teixeira")
        ' pre-selection is possible on his line, so the card shows the PS column (a regular card does not: Leonor's)
        Assert.True(f.dgtPS.Visible)
        Ambiente.Clica(f.dgEscolas, f.dgtImagem.Index, 0)
        Dim e = Ambiente.Aberto(Of JMunicipiosInserirEscolaCandidatura)()
        Assert.True(e.ckbPreSelecionado.Enabled)
        e.Activate()
        e.ckbPreSelecionado.Focus()
        Ambiente.Espera(Function() e.ckbPreSelecionado.Focused)
        e.ckbPreSelecionado.Checked = True
        Assert.True(Mostrou("Pré-seleção da linha de candidatura feita com sucesso."))
        Assert.True(NaCentral(14).LinhasCandidatura.Single(Function(l) l.Id = 120).ColocadaPorForcaMaior)
        Assert.Equal("Sim", f.dgEscolas.Rows(0).Cells(f.dgtPS.Index).Value)

        e.ckbPreSelecionado.Checked = False
        Assert.True(Mostrou("Remoção da pré-seleção da linha de candidatura feita com sucesso."))
        Assert.False(NaCentral(14).LinhasCandidatura.Single(Function(l) l.Id = 120).ColocadaPorForcaMaior)
    End Sub

    <Fact>
    Public Sub EditaALinhaComIrmaosEncontradosPeloProcesso()
        Dim f = AbreFicha(6, "Leonor Matos Fonseca")
        Ambiente.Clica(f.dgEscolas, f.dgtImagem.Index, 1)
        Dim e = Ambiente.Aberto(Of JMunicipiosInserirEscolaCandidatura)()
        e.btPesquisa.PerformClick()
        Dim p = Ambiente.Aberto(Of JPesquisaIrmaos)()
        Ambiente.Ctl(Of SWF.TextBox)(p, "txtProcesso").Text = "1003"
        Ambiente.Ctl(Of SWF.Button)(p, "btAdd").PerformClick()
        Ambiente.Ctl(Of SWF.Button)(p, "btnAreaInfluencia").PerformClick()
        Assert.Equal("Inês Conceição Gonçalves", e.txtNomeIrmao.Text)
        Assert.True(Ambiente.Ctl(Of SWF.CheckBox)(e, "ckb4").Checked)
        Ambiente.Ctl(Of SWF.Button)(e, "btnEnviar").PerformClick()
        Dim r = Ambiente.Aberto(Of EnsinoBasico.JErrosProgressBar)()
        Assert.Contains("atualizada com sucesso", r.Erro)
        Dim l = NaCentral(10).LinhasCandidatura.Single(Function(x) x.Id = 116)
        Assert.Equal("Inês Conceição Gonçalves", l.NomesIrmaos)
        Assert.Equal("4,", l.AnosFreqIrmaos)
        Assert.Equal({1003}, l.ProcessosDosIrmaos)
        Assert.Equal("Sim", f.dgEscolas.Rows.Cast(Of SWF.DataGridViewRow)().Single(Function(x) CStr(x.Cells(f.dgtOpcao.Index).Value) = "2").Cells(f.dgtIrmaos.Index).Value)
        Assert.Equal("Opções (2.º Ano, Ensino Básico)", f.grpOpcoes.Text)
        Assert.False(f.dgtPS.Visible)
    End Sub

    <Fact>
    Public Sub MarcaAnosDeIrmaosNumaLinhaSemAnosGuardados()
        ' Leonor's own-group line (option 2) has no sibling years stored.
        Dim f = AbreFicha(6, "Leonor Matos Fonseca")
        Ambiente.Clica(f.dgEscolas, f.dgtImagem.Index, 1)
        Dim e = Ambiente.Aberto(Of JMunicipiosInserirEscolaCandidatura)()
        e.ckbPre.Checked = True
        e.ckb3.Checked = True
        Ambiente.Ctl(Of SWF.Button)(e, "btnEnviar").PerformClick()
        Assert.Contains("atualizada com sucesso", Ambiente.Aberto(Of EnsinoBasico.JErrosProgressBar)().Erro)
        Assert.Equal("Pre,3,", NaCentral(10).LinhasCandidatura.Single(Function(x) x.Id = 116).AnosFreqIrmaos)
    End Sub

    <Fact>
    Public Sub MudaAEscolaDaLinhaEGuardaOutraVezDaMesmaFicha()
        ' Leonor's own-group line moved to another school of the group, then saved again from the same card.
        Dim f = AbreFicha(6, "Leonor Matos Fonseca")
        For Each vez In {1, 2}
            Ambiente.Clica(f.dgEscolas, f.dgtImagem.Index, 1)
            Dim e = Ambiente.Aberto(Of JMunicipiosInserirEscolaCandidatura)()
            e.cmbEscola.SelectedValue = 343901
            Ambiente.Ctl(Of SWF.Button)(e, "btnEnviar").PerformClick()
            Dim r = Ambiente.Aberto(Of EnsinoBasico.JErrosProgressBar)()
            Assert.Contains("atualizada com sucesso", r.Erro)
            r.Close()
            e.Close()
            Assert.Equal("EB e Secundária Teste", f.dgEscolas.Rows(1).Cells(f.dgtEscola.Index).Value)
        Next
        Assert.Equal(343901, NaCentral(10).LinhasCandidatura.Single(Function(x) x.Id = 116).CodigoEscola)
    End Sub

    <Fact>
    Public Sub SinalizaNaoColocadoNumaLinhaDeAgrupamentoForaDaLista()
        Dim f = AbreFicha(9, "Rui Pedro Antunes")
        ' Row 0: the first preference, of group 999001, which is not in SharedFunctions.ListaAgrupamentos.
        Ambiente.Clica(f.dgEscolas, f.dgtImagem.Index, 0)
        Dim s = Ambiente.Aberto(Of JSinalizarNaoColocado)()
        s.ckbNaoColocado.Checked = True
        s.btnGuardar.PerformClick()
        Assert.True(Ambiente.Espera(Function() s.IsDisposed))
        Assert.True(NaCentral(4).LinhasCandidatura.Single(Function(l) l.Id = 105).ConfirmadoComoNaoColocado)
        Assert.Equal(2, f.dgEscolas.Rows.Count)

        ' The central refuses a line it no longer has: the user is told, the card's line keeps its flag, the dialog stays.
        Ambiente.AlteraCentral(Sub(a) a.Candidatura(4).LinhasCandidatura.RemoveAll(Function(l) l.Id = 105))
        Ambiente.Clica(f.dgEscolas, f.dgtImagem.Index, 0)
        s = Ambiente.Aberto(Of JSinalizarNaoColocado)()
        s.ckbNaoColocado.Checked = False
        s.btnGuardar.PerformClick()
        Assert.True(Mostrou("Não foi possível comunicar com a central do município"))
        Assert.True(CType(f.dgEscolas.Rows(0).Tag, CandidaturaLinha).ConfirmadoComoNaoColocado AndAlso s.Visible)
    End Sub

    <Fact>
    Public Sub AnotacaoGuardadaNaCentralEMostradaNaFicha()
        Dim cand = Candidatos(6)
        Dim f = Abre(cand, "Leonor Matos Fonseca")
        Assert.True(f.pnlAnotacao.Visible)
        Assert.Equal("Sem anotações", f.ToolTip1.GetToolTip(f.pnlAnotacao))
        Ambiente.Invoca(f.pnlAnotacao, "OnClick", EventArgs.Empty)
        Dim c = f.Controls.OfType(Of ctrlAnotacao)().Single()
        c.txtAnotacao.Text = "  Confirmar morada com o EE  "
        c.btnGuardar.PerformClick()
        Assert.False(c.Visible)
        Assert.Equal("Com anotações", f.ToolTip1.GetToolTip(f.pnlAnotacao))
        Assert.Equal("Confirmar morada com o EE", NaCentral(10).Anotacoes)
        f = Abre(cand, "Leonor Matos Fonseca")
        Assert.Equal("Com anotações", f.ToolTip1.GetToolTip(f.pnlAnotacao))
        Ambiente.Invoca(f.pnlAnotacao, "OnClick", EventArgs.Empty)
        Assert.Equal("Confirmar morada com o EE", f.Controls.OfType(Of ctrlAnotacao)().Single().txtAnotacao.Text)
    End Sub

    <Fact>
    Public Sub AcrescentaOpcaoParaOCursoQueORepetenteFrequenta()
        ' The seed's Catarina (repeats the 10.º ano) made visible in the candidates tab, with the sending window open; her
        ' last course carries the older code 635, which the central knows as 278.
        Ambiente.Executa("basico", "UPDATE C_Curso SET Codigo_Interno = 635 WHERE Codigo_Interno = 278")
        Try
            Dim f = Abre(Candidatos(14, Sub(a)
                                            a.Candidatura(9).IdMatriculaDoPortal = "20210009"
                                            a.Janelas.Single(Function(j) j.AnoCurricular = 14).EnvioAberto = True
                                        End Sub), "Catarina Luís Vieira")
            Assert.True(f.btCondicionalSecundario.Visible)
            f.btCondicionalSecundario.PerformClick()
            Assert.Equal({280, 278}, NaCentral(9).LinhasCandidatura.OrderBy(Function(l) l.OrdemPreferencia).Select(Function(l) l.CodigoCurso))
            Assert.Equal(2, f.dgEscolas.Rows.Count)
            Assert.False(f.btCondicionalSecundario.Visible)
        Finally
            Ambiente.Executa("basico", "UPDATE C_Curso SET Codigo_Interno = 278 WHERE Codigo_Interno = 635")
        End Try
    End Sub

    <Fact>
    Public Sub AcrescentaOpcaoCondicionalParaOJIQueFrequenta()
        ' GereCondicional offers it for a child of 5 on 15 September who turns 6 by 1 January, with no first preference but
        ' a vocational one (the grid lists only applications with a first preference): such an application is added,
        ' a copy of Beatriz's header (same school, group and addresses) for another child and line.
        Dim f = Abre(Candidatos(5, Sub(a)
                                       Dim c As New CandidaturaCab
                                       For Each p In GetType(CandidaturaCab).GetProperties().Where(Function(x) x.CanWrite)
                                           p.SetValue(c, p.GetValue(a.Candidatura(1)))
                                       Next
                                       c.Id = 9101 : c.NumeroDeIdentificacao = "CC 399999990ZZ9" : c.NomeAluno = "Vasco Condicional Teste"
                                       c.DataNascimento = New Date(2015, 11, 20) : c.IdMatriculaDoPortal = "20219101"
                                       c.LinhasCandidatura = New List(Of CandidaturaLinha) From {New CandidaturaLinha With {
                                           .Id = 9201, .AnoCurricular = 5, .OrdemPreferencia = 1, .CodigoEscola = 343902,
                                           .CodigoAgrupamento = 172376, .CodigoMunicipio = 1110, .CodigoCurso = 521, .CursoProfissional = True}}
                                       a.Candidaturas.Add(c)
                                   End Sub), "Vasco Condicional Teste")
        Assert.True(f.btCondicional.Visible)
        f.btCondicional.PerformClick()
        Dim nova = NaCentral(9101).LinhasCandidatura.Single(Function(l) l.OrdemPreferencia = 2)
        Assert.Equal({1, 480, 343903}, {nova.AnoCurricular, nova.CodigoCurso, nova.CodigoEscola})
        Assert.Equal(2, f.dgEscolas.Rows.Count)
        Assert.Equal("JI Teste", f.dgEscolas.Rows(1).Cells(f.dgtEscola.Index).Value)
        Assert.Equal("FICHA DE CANDIDATURA PARA 2021/2022", f.Text)
    End Sub
End Class
