Imports InovarSisoDal.CentralCandidaturas
Imports SWF = System.Windows.Forms

''' <summary>
''' Siblings: the review school by school (candidates tab, filter 3, JIrmaosGeral) and the pick for one option line
''' (line editor → JPesquisaIrmaos). João Conceição Gonçalves (application 7, year 14) has the own group's line 110 at
''' 343901, where last year Miguel (vocational, 11th) and Marta (5th) were enrolled. Every test ticks its siblings
''' explicitly, so the order of the tests does not matter, and line 110 always keeps some sibling (filter 3 needs it).
''' </summary>
Public Class IrmaosTests
    Private Const Miguel = "Miguel Conceição Gonçalves", Marta = "Marta Simões Araújo"

    ''' <summary>Candidates tab of year 14, filter "irmãos", edit cell on João: the review opens on his line 110.</summary>
    Private Shared Function AbreRevisao() As JIrmaosGeral
        Dim menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, 14)
        Dim tab = menu.TabCandidatos.Controls.OfType(Of MunicipiosCentralMatriculas)().Single()
        tab.cmbFiltros.SelectedValue = 3
        Application.DoEvents()
        Ambiente.Clica(tab.dgMatriculas, tab.dgtEditar.Index, Auxiliares.Fila(tab.dgMatriculas, "João Conceição Gonçalves"))
        Return Ambiente.Aberto(Of JIrmaosGeral)()
    End Function

    ''' <summary>Ticks exactly the rows of these process numbers.</summary>
    Private Shared Sub Marca(dg As SWF.DataGridView, ParamArray processos As Integer())
        For Each r As SWF.DataGridViewRow In dg.Rows
            r.Cells(0).Value = processos.Contains(CInt(r.Cells(1).Value))
        Next
    End Sub

    Private Shared Function Marcadas(editor As JMunicipiosInserirEscolaCandidatura) As String()
        Return editor.FlowLayoutPanel1.Controls.OfType(Of SWF.CheckBox)().Where(Function(c) c.Checked).Select(Function(c) c.Name).OrderBy(Function(n) n).ToArray()
    End Function

    <Fact>
    Public Sub RevisaIrmaosEscolaAEscola()
        Dim f = AbreRevisao()
        Dim dg = Ambiente.Ctl(Of SWF.DataGridView)(f, "DG")
        Assert.StartsWith("1/2 - Escola Básica e Secundária Teste", f.lblCandAtual.Text)
        Assert.Equal("João Conceição Gonçalves", Ambiente.Ctl(Of SWF.TextBox)(f, "txtAluno").Text)
        ' found by the two surnames, in the vocational database; João himself is not offered
        Assert.Equal({"1014|" & Miguel & "|11º TGEI2"}, Auxiliares.Linhas(dg, 1, 2, 3))

        Ambiente.Ctl(Of SWF.TextBox)(f, "txtProcesso").Text = "1006"
        Ambiente.Ctl(Of SWF.Button)(f, "btAdd").PerformClick()
        Assert.Equal({"1006|" & Marta, "1014|" & Miguel}, Auxiliares.Linhas(dg, 1, 2))
        Assert.True(CBool(dg.Rows(0).Cells(0).Value))
        Marca(dg, 1006, 1014)
        Ambiente.Ctl(Of SWF.Button)(f, "btnAreaInfluencia").PerformClick()
        Application.DoEvents()

        Assert.StartsWith("2/2 - Escola Secundária do Vale", f.lblCandAtual.Text)
        Dim l = Auxiliares.Linha(7, 110)
        Assert.Equal(Marta & "; " & Miguel, l.NomesIrmaos)
        Assert.Equal({1006, 1014}, l.ProcessosDosIrmaos)
        Assert.True(l.TemIrmaosNaEscola)

        ' back to the line just applied: the search hit and the sibling added by hand show as saved, ticked; and
        ' unticked once applied so
        f.btAntes.PerformClick()
        Assert.StartsWith("1/2", f.lblCandAtual.Text)
        Assert.Equal({"True|1014", "True|1006"}, Auxiliares.Linhas(dg, 0, 1))
        Marca(dg)
        Ambiente.Ctl(Of SWF.Button)(f, "btnAreaInfluencia").PerformClick()
        f.btAntes.PerformClick()
        Assert.Equal({"False|1014"}, Auxiliares.Linhas(dg, 0, 1))
        Marca(dg, 1014)
        Ambiente.Ctl(Of SWF.Button)(f, "btnAreaInfluencia").PerformClick()
        Assert.Equal({1014}, Auxiliares.Linha(7, 110).ProcessosDosIrmaos)
    End Sub

    <Fact>
    Public Sub AnosDaRevisaoVoltamAMarcarAsCaixasDoEditorDaLinha()
        Dim f = AbreRevisao()
        Dim dg = Ambiente.Ctl(Of SWF.DataGridView)(f, "DG")
        Ambiente.Ctl(Of SWF.TextBox)(f, "txtProcesso").Text = "1006"
        Ambiente.Ctl(Of SWF.Button)(f, "btAdd").PerformClick()
        Marca(dg, 1006, 1014)
        Ambiente.Ctl(Of SWF.Button)(f, "btnAreaInfluencia").PerformClick()
        Application.DoEvents()
        Assert.Equal("5,11,", Auxiliares.Linha(7, 110).AnosFreqIrmaos)

        f.Close()
        Dim menu = Application.OpenForms.OfType(Of Form1)().Single().Controls.OfType(Of MenuCM)().Single()
        menu.TabCandidatos.Controls.OfType(Of MunicipiosCentralMatriculas)().Single().cmbFiltros.SelectedValue = 0
        Dim editor = AbreEditorDaLinha110(menu)
        Assert.Equal(Marta & "; " & Miguel, editor.txtNomeIrmao.Text)
        Assert.Equal({"ckb11", "ckb5"}, Marcadas(editor))
    End Sub

    ''' <summary>João's card from the candidates tab of year 14, then the help cell of line 110.</summary>
    Private Shared Function AbreEditorDaLinha110(Optional menu As MenuCM = Nothing) As JMunicipiosInserirEscolaCandidatura
        If menu Is Nothing Then menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, 14)
        Dim tab = menu.TabCandidatos.Controls.OfType(Of MunicipiosCentralMatriculas)().Single()
        Ambiente.Clica(tab.dgMatriculas, tab.dgtEditar.Index, Auxiliares.Fila(tab.dgMatriculas, "João Conceição Gonçalves"))
        Dim ficha = Ambiente.Aberto(Of JMunicipiosFichaDeCandidatura)()
        Dim linha = ficha.dgEscolas.Rows.Cast(Of SWF.DataGridViewRow)().First(Function(r) CType(r.Tag, CandidaturaLinha).Id = 110)
        Ambiente.Clica(ficha.dgEscolas, ficha.dgtImagem.Index, linha.Index)
        Return Ambiente.Aberto(Of JMunicipiosInserirEscolaCandidatura)()
    End Function

    <Fact>
    Public Sub EscolheIrmaosDeUmaLinhaEDevolveOsAoEditor()
        Dim menu = Ambiente.AbreMenu()
        ' Line 110 is of the 10.º ano, whose editing window the seed keeps closed: opened, so that the editor can save.
        Ambiente.AlteraCentral(Sub(a) a.Janelas.Single(Function(j) j.AnoLetivo = 2021 AndAlso j.AnoCurricular = 14).EdicaoAberta = True)
        Dim editor = AbreEditorDaLinha110(menu)
        editor.btPesquisa.PerformClick()
        Dim p = Ambiente.Aberto(Of JPesquisaIrmaos)()
        Dim dg = Ambiente.Ctl(Of SWF.DataGridView)(p, "DG")
        Assert.Equal("João Conceição Gonçalves", Ambiente.Ctl(Of SWF.TextBox)(p, "txtAluno").Text)
        ' each caption stands beside its box
        Dim legendas = Ambiente.Ctl(Of SWF.Panel)(p, "Panel1")
        For Each par In {"Aluno txtAluno", "EE txtEE", "Pai txtPai", "Mãe txtMae"}.Select(Function(x) x.Split(" "c))
            Dim legenda = legendas.Controls.Cast(Of SWF.Control)().Single(Function(c) c.Text = par(0))
            Assert.InRange(Ambiente.Ctl(Of SWF.TextBox)(p, par(1)).Top - legendas.Top, legenda.Top, legenda.Bottom)
        Next
        Assert.Contains("1014|" & Miguel & "|11º TGEI2", Auxiliares.Linhas(dg, 1, 2, 3))
        Marca(dg, 1014)
        Ambiente.Ctl(Of SWF.Button)(p, "btnAreaInfluencia").PerformClick()
        Application.DoEvents()

        Assert.False(p.Visible)
        Assert.Equal(Miguel, editor.txtNomeIrmao.Text)
        Assert.Equal({"ckb11"}, Marcadas(editor))
        ' saved with the line
        Ambiente.Ctl(Of SWF.Button)(editor, "btnEnviar").PerformClick()
        Application.DoEvents()
        Dim l = Auxiliares.Linha(7, 110)
        Assert.Equal(Miguel, l.NomesIrmaos)
        Assert.Equal("11,", l.AnosFreqIrmaos)
        Assert.Equal({1014}, l.ProcessosDosIrmaos)
    End Sub

    <Fact>
    Public Sub ProcuraPorProcessoSoNaEscolaENavegaDentroDosLimites()
        Dim f = AbreRevisao()
        Dim dg = Ambiente.Ctl(Of SWF.DataGridView)(f, "DG")
        Dim antes = dg.Rows.Count
        EnsinoBasico.MyMsg.Mostradas.Clear()
        ' not a number; Inês (1003) was at another school of the group; nobody has 9999
        For Each processo In {"abc", "1003", "9999"}
            Ambiente.Ctl(Of SWF.TextBox)(f, "txtProcesso").Text = processo
            Ambiente.Ctl(Of SWF.Button)(f, "btAdd").PerformClick()
        Next
        Assert.Equal({"Processo inválido.", "Processo inválido.", "Processo inválido."}, EnsinoBasico.MyMsg.Mostradas)
        Assert.Equal(antes, dg.Rows.Count)

        f.btAntes.PerformClick()
        Assert.StartsWith("1/2", f.lblCandAtual.Text)
        f.btDepois.PerformClick()
        f.btDepois.PerformClick()
        Assert.StartsWith("2/2", f.lblCandAtual.Text)
        ' the other group's school: last year's pupils of the own group are not searched there
        Assert.Equal(0, dg.Rows.Count)
    End Sub

    <Fact>
    Public Sub PesquisaEncontraPorApelidosEscritosSemAcentos()
        Ambiente.Garantir()
        Dim nenhum As New List(Of String)
        Dim achados = Function(escola As Integer, aluno As List(Of String), ee As List(Of String)) _
            PesquisaIrmaosService.SearchForStudent(2020, escola, aluno, ee).Select(Function(i) i.Processo).OrderBy(Function(x) x).ToArray()
        ' Inês Conceição Gonçalves, at 343902
        Assert.Equal({1003}, achados(343902, PesquisaIrmaosService.GetListDoisApelidos("Ines Conceicao Goncalves"), nenhum))
        ' by the guardian's surnames ("Maria da Conceição Gonçalves"), without accents and in capitals: Tomás at 343903
        Assert.Equal({1002}, achados(343903, PesquisaIrmaosService.GetListDoisApelidos("Ze Ninguem"), PesquisaIrmaosService.GetListDoisApelidos("MARIA DA CONCEICAO GONCALVES")))
        ' and by those alone, with no surname of the pupil
        Assert.Equal({1002}, achados(343903, nenhum, PesquisaIrmaosService.GetListDoisApelidos("MARIA DA CONCEICAO GONCALVES")))
        ' at 343901: João from the regular database and Miguel from the vocational one
        Assert.Equal({1007, 1014}, achados(343901, {"conceicao", "goncalves"}.ToList(), nenhum))
    End Sub
End Class

''' <summary>Small UI steps the sibling and continuation tests share.</summary>
Friend Module Auxiliares
    ''' <summary>Index of the first row with a cell holding this text.</summary>
    Function Fila(dg As SWF.DataGridView, texto As String) As Integer
        Return dg.Rows.Cast(Of SWF.DataGridViewRow)().First(Function(r) r.Cells.Cast(Of SWF.DataGridViewCell)().Any(Function(c) Equals(c.Value, texto))).Index
    End Function

    ''' <summary>The rows as "a|b|c" of the given columns.</summary>
    Function Linhas(dg As SWF.DataGridView, ParamArray colunas As Integer()) As String()
        Return dg.Rows.Cast(Of SWF.DataGridViewRow)().Select(Function(r) String.Join("|", colunas.Select(Function(c) Convert.ToString(r.Cells(c).Value)))).ToArray()
    End Function

    ''' <summary>A line as the central has it now, read through the program's controller.</summary>
    Function Linha(idCandidatura As Integer, idLinha As Integer) As CandidaturaLinha
        Return New CandidaturasController().getCandidaturaByID(idCandidatura).LinhasCandidatura.First(Function(l) l.Id = idLinha)
    End Function
End Module
