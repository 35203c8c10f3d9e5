Imports System.Configuration
Imports System.IO

''' <summary>
''' The three printed lists of MenuCM's options combo (cmbOpcoes 3, 4, 5): the loaded applications of the chosen year,
''' filtered by MenuCM, handed to the report button, printed through PrePrint and written by SendFile.
''' </summary>
Public Class ListasTests

    ''' <summary>
    ''' Picks the option in cmbOpcoes, runs antes (the option's own dialog), clicks "Imprimir" in PrePrint, pumps until
    ''' SendFile has written the file and returns its lines split into fields (the stand-in writes CSV).
    ''' </summary>
    Private Shared Function Imprime(menu As MenuCM, opcao As Integer, ficheiro As String, Optional antes As Action = Nothing) As List(Of String())
        Dim c = Ambiente.Ficheiro(ficheiro)
        menu.cmbOpcoes.SelectedIndex = opcao
        Application.DoEvents()
        If antes IsNot Nothing Then antes()
        Dim pre = Ambiente.Aberto(Of EnsinoBasico.PrePrint)()
        Assert.NotNull(pre)
        CType(pre.Controls.Find("btnImprimir", False).Single(), Button).PerformClick()
        Assert.True(Ambiente.Espera(Function() File.Exists(c)), "Não foi escrito " & c)
        Assert.Equal(0, menu.cmbOpcoes.SelectedIndex)
        Return File.ReadAllLines(c).Select(Function(l) l.Split(";"c)).ToList()
    End Function

    ''' <summary>The rows (fields) under the page whose title starts with titulo, up to the blank line.</summary>
    Private Shared Function Pagina(linhas As List(Of String()), titulo As String) As List(Of String())
        Return linhas.SkipWhile(Function(l) Not l(0).StartsWith(titulo)).Skip(2).TakeWhile(Function(l) l(0) <> "").ToList()
    End Function

    Private Shared Function Opcoes(menu As MenuCM, configura As Action(Of JOpcoesListagemCandidatos)) As Action
        Return Sub()
                   Dim f = Ambiente.Aberto(Of JOpcoesListagemCandidatos)()
                   configura(f)
                   f.btImprimir.PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub ListaDeCandidatosRedutoresDoAno()
        Dim menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, 14)
        Dim linhas = Imprime(menu, 3, "ListaDeCandidatosRedutores.csv")
        Assert.Equal("Lista de candidatos redutores - 10.º Ano, Ensino Secundário - Escola Básica e Secundária Teste", linhas(0)(0))
        Dim alunos = Pagina(linhas, "Lista de candidatos redutores")
        Assert.Equal({"Sofia Ribeiro Costa", "CC 310000087ZZ8", "1008", "1.ª"}, alunos.Single())
    End Sub

    <Fact>
    Public Sub ListaDeCandidatosPorOfertaComColunaTardia()
        Dim menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, 14)
        Dim linhas = Imprime(menu, 4, "ListaDeCandidatos.csv", Opcoes(menu, Sub(f) f.ckbTardio.Checked = True))
        Assert.Equal({"Aluno", "N.º de identificação", "Processo", "Preferência", "Origem", "Candidatura tardia"}, linhas(1))
        Dim ciencias = Pagina(linhas, "Lista de candidatos por oferta - 10.º Ano, Ensino Secundário - Escola Básica e Secundária Teste - Ensino Secundário, Ciências")
        Assert.Equal({"Ana Rita Correia", "João Conceição Gonçalves", "Sofia Ribeiro Costa"}, ciencias.Select(Function(l) l(0)))
        Assert.Equal({"Sim", "Não", "Não"}, ciencias.Select(Function(l) l(5)))
        Dim linguas = Pagina(linhas, "Lista de candidatos por oferta - 10.º Ano, Ensino Secundário - Escola Básica e Secundária Teste - Ensino Secundário, Línguas")
        Assert.Equal({"Catarina Luís Vieira", "CC 310000109ZY1", "1010", "1.ª", "Continuação", "Não"}, linguas.Single())
    End Sub

    ''' <summary>
    ''' The options of JOpcoesListagemCandidatos: portal only and 1st preference only leave, in the 5th year, Diogo (Rui's
    ''' own-group line is his 2nd preference, Inês is a continuation); the loaded applications keep all their lines (the
    ''' list works on a deep copy). With neither source ticked nothing is printed and the user is told.
    ''' </summary>
    <Fact>
    Public Sub OpcoesDaListaPorOfertaFiltramUmaCopia()
        Dim menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, 9)
        Dim linhas = Imprime(menu, 4, "ListaDeCandidatos.csv", Opcoes(menu, Sub(f)
                                                                               f.ckbContinuacao.Checked = False
                                                                               f.ckb1Pref.Checked = True
                                                                           End Sub))
        Dim alunos = Pagina(linhas, "Lista de candidatos por oferta - 5.º Ano")
        Assert.Equal({"Diogo Ferreira Lopes", "CC 310000054ZZ5", "1005", "1.ª", "Portal"}, alunos.Single())
        Assert.Equal(1, linhas.Where(Function(l) l.Length = 1 AndAlso l(0).StartsWith("Lista de")).Count())

        Dim carregadas = CType(menu.TabCandidatos.Controls(0), MunicipiosCentralMatriculas).GetCandidaturasCarregadas()
        Assert.Equal(2, carregadas.Single(Function(c) c.NomeAluno = "Rui Pedro Antunes").LinhasCandidatura.Count)

        EnsinoBasico.MyMsg.Mostradas.Clear()
        menu.cmbOpcoes.SelectedIndex = 4
        Application.DoEvents()
        Opcoes(menu, Sub(f)
                         f.ckbPortal.Checked = False
                         f.ckbContinuacao.Checked = False
                     End Sub)()
        Ambiente.Espera(Function() EnsinoBasico.MyMsg.Mostradas.Any())
        Assert.Contains("Não existem candidatos para imprimir", EnsinoBasico.MyMsg.Mostradas)
        Assert.Empty(Application.OpenForms.OfType(Of EnsinoBasico.PrePrint)())
    End Sub

    <Fact>
    Public Sub ListaDeCandidatosNoutrosMunicipios()
        Dim menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, 9)
        Dim linhas = Imprime(menu, 5, "ListaDeCandidatosNoutrosMunicipios.csv")
        ' Rui's 1st preference is in the neighbouring municipality, his 2nd in this group: he comes from outside.
        Assert.Equal({"Municipio Vizinho", "Agrupamento de Escolas Vizinho", "Rui Pedro Antunes", "Fernanda Antunes", "BI 12345678", "1"},
                     Pagina(linhas, "Candidatos de outros municípios").Single())
        Assert.Empty(Pagina(linhas, "Candidatos para outros municípios"))
    End Sub

    ''' <summary>A year with no class-reducing candidate and none in another municipality: each list warns, none prints.</summary>
    <Fact>
    Public Sub ListasSemCandidatosAvisam()
        Dim menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, 5)
        EnsinoBasico.MyMsg.Mostradas.Clear()
        menu.cmbOpcoes.SelectedIndex = 3
        menu.cmbOpcoes.SelectedIndex = 5
        Ambiente.Espera(Function() EnsinoBasico.MyMsg.Mostradas.Count >= 2)
        Assert.Equal({"Não existem candidatos redutores para imprimir", "Não existem candidatos noutros municípios para listar."},
                     EnsinoBasico.MyMsg.Mostradas)
        Assert.Empty(Application.OpenForms.OfType(Of EnsinoBasico.PrePrint)())
        Assert.Equal(0, menu.cmbOpcoes.SelectedIndex)
    End Sub
End Class
