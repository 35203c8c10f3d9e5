Imports System.Reflection
Imports InovarSisoDal.CentralCandidaturas
Imports RestSharp

''' <summary>
''' Options 2, 6, 7 and 8 of MenuCM's options combo: complaints, the comparator, the mass school change and the
''' continuation applications. Tests that need applications send their own, in a curricular year the seed leaves empty.
''' </summary>
Public Class OpcoesTests

    ''' <summary>Sends an application of the portal (id T-document) as the program does (CentralCandidaturasService.EnviaCandidaturasV2).</summary>
    Private Shared Function Envia(nome As String, documento As String, ParamArray linhas As CandidaturaLinha()) As String
        Dim c As New CandidaturaCab With {.NomeAluno = nome, .NumeroDeIdentificacao = documento, .AnoLetivo = 2021, .CodigoMunicipio = 1110,
                                          .IdMatriculaDoPortal = "T-" & documento, .ImportadaDoPortal = True,
                                          .DataNascimento = New Date(2010, 3, 1)}
        c.LinhasCandidatura.AddRange(linhas)
        Return CentralCandidaturasService.EnviaCandidaturasV2(1110, 172376, {c}.ToList, 2021, "teste", Nothing).Single().Value
    End Function

    Private Shared Function Opcao(ordem As Integer, anoC As Integer, escola As Integer, agrupamento As Integer, curso As Integer) As CandidaturaLinha
        Return New CandidaturaLinha With {.OrdemPreferencia = ordem, .AnoCurricular = anoC, .CodigoEscola = escola, .CodigoAgrupamento = agrupamento,
                                          .CodigoMunicipio = 1110, .CodigoCurso = curso, .AnoLetivo = 2021}
    End Function

    ''' <summary>A request of the neighbouring group 172431 (Agrupamento de Escolas do Vale) to the central.</summary>
    Private Shared Function PeloVale(metodo As Method, caminho As String, cabecalhos As Dictionary(Of String, String), Optional corpo As Object = Nothing) As IRestResponse
        Dim req As New RestRequest(caminho, metodo)
        req.AddHeader("apikey", "chave-172431")
        req.AddHeader("AnoLetivo", "2021")
        For Each h In cabecalhos
            req.AddHeader(h.Key, h.Value)
        Next
        If corpo IsNot Nothing Then req.AddJsonBody(corpo)
        Return New RestClient(SharedFunctions.GetUrlCentral()).Execute(req)
    End Function

    Private Shared Function DoAno(anoC As Integer, nome As String) As CandidaturaCab
        Return New CandidaturasController().getCandidaturas(anoC).FirstOrDefault(Function(c) c.NomeAluno = nome)
    End Function

    ''' <summary>
    ''' Option 2: two complaints of the Vale group against our school are listed; the application is opened from the
    ''' first (its card loads though the application has no postal codes), that one is accepted (the área moves to the
    ''' claimant's school) and the other contested.
    ''' </summary>
    <Fact>
    Public Sub ReclamacoesListaAceitaContestaEAbreACandidatura()
        Dim menu = Ambiente.AbreMenu()
        Dim linhaNossa = Opcao(2, 12, 343901, 172376, 277)
        linhaNossa.SitInfluenciaMoradaResidenciaEncEduc = 1
        linhaNossa.SitInfluenciaMoradaAluno = 1
        Assert.Contains("sucesso", Envia("Alice Reclamada Silva", "CC 39100001 1 ZZ1", Opcao(1, 12, 344001, 172431, 277), linhaNossa))
        For Each tipo In {"SetReclamacaoResidenciaEE", "SetReclamacaoResidenciaAluno"}
            Dim r = PeloVale(Method.GET, "/api/areasinfluencia/" & tipo, New Dictionary(Of String, String) From {
                             {"CodigoEscola", "344001"}, {"NumeroDeIdentificacao", "CC 39100001 1 ZZ1"}, {"AnoCurricular", "12"}})
            Assert.Equal(200, CInt(r.StatusCode))
        Next
        Dim alice = DoAno(12, "Alice Reclamada Silva")

        menu.cmbOpcoes.SelectedIndex = 2
        Dim form = Ambiente.Aberto(Of JReclamacao)()
        Assert.Equal(2, form.dg.Rows.Cast(Of DataGridViewRow).Count(Function(r) CStr(r.Cells(1).Value) = "Alice Reclamada Silva"))
        Dim primeira = Ambiente.Linha(form.dg, 1, "Alice Reclamada Silva")
        Assert.Equal("Agrupamento de Escolas do Vale" & vbNewLine & "Escola Secundária do Vale", form.dg.Rows(primeira).Cells(3).Value)

        Ambiente.Clica(form.dg, form.colConsultar.Index, primeira)
        Dim ficha = Ambiente.Aberto(Of JMunicipiosFichaDeCandidatura)()
        Assert.Equal(alice.Id, ficha.candidatura.Id)
        ficha.Close()

        Ambiente.Clica(form.dg, form.colAceitar.Index, Ambiente.Linha(form.dg, 1, "Alice Reclamada Silva"))
        Ambiente.Clica(form.dg, form.colManter.Index, Ambiente.Linha(form.dg, 1, "Alice Reclamada Silva"))
        Assert.DoesNotContain(form.dg.Rows.Cast(Of DataGridViewRow), Function(r) CStr(r.Cells(1).Value) = "Alice Reclamada Silva")
        Assert.DoesNotContain(New ReclamacaoController().Reclamacoes, Function(r) r.Nome = "Alice Reclamada Silva")

        ' accepted: the área of the guardian's residence went to the claimant's school; contested: the pupil's stays
        alice = New CandidaturasController().getCandidaturaByID(alice.Id)
        Assert.Equal({1, 0}, alice.LinhasCandidatura.OrderBy(Function(l) l.OrdemPreferencia).Select(Function(l) l.SitInfluenciaMoradaResidenciaEncEduc))
        Assert.Equal({2, 1}, alice.LinhasCandidatura.OrderBy(Function(l) l.OrdemPreferencia).Select(Function(l) l.SitInfluenciaMoradaAluno))
        Ambiente.FechaTudo()
    End Sub

    ''' <summary>
    ''' A decision the central never received (it cannot be reached) keeps the row. A complaint the claimant withdrew
    ''' after the list was read: the central refuses the decision, the row stays and the área stays with our school.
    ''' </summary>
    <Fact>
    Public Sub ReclamacaoRetiradaNaoSaiDaLista()
        Dim menu = Ambiente.AbreMenu()
        Dim linhaNossa = Opcao(2, 12, 343901, 172376, 277)
        linhaNossa.SitInfluenciaMoradaResidenciaEncEduc = 1
        Envia("Bruno Retirado Sousa", "CC 39100002 2 ZZ2", Opcao(1, 12, 344001, 172431, 277), linhaNossa)
        Dim pedido = New Dictionary(Of String, String) From {{"CodigoEscola", "344001"}, {"NumeroDeIdentificacao", "CC 39100002 2 ZZ2"}, {"AnoCurricular", "12"}}
        PeloVale(Method.GET, "/api/areasinfluencia/SetReclamacaoResidenciaEE", pedido)
        menu.cmbOpcoes.SelectedIndex = 2
        Dim form = Ambiente.Aberto(Of JReclamacao)()
        Ambiente.Central.Stop()
        Ambiente.Clica(form.dg, form.colAceitar.Index, Ambiente.Linha(form.dg, 1, "Bruno Retirado Sousa"))
        Ambiente.Central.Start()
        Assert.Contains("Bruno Retirado Sousa", Nomes(form.dg, 1))
        Assert.Equal(200, CInt(PeloVale(Method.GET, "/api/reclamacao/RemoveAreaInfluenciaEReclamacaoResidenciaEE", pedido).StatusCode))

        Ambiente.Clica(form.dg, form.colAceitar.Index, Ambiente.Linha(form.dg, 1, "Bruno Retirado Sousa"))
        Assert.Contains("Bruno Retirado Sousa", Nomes(form.dg, 1))
        Dim bruno = DoAno(12, "Bruno Retirado Sousa")
        Assert.Equal({0, 1}, bruno.LinhasCandidatura.OrderBy(Function(l) l.OrdemPreferencia).Select(Function(l) l.SitInfluenciaMoradaResidenciaEncEduc))
        Ambiente.FechaTudo()
    End Sub

    Private Shared Function Nomes(dg As DataGridView, coluna As Integer) As List(Of String)
        Return dg.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(coluna).Value)).ToList()
    End Function

    Private Shared Sub FechaReclamacoes()
        For Each f In Application.OpenForms.OfType(Of JReclamacao)().ToList()
            f.Close()
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>Picks the year in the menu, closes the complaints that open by themselves and takes option 8.</summary>
    Private Shared Function Opcao8(menu As MenuCM, idAno As Integer) As JGerarCandidaturasRepetentes
        Ambiente.EscolheAno(menu, idAno)
        FechaReclamacoes()
        menu.cmbOpcoes.SelectedIndex = 8
        Return Ambiente.Aberto(Of JGerarCandidaturasRepetentes)()
    End Function

    Private Shared Function Celula(dg As DataGridView, linha As String, coluna As Integer) As DataGridViewCell
        Return dg.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = linha).Cells(coluna)
    End Function

    ''' <summary>
    ''' Option 6: the 9.º ano's offers, the applicants of one (gone once another school is picked), both ticked and compared; the criteria matrix has
    ''' a column per pupil, its values coloured for and against.
    ''' </summary>
    <Fact>
    Public Sub ComparaCandidaturasDeUmaOferta()
        Dim menu = Ambiente.AbreMenu()
        Dim eva = Opcao(1, 13, 343901, 172376, 277)
        eva.TemIrmaosNaEscola = True
        Assert.Contains("sucesso", Envia("Eva Comparada Eanes", "CC 39200001 1 ZZ1", eva))
        Assert.Contains("sucesso", Envia("Filipe Comparado Faria", "CC 39200002 2 ZZ2", Opcao(1, 13, 343902, 172376, 277), Opcao(2, 13, 343901, 172376, 277)))
        Ambiente.EscolheAno(menu, 13)
        FechaReclamacoes()
        menu.cmbOpcoes.SelectedIndex = 6
        Dim form = Ambiente.Aberto(Of JSeleccaoDeCandidaturasComparacao)()
        form.cmbEscolas.SelectedValue = 343901
        Assert.Equal("3.º Ciclo do Ensino Básico", form.cmbCurso.GetItemText(form.cmbCurso.Items(1)))
        form.cmbCurso.SelectedValue = 277
        Assert.Equal({"Eva Comparada Eanes", "Filipe Comparado Faria"}, Nomes(form.dgCandidaturas, 0))
        Assert.Equal({"1.ª", "2.ª"}, Nomes(form.dgCandidaturas, 2))
        ' another school (Filipe's first preference): the first school's rows go
        form.cmbEscolas.SelectedValue = 343902
        Assert.Equal(0, form.dgCandidaturas.Rows.Count)
        form.cmbEscolas.SelectedValue = 343901
        form.cmbCurso.SelectedValue = 277
        For Each r As DataGridViewRow In form.dgCandidaturas.Rows
            r.Cells(form.colSelCan.Index).Value = True
        Next
        CType(form.Controls.Find("btnComprar", True)(0), Button).PerformClick()

        Dim matriz = Ambiente.Aberto(Of JComparadorCandidaturas)().dgComparador
        Assert.Equal({"Critérios", "Eva Comparada Eanes", "Filipe Comparado Faria"}, matriz.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText))
        Dim irmaos = {Celula(matriz, "Irmãos a frequentar o estabelecimento", 1), Celula(matriz, "Irmãos a frequentar o estabelecimento", 2)}
        Assert.Equal({"Sim", "Não"}, irmaos.Select(Function(c) CStr(c.Value)))
        Assert.Equal({Drawing.Color.LightGreen, Drawing.Color.LightPink}, irmaos.Select(Function(c) c.Style.BackColor))
        Assert.Equal({"1.º", "2.º"}, {CStr(Celula(matriz, "Posição relativa", 1).Value), CStr(Celula(matriz, "Posição relativa", 2).Value)})
        Ambiente.FechaTudo()
    End Sub

    ''' <summary>
    ''' Option 7 from the applications tab: the applications at the origin school are listed, all ticked and moved
    ''' to another school of the group; the tab reloads. One of them was sent by another group.
    ''' </summary>
    <Fact>
    Public Sub MudaAEscolaDeVariasCandidaturas()
        Dim menu = Ambiente.AbreMenu()
        Assert.Contains("sucesso", Envia("Carla Mudada Costa", "CC 39300001 1 ZZ1", Opcao(1, 7, 343902, 172376, 521)))
        Dim daniel As New CandidaturaCab With {.NomeAluno = "Daniel Mudado Dias", .NumeroDeIdentificacao = "CC 39300002 2 ZZ2", .AnoLetivo = 2021,
                                               .IdMatriculaDoPortal = "V-39300002", .ImportadaDoPortal = True,
                                               .CodigoMunicipio = 1110, .DataNascimento = New Date(2013, 2, 2)}
        daniel.LinhasCandidatura.AddRange({Opcao(1, 7, 344002, 172431, 521), Opcao(2, 7, 343902, 172376, 521)})
        Assert.Equal(200, CInt(PeloVale(Method.POST, "/api/candidaturas/NovaCandidatura", New Dictionary(Of String, String), daniel).StatusCode))
        Ambiente.EscolheAno(menu, 7)
        FechaReclamacoes()
        EnsinoBasico.MyMsg.Mostradas.Clear()

        menu.cmbOpcoes.SelectedIndex = 7
        Dim form = Ambiente.Aberto(Of JMudancaDeEscolaEmMass)()
        Assert.Equal({"Escola Básica n.º 1 Teste"}, form.cmbEscola.Items.Cast(Of Object).Select(Function(x) form.cmbEscola.GetItemText(x)))
        form.cmbEscola.SelectedValue = 343902
        Assert.Equal({"Carla Mudada Costa", "Daniel Mudado Dias"}, Nomes(form.DG, 2))
        Assert.Equal({"1", "2"}, Nomes(form.DG, 3))
        form.cmbEscolaDestino.SelectedValue = 343901
        form.ckbAll.Checked = True
        form.btGuardar.PerformClick()
        Assert.True(Ambiente.Espera(Function() form.IsDisposed))
        Application.DoEvents()
        Assert.Equal({"Alterações enviadas com sucesso."}, EnsinoBasico.MyMsg.Mostradas)

        Dim separador = CType(menu.TabCandidatos.Controls(0), MunicipiosCentralMatriculas)
        Assert.Equal({"Carla Mudada Costa", "Daniel Mudado Dias"}, Nomes(separador.dgMatriculas, 1))
        Dim movidas = New CandidaturasController().getCandidaturas(7).Where(Function(c) c.NomeAluno.Contains("Mudad")).OrderBy(Function(c) c.NomeAluno)
        Assert.Equal({"1:343901/172376", "1:344002/172431 2:343901/172376"},
                     movidas.Select(Function(c) String.Join(" ", c.LinhasCandidatura.Select(Function(l) $"{l.OrdemPreferencia}:{l.CodigoEscola}/{l.CodigoAgrupamento}"))))
        Ambiente.FechaTudo()
    End Sub

    ''' <summary>
    ''' Option 7 acts on the tab in view: nothing on the leaving tab; on the continuation tab, its own
    ''' applications (Leonor's continuation application of the 2.º ano, second preference at the Escola Básica n.º 1),
    ''' and nothing is changed until a destination is chosen.
    ''' </summary>
    <Fact>
    Public Sub MudancaDeEscolaSegueOSeparador()
        Dim menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, 6)
        FechaReclamacoes()
        menu.TabControl1.SelectedTab = menu.tabAlunoSaida
        menu.cmbOpcoes.SelectedIndex = 7
        Application.DoEvents()
        Assert.Empty(Application.OpenForms.OfType(Of JMudancaDeEscolaEmMass)())

        menu.TabControl1.SelectedTab = menu.tabAlunosContinuacao
        menu.cmbOpcoes.SelectedIndex = 7
        Dim form = Ambiente.Aberto(Of JMudancaDeEscolaEmMass)()
        form.cmbEscola.SelectedValue = 343902
        Assert.Equal({"Leonor Matos Fonseca"}, Nomes(form.DG, 2))
        Assert.Equal({"2"}, Nomes(form.DG, 3))
        ' no destination chosen: nothing is sent
        EnsinoBasico.MyMsg.Mostradas.Clear()
        form.btGuardar.PerformClick()
        Assert.Equal({"Não selecionou uma escola destino."}, EnsinoBasico.MyMsg.Mostradas)
        Assert.False(form.IsDisposed)
        Ambiente.FechaTudo()
    End Sub

    ''' <summary>
    ''' Option 8 for the 1.º ano: last year's pupils of that year who did not pass are listed (Gonçalo; Leonor
    ''' passed), filtered by name and by ID number, all ticked and their continuation applications created; the tabs reload and say how
    ''' many were sent.
    ''' </summary>
    <Fact>
    Public Sub CriaCandidaturasDeContinuacao()
        Dim menu = Ambiente.AbreMenu()
        EnsinoBasico.MyMsg.Mostradas.Clear()
        Dim form = Opcao8(menu, 5)
        Assert.Equal({"Gonçalo Lemos Barros"}, Nomes(form.DG, 0))
        Assert.Equal({"1017", "CC 31000017", "Sim", "1.º Ano, Ensino Básico"}, Enumerable.Range(1, 4).Select(Function(i) CStr(form.DG.Rows(0).Cells(i).Value)))
        form.txtFiltro.Text = "ninguem"
        form.btnFiltro.PerformClick()
        Assert.Equal(0, form.DG.Rows.Count)
        form.txtFiltro.Text = "31000017"
        form.btnFiltro.PerformClick()
        Assert.Equal(1, form.DG.Rows.Count)
        form.txtFiltro.Text = "barros"
        form.btnFiltro.PerformClick()
        Assert.Equal(1, form.DG.Rows.Count)
        form.ckbAll.Checked = True
        form.btnGuardar.PerformClick()
        Assert.True(Ambiente.Espera(Function() form.IsDisposed))
        Application.DoEvents()
        Assert.Equal("Candidaturas enviadas com sucesso : 1", EnsinoBasico.MyMsg.Mostradas.Last())
        Dim continuacao = CType(menu.tabAlunosContinuacao.Controls(0), MenuAlunosQueContinuam)
        Assert.Contains("Gonçalo Lemos Barros", Nomes(continuacao.DG, 0))
        Dim goncalo = New CandidaturasController().getCandidaturas(5).Single(Function(c) c.NumeroDeIdentificacao = "CC 31000017")
        Assert.Equal({1017, 343902}, {goncalo.Processo, goncalo.CodigoEscolaAnoAnterior})
        Assert.Equal("1:5:343902/172376/521", String.Join(" ", goncalo.LinhasCandidatura.Select(Function(l) $"{l.OrdemPreferencia}:{l.AnoCurricular}:{l.CodigoEscola}/{l.CodigoAgrupamento}/{l.CodigoCurso}")))
        Ambiente.FechaTudo()
    End Sub

    ''' <summary>Option 8 for the 5.º ano: Diogo did not pass, but his portal application ("CC 310000054ZZ5", his school's "CC 31000005") exists.</summary>
    <Fact>
    Public Sub CandidaturasDeContinuacaoSemQuemJaTemCandidatura()
        Assert.DoesNotContain("Diogo Ferreira Lopes", Nomes(Opcao8(Ambiente.AbreMenu(), 9).DG, 0))
        Ambiente.FechaTudo()
    End Sub

    ''' <summary>Option 8 for the 12.º ano: Pedro passed it and has no next year; a made-up pupil who failed it is listed.</summary>
    <Fact>
    Public Sub CandidaturasDeContinuacaoDo12AnoSoDeQuemReprovou()
        Ambiente.Garantir()
        Ambiente.Executa("ident", "INSERT INTO I_IdentAluno (PK_IdentAluno, NumeroProcesso, Nome, Residencia, Id_Codigo_Postal, Nascimento, Id_TipoDocIdent, OutroDocIdent, NFiscal) " &
                         "VALUES (18, 1018, 'Tiago Reprovado Teste', 'Rua Direita, 2', 1, '2003-05-05 00:00:00', 5, '31000018 7 ZY9', 271000018)")
        Ambiente.Executa("basico", "INSERT INTO M_Matricula (PK_Matricula, FK_Aluno, FK_Turma, FK_Nivel, CEI, ReduzTurma, FK_EncarregadoEducacao, TransitaExtenso, FK_SituacaoDaMatricula, EscalaoAbonoFamilia, EscalaoAse, DataMatricula) " &
                         "VALUES (18, 18, 106, 16, 0, 0, 9, 'Não Concluiu', 1, 0, '', '2020-07-08 00:00:00'); INSERT INTO M_AvaliacaoMatriculaTurma VALUES (5, 18, 106, 2)")
        Try
            Assert.Equal({"Tiago Reprovado Teste"}, Nomes(Opcao8(Ambiente.AbreMenu(), 16).DG, 0))
        Finally
            Ambiente.Executa("basico", "DELETE FROM M_AvaliacaoMatriculaTurma WHERE PK_AvaliacaoMatriculaTurma = 5; DELETE FROM M_Matricula WHERE PK_Matricula = 18")
            Ambiente.Executa("ident", "DELETE FROM I_IdentAluno WHERE PK_IdentAluno = 18")
            Ambiente.FechaTudo()
        End Try
    End Sub

    ''' <summary>
    ''' Option 8 for the 2.º ano, which Leonor leaves under a provisional id (found by her process number): the window
    ''' opens, with nobody to list. For the 10.º ano, whose sending window is closed, with Catarina's application taken
    ''' away: the central's refusal is reported.
    ''' </summary>
    <Fact>
    Public Sub CandidaturasDeContinuacaoComQuemSaiOuACentralFechada()
        Assert.Equal(0, Opcao8(Ambiente.AbreMenu(), 6).DG.Rows.Count)
        Ambiente.FechaTudo()

        Dim menu = Ambiente.AbreMenu()
        Ambiente.AlteraCentral(Sub(a) a.Candidaturas.Remove(a.Candidatura(9)))
        EnsinoBasico.MyMsg.Mostradas.Clear()
        Dim form = Opcao8(menu, 14)
        Assert.Equal({"Catarina Luís Vieira"}, Nomes(form.DG, 0))
        form.ckbAll.Checked = True
        form.btnGuardar.PerformClick()
        Assert.True(Ambiente.Espera(Function() form.IsDisposed))
        Application.DoEvents()
        Dim resultado = EnsinoBasico.MyMsg.Mostradas.Last()
        Assert.StartsWith("Candidaturas enviadas com sucesso : 0", resultado)
        Assert.Contains("CC 31000010 - Erro: o envio de candidaturas está fechado", resultado)
        Assert.DoesNotContain(New CandidaturasController().getCandidaturas(14), Function(c) c.NumeroDeIdentificacao = "CC 31000010")
        Ambiente.FechaTudo()
    End Sub
End Class
