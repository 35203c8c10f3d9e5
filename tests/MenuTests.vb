Imports System.IO
Imports System.IO.Compression
Imports System.Reflection

''' <summary>The main screen: the year, the search, the offer and filter combos, the Excel exports and the placement lists.</summary>
Public Class MenuTests

    Private Shared Function Candidatos(menu As MenuCM) As MunicipiosCentralMatriculas
        Return menu.TabCandidatos.Controls.OfType(Of MunicipiosCentralMatriculas)().Single()
    End Function

    Private Shared Function QueSaem(menu As MenuCM) As MenuAlunosQueSaem
        Return menu.tabAlunoSaida.Controls.OfType(Of MenuAlunosQueSaem)().Single()
    End Function

    Private Shared Function QueContinuam(menu As MenuCM) As MenuAlunosQueContinuam
        Return menu.tabAlunosContinuacao.Controls.OfType(Of MenuAlunosQueContinuam)().Single()
    End Function

    ''' <summary>The values of one column of a grid, row by row.</summary>
    Private Shared Function Coluna(dg As DataGridView, indice As Integer) As String()
        Return dg.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(indice).Value)).ToArray()
    End Function

    Private Shared Sub Pesquisa(menu As MenuCM, texto As String)
        menu.txtFiltro.Text = texto
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(menu.txtFiltro, {New KeyEventArgs(Keys.Enter)})
    End Sub

    <Fact>
    Public Sub EscolherOAnoPreencheOsTresSeparadoresEOZeroLimpa()
        Dim menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, 9)

        Dim cand = Candidatos(menu)
        Assert.True(menu.PAFuncionalidades.Enabled)
        Assert.Equal({"Diogo Ferreira Lopes", "Rui Pedro Antunes"}, Coluna(cand.dgMatriculas, 1))
        Assert.Equal({"1ª Opção - EB e Secundária Teste", "2ª Opção - EB e Secundária Teste"}, Coluna(cand.dgMatriculas, 4))
        Assert.Equal("N.º de candidatos: 2", cand.Label6.Text)
        Assert.Equal("Importação não realizada", cand.lblAviso.Text)
        ' Rui's first preference is a school of another municipality: he leaves.
        Assert.Equal({"Rui Pedro Antunes"}, Coluna(QueSaem(menu).DG, 0))
        Assert.Equal("N.º de alunos: 1", QueSaem(menu).lblNRegistos.Text)
        Assert.Equal({"Diogo Ferreira Lopes", "Inês Conceição Gonçalves", "Rui Pedro Antunes"}, Coluna(QueContinuam(menu).DG, 0))
        ' The pending complaint opens by itself.
        Dim reclamacoes = Ambiente.Aberto(Of JReclamacao)()
        Assert.Equal({"Diogo Ferreira Lopes"}, Coluna(reclamacoes.dg, 1))

        Ambiente.EscolheAno(menu, 5)
        Assert.Equal("Última importação a 10-05-2021 10:30", cand.lblAviso.Text)
        Assert.Equal({"Beatriz Sousa Martins"}, Coluna(cand.dgMatriculas, 1))

        menu.cmbAno.SelectedIndex = 0
        Application.DoEvents()
        Assert.False(menu.PAFuncionalidades.Enabled)
        Assert.Equal(0, cand.dgMatriculas.Rows.Count)
        Assert.Equal(0, QueSaem(menu).DG.Rows.Count)
        Assert.Equal(0, QueContinuam(menu).DG.Rows.Count)
    End Sub

    <Fact>
    Public Sub PesquisarPorNomeProcessoOuIdNosTresSeparadoresELimpar()
        Dim menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, 9)
        ' The box starts with the watermark, which is no search.
        menu.btnFiltro.PerformClick()
        Assert.Equal(2, Candidatos(menu).dgMatriculas.Rows.Count)
        Assert.Equal(3, QueContinuam(menu).DG.Rows.Count)

        ' Rui's ID number ("BI 12345678").
        Pesquisa(menu, "12345678")
        Assert.Equal({"Rui Pedro Antunes"}, Coluna(Candidatos(menu).dgMatriculas, 1))
        Assert.Equal({"Rui Pedro Antunes"}, Coluna(QueSaem(menu).DG, 0))
        Assert.Equal({"Rui Pedro Antunes"}, Coluna(QueContinuam(menu).DG, 0))

        ' Whole words, OR-ed, accents ignored: a process number and a name.
        menu.txtFiltro.Text = "1005 Inês"
        menu.btnFiltro.PerformClick()
        Assert.Equal({"Diogo Ferreira Lopes"}, Coluna(Candidatos(menu).dgMatriculas, 1))
        Assert.Equal({"Diogo Ferreira Lopes", "Inês Conceição Gonçalves"}, Coluna(QueContinuam(menu).DG, 0))
        Assert.Empty(Coluna(QueSaem(menu).DG, 0))

        menu.btnLimpar.PerformClick()
        Assert.Equal("", menu.txtFiltro.Text)
        Assert.Equal(2, Candidatos(menu).dgMatriculas.Rows.Count)
        Assert.Equal(1, QueSaem(menu).DG.Rows.Count)
        Assert.Equal(3, QueContinuam(menu).DG.Rows.Count)
    End Sub

    <Fact>
    Public Sub QuemSaiComIdProvisorioSePesquisaEAbreSoDeLeitura()
        Dim menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, 6)
        ' Leonor applied under a provisional id ("CI 1"): she is found by her process number.
        Assert.Equal({"Leonor Matos Fonseca"}, Coluna(QueSaem(menu).DG, 0))
        Pesquisa(menu, "1012")
        Assert.Equal({"Leonor Matos Fonseca"}, Coluna(QueSaem(menu).DG, 0))
        ' The other tabs hide the process of a provisional id.
        Assert.Equal(0, Candidatos(menu).dgMatriculas.Rows.Count)
        ' A double click opens that application read-only.
        Ambiente.Clica(QueSaem(menu).DG, 0, 0, duplo:=True)
        Dim f = Ambiente.Aberto(Of JMunicipiosFichaDeCandidatura)()
        Assert.Equal("Leonor Matos Fonseca", f.txtNomeAluno.Text)
        Assert.False(f.Enabled)
    End Sub

    <Fact>
    Public Sub QuemSaiComCartaoDeCidadaoDoPortalTambemSeLista()
        Dim menu = Ambiente.AbreMenu()
        ' Inês's first preference moves to the Vale group: the central counts her ("CC 310000032ZZ3") among those
        ' leaving, and her school has "31000003 2 ZZ3".
        Ambiente.AlteraCentral(Sub(a)
                                   a.Candidatura(3).LinhasCandidatura(0).CodigoEscola = 344002
                                   a.Candidatura(3).LinhasCandidatura(0).CodigoAgrupamento = 172431
                               End Sub)
        Ambiente.EscolheAno(menu, 9)
        Assert.Equal({"Inês Conceição Gonçalves", "Rui Pedro Antunes"}, Coluna(QueSaem(menu).DG, 0))
    End Sub

    <Fact>
    Public Sub FiltrarPorOferta()
        Dim menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, 9)
        ' Rui's row, rebuilt once his card is saved, keeps this group's line (his 2nd option), as the grid shows it.
        Anota(Candidatos(menu), "Rui Pedro Antunes").Close()

        Dim ofertas = Enumerable.Range(0, menu.cmbOfertas.Items.Count).Select(Function(i) menu.cmbOfertas.GetItemText(menu.cmbOfertas.Items(i))).ToArray()
        Assert.Equal({"<Todas as ofertas>", "EB e Secundária Teste - 2.º Ciclo"}, ofertas)

        menu.cmbOfertas.SelectedIndex = 1
        Assert.Equal({"1ª Opção - EB e Secundária Teste", "2ª Opção - EB e Secundária Teste"}, Coluna(Candidatos(menu).dgMatriculas, 4))
        ' Rui's first preference is elsewhere.
        Assert.Equal({"Diogo Ferreira Lopes", "Inês Conceição Gonçalves"}, Coluna(QueContinuam(menu).DG, 0))

        menu.cmbOfertas.SelectedIndex = 0
        Assert.Equal(3, QueContinuam(menu).DG.Rows.Count)

        ' Another year starts with every offer (other tests may add applications of the 10th year).
        menu.cmbOfertas.SelectedIndex = 1
        Ambiente.EscolheAno(menu, 14)
        Assert.Equal(0, menu.cmbOfertas.SelectedIndex)
        Assert.Contains("Sofia Ribeiro Costa", Coluna(Candidatos(menu).dgMatriculas, 1))
        Assert.Contains("Sofia Ribeiro Costa", Coluna(QueContinuam(menu).DG, 0))
    End Sub

    <Fact>
    Public Sub FiltrosDoSeparadorDeCandidaturas()
        Dim menu = Ambiente.AbreMenu()
        ' An annotation written as the card does, before the year is read.
        CentralCandidaturasService.EnviaAnotacao(7, "Falta o comprovativo de morada")
        Ambiente.EscolheAno(menu, 14)
        Dim cand = Candidatos(menu)
        Dim filtro = Function(n As Integer)
                         cand.cmbFiltros.SelectedValue = n
                         Return Coluna(cand.dgMatriculas, 1)
                     End Function

        Assert.Equal(6, cand.cmbFiltros.Items.Count)
        Assert.Equal(3, filtro(1).Length)
        Assert.Equal({"Sofia Ribeiro Costa"}, filtro(2))
        Assert.Equal({"João Conceição Gonçalves"}, filtro(3))
        ' Ana applied to this group only.
        Assert.Equal({"Ana Rita Correia"}, filtro(4))
        Assert.Equal({"João Conceição Gonçalves"}, filtro(5))
        Assert.Equal(3, filtro(0).Length)
    End Sub

    ''' <summary>Opens the pupil's card from the candidates tab and saves an annotation in it.</summary>
    Private Shared Function Anota(cand As MunicipiosCentralMatriculas, nome As String) As JMunicipiosFichaDeCandidatura
        Ambiente.Clica(cand.dgMatriculas, cand.dgtEditar.Index, Ambiente.Linha(cand.dgMatriculas, cand.dgtNome.Index, nome))
        Dim f = Ambiente.Aberto(Of JMunicipiosFichaDeCandidatura)()
        Ambiente.Invoca(f.pnlAnotacao, "OnClick", EventArgs.Empty)
        Dim c = f.Controls.OfType(Of ctrlAnotacao)().Single()
        c.txtAnotacao.Text = "Confirmar morada com o EE"
        c.btnGuardar.PerformClick()
        Application.DoEvents()
        Return f
    End Function

    <Fact>
    Public Sub OFiltroDeAnotacoesVeAAnotacaoEscritaNaFicha()
        Dim menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, 14)
        Dim cand = Candidatos(menu)
        Anota(cand, "Sofia Ribeiro Costa").Close()
        Application.DoEvents()

        cand.cmbFiltros.SelectedValue = 5
        Assert.Equal({"Sofia Ribeiro Costa"}, Coluna(cand.dgMatriculas, 1))
    End Sub

    ''' <summary>Filter 2 lists who declared NEE (Ana, without a CEI) and keeps her once her card is saved.</summary>
    <Fact>
    Public Sub OFiltroNEEMantemQuemDeclarouDepoisDeGravadaAFicha()
        Dim menu = Ambiente.AbreMenu()
        Ambiente.AlteraCentral(Sub(a) a.Candidatura(11).NEEDeclarado = True)
        Ambiente.EscolheAno(menu, 14)
        Dim cand = Candidatos(menu)
        cand.cmbFiltros.SelectedValue = 2
        Assert.Equal({"Ana Rita Correia", "Sofia Ribeiro Costa"}, Coluna(cand.dgMatriculas, 1))
        Anota(cand, "Ana Rita Correia").Close()
        Assert.Equal({"Ana Rita Correia", "Sofia Ribeiro Costa"}, Coluna(cand.dgMatriculas, 1))
    End Sub

    <Fact>
    Public Sub OsFiltrosVeemTodasAsLinhasDepoisDeAbrirUmaFicha()
        Dim menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, 5)
        Dim cand = Candidatos(menu), dg = cand.dgMatriculas
        Ambiente.Clica(dg, cand.dgtEditar.Index, 0)
        Ambiente.Aberto(Of JMunicipiosFichaDeCandidatura)().Close()
        Application.DoEvents()

        ' Beatriz's own-group line is verified, and she has two preferences.
        cand.cmbFiltros.SelectedValue = 1
        Assert.Equal(0, dg.Rows.Count)
        cand.cmbFiltros.SelectedValue = 4
        Assert.Equal(0, dg.Rows.Count)
        cand.cmbFiltros.SelectedValue = 0
        menu.cmbOfertas.SelectedIndex = 1
        Assert.Equal({"Beatriz Sousa Martins"}, Coluna(dg, 1))
    End Sub

    <Fact>
    Public Sub ExportarCandidaturasEAlunosQueSaemParaExcel()
        Dim menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, 9)
        Dim candidaturas = Ambiente.Ficheiro("Candidaturas.xls"), saem = Ambiente.Ficheiro("AlunosQueSaem.xls")

        Candidatos(menu).btExcel.PerformClick()
        menu.TabControl1.SelectedTab = menu.tabAlunoSaida
        QueSaem(menu).btExcel.PerformClick()

        Dim linhas = MiniExcelLibs.MiniExcel.Query(candidaturas, useHeaderRow:=True, excelType:=MiniExcelLibs.ExcelType.XLSX).Cast(Of IDictionary(Of String, Object))().ToList()
        Assert.Equal({"Diogo Ferreira Lopes", "Rui Pedro Antunes"}, linhas.Select(Function(l) CStr(l("Nome"))))
        Assert.Equal("20210004", linhas(1)("ID portal"))
        Dim fora = MiniExcelLibs.MiniExcel.Query(saem, useHeaderRow:=True, excelType:=MiniExcelLibs.ExcelType.XLSX).Cast(Of IDictionary(Of String, Object))().ToList()
        Assert.Equal({"Rui Pedro Antunes"}, fora.Select(Function(l) CStr(l("Nome"))))
        Assert.Equal("1004", CStr(fora(0)("Processo")))
        Assert.Equal("271000004", CStr(fora(0)("N.º ID")))
    End Sub

    <Fact>
    Public Sub DescarregarAsListasDeColocacao()
        Dim menu = Ambiente.AbreMenu()
        GetType(System.Windows.Forms.LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(menu.lblDocs, {New System.Windows.Forms.LinkLabelLinkClickedEventArgs(menu.lblDocs.Links(0))})
        Dim docs = Ambiente.Aberto(Of JDocumentos)()
        Assert.Equal({"Ensino Pré-Escolar", "1.º Ano, Ensino Básico"}, Coluna(docs.DG, 0))

        Dim lista = Function(coluna As Integer, entrada As String) As String()
                        Dim zip = Ambiente.Ficheiro("colocados.zip")
                        Ambiente.Clica(docs.DG, coluna, 1)
                        Using arquivo = ZipFile.OpenRead(zip), leitor As New StreamReader(arquivo.GetEntry(entrada).Open())
                            Return leitor.ReadToEnd().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                        End Using
                    End Function

        ' The Excel cell gives the list as CSV, the PDF cell as text; Beatriz is placed in the 1st year.
        Dim csv = lista(docs.dgtExcel.Index, "colocados.csv")
        Assert.StartsWith("Escola;Curso;Ano", csv(0))
        Assert.Contains(csv, Function(l) l.Contains("Beatriz Sousa Martins") AndAlso l.EndsWith(";Sim"))
        Dim texto = lista(docs.dgtPdf.Index, "colocados.txt")
        Assert.Contains(texto, Function(l) l.Contains("Beatriz Sousa Martins") AndAlso l.TrimEnd().EndsWith("| Sim"))
    End Sub
End Class
