Imports InovarSisoDal.CentralCandidaturas

''' <summary>Rules the program's screens and lists rest on, through the project's own classes.</summary>
Public Class RegrasTests

    Private Shared Function Linha(ordem As Integer, municipio As Integer, agrupamento As Integer) As CandidaturaLinha
        Return New CandidaturaLinha With {.OrdemPreferencia = ordem, .CodigoMunicipio = municipio, .CodigoAgrupamento = agrupamento}
    End Function

    Private Shared Function Candidatura(nome As String, ParamArray linhas As CandidaturaLinha()) As CandidaturaCab
        Dim c As New CandidaturaCab With {.NomeAluno = nome, .NomeEncEduc = "EE de " & nome, .NumeroDeIdentificacao = "CC " & nome.Length}
        c.LinhasCandidatura.AddRange(linhas)
        Return c
    End Function

    ''' <summary>
    ''' CandidaturasInterMunicipaisController: an outside line is incoming when the next preference is in this group and
    ''' outgoing when the previous one is; the names come from the ministry tables (an unknown group by its code, municipality
    ''' 0 as "Indeterminado"); applications without an outside line are left out, and with none at all both lists stay Nothing.
    ''' </summary>
    <Fact>
    Public Sub CandidaturasIntermunicipaisSeparamEntradasESaidas()
        Ambiente.Garantir()
        Dim lista = New List(Of CandidaturaCab) From {
            Candidatura("Entra", Linha(1, 1106, 999001), Linha(2, 1110, 172376)),
            Candidatura("Sai", Linha(1, 1110, 172376), Linha(2, 1106, 999001), Linha(3, 0, 123)),
            Candidatura("Passa ao lado", Linha(1, 1110, 172431), Linha(2, 1106, 999001)),
            Candidatura("Fica", Linha(1, 1110, 172376), Linha(2, 1110, 172431))}
        Dim ctrl As New CandidaturasInterMunicipaisController(lista, 1110, 172376)

        Dim entra = ctrl.CandidaturasDeFora.Single()
        Assert.Equal({"Entra", "EE de Entra", "CC 5", "1", "Municipio Vizinho", "Agrupamento de Escolas Vizinho"},
                     {entra.NomeAluno, entra.NomeEncarregado, entra.NrsIdetificacao, entra.OrdemPreferencia, entra.MunicipioFora, entra.AgrupamentoFora})
        Dim sai = ctrl.CandidaturasParaFora.Single()
        Assert.Equal({"Sai", "2", "Municipio Vizinho", "Agrupamento de Escolas Vizinho"}, {sai.NomeAluno, sai.OrdemPreferencia, sai.MunicipioFora, sai.AgrupamentoFora})

        Dim indeterminado As New CandidaturasInterMunicipaisController(
            {Candidatura("Sem município", Linha(1, 1110, 172376), Linha(2, 0, 123))}.ToList(), 1110, 172376)
        Assert.Equal({"Indeterminado", "Agrupamento: 123"},
                     {indeterminado.CandidaturasParaFora.Single().MunicipioFora, indeterminado.CandidaturasParaFora.Single().AgrupamentoFora})

        Dim nenhuma As New CandidaturasInterMunicipaisController({lista(3)}.ToList(), 1110, 172376)
        Assert.Null(nenhuma.CandidaturasDeFora)
        Assert.Null(nenhuma.CandidaturasParaFora)
    End Sub

    ''' <summary>
    ''' CandidaturasController.getCandidaturas matches each application with last year's enrolment: a CC or BI number on its
    ''' first 8 characters ("CC 310000032ZZ3" is the local "31000003 2 ZZ3"), any other document whole; the local process
    ''' number is taken, and a number with no enrolment (Ana's passport: she was enrolled in the vocational school) is hidden.
    ''' </summary>
    <Fact>
    Public Sub NumerosDeIdentificacaoEncontramAMatriculaAnterior()
        Ambiente.Garantir()
        Dim quinto = New CandidaturasController().getCandidaturas(9)
        For Each par In {Tuple.Create("Inês Conceição Gonçalves", 1003), Tuple.Create("Rui Pedro Antunes", 1004), Tuple.Create("Diogo Ferreira Lopes", 1005)}
            Dim c = quinto.Single(Function(x) x.NomeAluno = par.Item1)
            Assert.Equal(par.Item2, c.Processo)
            Assert.False(SharedFunctions.ProcessoOculto(c.NumeroDeIdentificacao), c.NumeroDeIdentificacao)
        Next
        Dim decimo = New CandidaturasController().getCandidaturas(14)
        Assert.False(SharedFunctions.ProcessoOculto(decimo.Single(Function(x) x.NomeAluno = "Catarina Luís Vieira").NumeroDeIdentificacao))
        Assert.True(SharedFunctions.ProcessoOculto("PA P1234567"))
    End Sub

    ''' <summary>
    ''' The age rules of CentralCandidaturasService: the age on 15 September (or 31 December) of the year after the given
    ''' school year, counted in whole years; a pre-school child who is 6 by 15 September is proposed for the 1st year, a
    ''' younger one stays in pre-school (Beatriz, born 10-03-2015, and Tomás, born 01-06-2016, enrolled in 2020).
    ''' </summary>
    <Fact>
    Public Sub IdadesDecidemOAnoDaCandidaturaDeContinuacao()
        Ambiente.Garantir()
        Assert.Equal(6, CentralCandidaturasService.IdadeEm15DeSetembro(#9/15/2015#, 2020))
        Assert.Equal(5, CentralCandidaturasService.IdadeEm15DeSetembro(#9/16/2015#, 2020))
        Assert.Equal(6, CentralCandidaturasService.IdadeEm31DeDezembro(#12/31/2015#, 2020))
        Assert.Equal(5, CentralCandidaturasService.IdadeEm31DeDezembro(#1/1/2016#, 2020))

        Dim pre = CentralCandidaturasService.DaCandidaturasAlunosReprovados(2020, 172376, 1)
        Assert.Equal(5, pre.Single(Function(c) c.NomeAluno = "Beatriz Sousa Martins").LinhasCandidatura.Single().AnoCurricular)
        Assert.Equal(1, pre.Single(Function(c) c.NomeAluno = "Tomás Conceição Gonçalves").LinhasCandidatura.Single().AnoCurricular)
    End Sub

    ''' <summary>The short school and course names the offers combo shows (UiExtensions).</summary>
    <Fact>
    Public Sub NomesReduzidosDasOfertas()
        Assert.Equal("JI Teste", UiExtensions.ReduzNomeEscolaMunicipio("Jardim de Infância Teste", "Municipio Teste"))
        Assert.Equal("EBI da Vila", UiExtensions.ReduzNomeEscolaMunicipio("Escola Básica Integrada da Vila, Municipio Teste", "Municipio Teste"))
        Assert.Equal("ES do Vale", UiExtensions.ReduzNomeEscolaMunicipio("Escola Secundária do Vale", "Municipio Teste"))
        Assert.Equal("EB n.º 1 Teste, Outro", UiExtensions.ReduzNomeEscolaMunicipio("Escola Básica n.º 1 Teste, Outro", "Municipio Teste"))
        Assert.Equal("Ciências e Tecnologias", UiExtensions.ReduzNomeCursoMunicipio("Ensino Secundário, Ciências e Tecnologias"))
        Assert.Equal("1.º Ciclo", UiExtensions.ReduzNomeCursoMunicipio("1.º Ciclo do Ensino Básico"))
        Assert.Equal("Recorrente", UiExtensions.ReduzNomeCursoMunicipio("Ensino Recorrente do Ensino Básico"))
    End Sub

    ''' <summary>
    ''' The grid helpers (UiExtensions): an empty cell leaves the sort to the grid, line 15 of 10 a page is on page 2, a
    ''' hidden column stays out of the table row by row.
    ''' </summary>
    <Fact>
    Public Sub GrelhasOrdenamPaginamEPassamATabela()
        Dim dg As New Gizmox.WebGUI.Forms.DataGridView With {.AllowUserToAddRows = False, .UseInternalPaging = True, .ItemsPerPage = 10}
        dg.Columns.Add(New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn With {.Name = "Id", .Visible = False})
        dg.Columns.Add(New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn With {.Name = "Nome"})
        dg.Rows.Add(7, "Ana")
        Dim porInteiro As New DataGridViewSortCompareEventArgs(dg.Columns(0), Nothing, 3, 0, 1)
        UiExtensions.SortCompareInt(dg, porInteiro)
        Dim porData As New DataGridViewSortCompareEventArgs(dg.Columns(0), "01-02-2020", Nothing, 0, 1)
        UiExtensions.SortCompareDate(dg, porData)
        Assert.False(porInteiro.Handled OrElse porData.Handled)

        dg.SetPage(15)
        Assert.Equal(2, dg.CurrentPage)
        Assert.Equal({"Ana"}, dg.ToDataTable(False).Rows(0).ItemArray)
    End Sub

    ''' <summary>
    ''' The combo helpers (UiExtensions): the same number chosen again is skipped, a grid's combo value with an apostrophe
    ''' finds its row, and a combo bound to a list gives the fallback.
    ''' </summary>
    <Fact>
    Public Sub CombosRepetemEProcuramValores()
        Dim dt As New DataTable
        dt.Columns.Add("Key", GetType(Integer))
        dt.Rows.Add(5)
        Dim cmb As New Gizmox.WebGUI.Forms.ComboBox With {.BindingContext = New BindingContext(), .DataSource = dt, .ValueMember = "Key"}
        Assert.False(cmb.SkipSelectedValueChanged(Of Integer)())
        Assert.True(cmb.SkipSelectedValueChanged(Of Integer)())

        Dim nomes As New DataTable
        nomes.Columns.Add("Key", GetType(String)) : nomes.Columns.Add("Value", GetType(String))
        nomes.Rows.Add("O'Neil", "Irlanda")
        Dim lista = New Dictionary(Of String, String) From {{"O'Neil", "Irlanda"}}.ToList()
        Dim dg As New Gizmox.WebGUI.Forms.DataGridView With {.AllowUserToAddRows = False}
        Dim porTabela As New DataGridViewComboBoxColumn With {.DataSource = nomes, .ValueMember = "Key", .DisplayMember = "Value"}
        Dim porLista As New DataGridViewComboBoxColumn With {.DataSource = lista, .ValueMember = "Key", .DisplayMember = "Value"}
        dg.Columns.AddRange(porTabela, porLista)
        dg.Rows.Add("O'Neil", "O'Neil")
        Assert.Equal("Irlanda", UiExtensions.GetSelectedItem(dg.Rows(0), porTabela, "Value", "?"))
        Assert.Equal("?", UiExtensions.GetSelectedItem(dg.Rows(0), porLista, "Value", "?"))
        Dim cmbLista As New Gizmox.WebGUI.Forms.ComboBox With {.BindingContext = New BindingContext(), .DataSource = lista, .ValueMember = "Key", .DisplayMember = "Value"}
        Assert.Equal("?", cmbLista.GetDisplayValue("O'Neil", "?"))
    End Sub

    ''' <summary>
    ''' The text and value helpers (UiExtensions): a long text splits into pieces that join back whole, cutting after a
    ''' full stop where the rest still fits; a database null in the first row gives the fallback.
    ''' </summary>
    <Fact>
    Public Sub TextosPartidosEValoresConvertidos()
        Assert.Equal({"abcde", "fg.", " hijk"}, "abcdefg. hijk".MidToList(5))
        Dim dt As New DataTable
        dt.Columns.Add("N", GetType(Integer))
        dt.Rows.Add(DBNull.Value)
        Assert.Equal(-1, dt.Select().TryFirstCell("N", -1))
    End Sub
End Class
