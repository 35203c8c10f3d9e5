Imports System.IO
Imports System.Reflection
Imports InovarSisoDal.CentralCandidaturas
Imports MiniExcelLibs

''' <summary>
''' Option 1 of MenuCM's options combo: importing the portal's applications from its .xlsx export
''' (tests/PortalEscolas.xlsx) for the 7.º ano (id 11), a year with no seeded applications.
''' </summary>
Public Class ImportacaoTests
    Private Const Ano7 As Integer = 11

    Private Shared Function Folha() As String
        Return Path.Combine(Ambiente.Raiz, "tests", "PortalEscolas.xlsx")
    End Function

    ''' <summary>A copy of the portal's sheet with the changes made to its table.</summary>
    Private Shared Function Variante(altera As Action(Of DataTable)) As String
        Dim dt = ManageExcel.Extensions.ExportFirstSheetToDataTable(Folha())
        altera(dt)
        Dim caminho = Path.Combine(Ambiente.Pasta, Guid.NewGuid.ToString("N") & ".xlsx")
        MiniExcel.SaveAs(caminho, dt)
        Return caminho
    End Function

    Private Shared Function Linha(dt As DataTable, processo As String) As DataRow
        Return dt.Select("[N Processo] = '" & processo & "'")(0)
    End Function

    Private Shared Function Importa(caminho As String) As String
        Return New GeradorCandidaturasController(2021, 1110, 172376, Ano7, "teste", Nothing).ProcessarEEnviarCandidaturasXLSX(Nothing, caminho)
    End Function

    Private Shared Function DoPortal(idPortal As String) As CandidaturaCab
        Return New CandidaturasController().getCandidaturas(Ano7).FirstOrDefault(Function(c) c.IdMatriculaDoPortal = idPortal)
    End Function

    Private Shared Function Loja() As Global.Central.Armazem
        Return Global.Central.Armazem.Carrega(Path.Combine(Ambiente.Pasta, "central.json"))
    End Function

    <Fact>
    Public Sub ImportaAsCandidaturasDoPortalPeloMenu()
        Dim menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, Ano7)
        Gizmox.WebGUI.Forms.OpenFileDialog.Escolher = AddressOf Folha
        menu.cmbOpcoes.SelectedIndex = 1
        Dim form = Ambiente.Aberto(Of frmImportarCandidaturasPortalEscolas)()
        Dim avisos = 0
        AddHandler form.CandidaturasImportadas, Sub() avisos += 1

        Ambiente.Invoca(form.lnkXml, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(New LinkLabel.Link(0, 1)))
        Gizmox.WebGUI.Forms.OpenFileDialog.Escolher = Nothing

        Dim resultado = Ambiente.Aberto(Of EnsinoBasico.JErrosProgressBar)()
        Assert.Equal("Candidaturas enviadas com sucesso : 2", resultado.Controls.Find("txtErro", True)(0).Text)
        Assert.True(Ambiente.Espera(Function() form.IsDisposed))
        Assert.Equal(1, avisos)

        ' the tab reloaded, with the date of the import's log
        Dim separador = CType(menu.TabCandidatos.Controls(0), MunicipiosCentralMatriculas)
        Dim portal = separador.dgMatriculas.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).ToList()
        Assert.Contains("P2021100", portal)
        Assert.Contains("P2021101", portal)
        ' Diogo's CC number is written with its spaces ("31000005 4 ZZ5"), as his school's record writes it: his process shows
        Assert.Equal("1005", separador.dgMatriculas.Rows(portal.IndexOf("P2021101")).Cells(separador.dgProcesso.Index).Value)
        Assert.StartsWith("Última importação a " & Today.ToString("dd-MM-yyyy"), separador.lblAviso.Text)

        ' a pupil the school does not know: the sheet's previous school and escalão
        Dim nova = DoPortal("P2021100")
        Assert.Equal({0, 3, 344002, 172431}, {nova.Processo, nova.EscalaoAbonoFamilia, nova.CodigoEscolaAnoAnterior, nova.CodigoAgrupamentoAnoAnterior})
        Assert.Equal("CC 39000001 1 ZZ1", nova.NumeroDeIdentificacao)
        Assert.Equal({"343901/172376/1110/277", "344001/172431/1110/277"}, nova.LinhasCandidatura.Select(Function(l) $"{l.CodigoEscola}/{l.CodigoAgrupamento}/{l.CodigoMunicipio}/{l.CodigoCurso}"))
        Assert.True(nova.LinhasCandidatura(0).TemIrmaosNaEscola)
        Assert.Equal("Francês", nova.LinhasCandidatura(0).DisciplinasDesejadas.Single())

        ' Diogo, enrolled here last year in the 5.º ano, did not pass: process, escalão and school from that enrolment
        Dim diogo = DoPortal("P2021101")
        Assert.Equal({1005, 5, 3, 343901, 172376}, {diogo.Processo, diogo.PkAluno, diogo.EscalaoAbonoFamilia, diogo.CodigoEscolaAnoAnterior, diogo.CodigoAgrupamentoAnoAnterior})
        Assert.Equal(New Date(2009, 11, 5), diogo.DataNascimento)
        Assert.True(diogo.Repetente AndAlso diogo.CandidaturaTardia AndAlso diogo.NEEDeclarado AndAlso diogo.EncarregadoDelegadoNaoResidente)
        ' schools by name (the code 999999 is no school), by code, and a private school by name
        Assert.Equal({344001, 343901, 11100001}, diogo.LinhasCandidatura.Select(Function(l) l.CodigoEscola))
        Assert.Equal({172431, 172376, 11100001}, diogo.LinhasCandidatura.Select(Function(l) l.CodigoAgrupamento))

        ' the 1.º ano row is not sent; the log and the zip of the sheet are
        Dim armazem = Loja()
        Assert.DoesNotContain(armazem.Candidaturas, Function(c) c.IdMatriculaDoPortal = "P2021102")
        Dim registo = armazem.Logs.Last()
        Assert.Equal({"Foram importadas candidaturas provenientes do portal da escola", "asdasd", "7.º Ano, Ensino Básico"},
                     {registo.DescricaoDoLog, registo.LoginInovar, registo.AnoCurricular})
        Dim zip = armazem.Ficheiros.Last()
        Assert.Equal({"ZIP", Ano7.ToString()}, {zip.Tipo, zip.AnoCurricular.ToString()})
        Assert.Contains("xlsx.xlsx", Text.Encoding.ASCII.GetString(zip.Conteudo))
        Ambiente.FechaTudo()
    End Sub

    ''' <summary>A file that is not an .xlsx: the read error is the result the window shows.</summary>
    <Fact>
    Public Sub ImportarUmFicheiroQueNaoEXlsxMostraOErro()
        Dim menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, Ano7)
        Dim texto = Path.Combine(Ambiente.Pasta, "candidaturas.txt")
        File.WriteAllText(texto, "isto não é uma folha de cálculo")
        Gizmox.WebGUI.Forms.OpenFileDialog.Escolher = Function() texto
        menu.cmbOpcoes.SelectedIndex = 1
        Dim form = Ambiente.Aberto(Of frmImportarCandidaturasPortalEscolas)()
        Ambiente.Invoca(form.lnkXml, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(New LinkLabel.Link(0, 1)))
        Gizmox.WebGUI.Forms.OpenFileDialog.Escolher = Nothing

        Dim resultado = Ambiente.Aberto(Of EnsinoBasico.JErrosProgressBar)()
        Assert.StartsWith("System.NotSupportedException", resultado.Erro)
        Ambiente.FechaTudo()
    End Sub

    ''' <summary>
    ''' A second import compares the hashes: unchanged rows are not sent again, but their escalão letter is;
    ''' a changed row is sent again; a row annulled on the portal deletes its application.
    ''' </summary>
    <Fact>
    Public Sub ReimportarEnviaSoOQueMudouEApagaAsAnuladas()
        Ambiente.Garantir()
        Dim primeira = Variante(Sub(dt) dt.Rows.Cast(Of DataRow).ToList.ForEach(Sub(r) r("N Processo") = "R" & CStr(r("N Processo")).Substring(1)))
        Assert.Equal("Candidaturas enviadas com sucesso : 2", Importa(primeira))
        Assert.Equal(3, DoPortal("R2021101").EscalaoAbonoFamilia)

        Assert.Equal("Não existem candidaturas a enviar.", Importa(primeira))
        Assert.Equal(1, DoPortal("R2021101").EscalaoAbonoFamilia)

        Dim segunda = Variante(Sub(dt)
                                   dt.Rows.Cast(Of DataRow).ToList.ForEach(Sub(r) r("N Processo") = "R" & CStr(r("N Processo")).Substring(1))
                                   Linha(dt, "R2021100")("Codigo Escola DGRHE 2") = "345001"
                                   Linha(dt, "R2021100")("Nome Escola 2") = "Escola Artística Teste"
                                   Linha(dt, "R2021101")("Estado Atual da Matricula") = "Anulado"
                               End Sub)
        Assert.Equal("Candidaturas enviadas com sucesso : 1", Importa(segunda))
        ' a school outside any group is its own group
        Assert.Equal({"343901/172376", "345001/345001"}, DoPortal("R2021100").LinhasCandidatura.Select(Function(l) $"{l.CodigoEscola}/{l.CodigoAgrupamento}"))
        Assert.Null(DoPortal("R2021101"))
    End Sub

    ''' <summary>A sheet without the portal's N Processo column, or with a cell that is not what the column holds.</summary>
    <Fact>
    Public Sub FolhaComColunaEmFaltaOuErrada()
        Ambiente.Garantir()
        Dim semProcesso = Variante(Sub(dt) dt.Columns.Remove("N Processo"))
        Assert.Equal("Não existem candidaturas a enviar.", Importa(semProcesso))

        Dim dataErrada = Variante(Sub(dt)
                                      dt.Rows.Cast(Of DataRow).ToList.ForEach(Sub(r) r("N Processo") = "E" & CStr(r("N Processo")).Substring(1))
                                      Linha(dt, "E2021100")("Nascimento Aluno") = "sem data"
                                  End Sub)
        ' the import stops at the row, before anything of the sheet is sent
        Assert.Throws(Of InvalidCastException)(Sub() Importa(dataErrada))
        Assert.Null(DoPortal("E2021101"))
    End Sub

    ''' <summary>A previous private school found by name whose code is not a number does not stop the import.</summary>
    <Fact>
    Public Sub EscolaPrivadaAnteriorComCodigoNaoNumerico()
        Ambiente.Garantir()
        Ambiente.Executa("misi", "INSERT INTO EscolasPrivado_MISI (PK_EscolaPrivadoMISI, Codigo, Designacao) VALUES (90, 'CL-01', 'Colégio das Letras')")
        Try
            Dim folha = Variante(Sub(dt)
                                     Linha(dt, "P2021100")("Nome Escola Sit Anterior") = "Colégio das Letras"
                                     Linha(dt, "P2021100")("Codigo Escola Misi Sit Anterior") = ""
                                 End Sub)
            Assert.Equal("Candidaturas enviadas com sucesso : 2", Importa(folha))
            Assert.Equal({0, 0}, {DoPortal("P2021100").CodigoEscolaAnoAnterior, DoPortal("P2021100").CodigoAgrupamentoAnoAnterior})
        Finally
            Ambiente.Executa("misi", "DELETE FROM EscolasPrivado_MISI WHERE PK_EscolaPrivadoMISI = 90")
        End Try
    End Sub

    ''' <summary>The import does not open without a year, nor while the central does not take new applications.</summary>
    <Fact>
    Public Sub ImportarSemAnoOuComACentralFechada()
        Dim menu = Ambiente.AbreMenu()
        EnsinoBasico.MyMsg.Mostradas.Clear()
        menu.cmbOpcoes.SelectedIndex = 1
        Ambiente.EscolheAno(menu, 10) ' 6.º ano: the central's sending window is closed
        menu.cmbOpcoes.SelectedIndex = 1
        Application.DoEvents()
        Assert.Equal({"Tem de selecionar um ano curricular", "A central municipal não está a permitir o envio de novas candidaturas "}, EnsinoBasico.MyMsg.Mostradas)
        Assert.Empty(Application.OpenForms.OfType(Of frmImportarCandidaturasPortalEscolas)())
        Assert.Equal(0, menu.cmbOpcoes.SelectedIndex)
        Ambiente.FechaTudo()
    End Sub
End Class
