Imports System.IO
Imports Mono.Data.Sqlite

''' <summary>The central's replacement as the program's own callers see it.</summary>
Public Class CentralTests

    Private Shared Function Rafael() As InovarSisoDal.CentralCandidaturas.CandidaturaCab
        Return New CandidaturasController().getCandidaturas(15).Single(Function(c) c.NomeAluno = "Rafael Gaspar Teixeira")
    End Function

    ''' <summary>
    ''' CandidaturasController.MarcaCandidatura validates the group's lines and the year's list read back shows it; taken
    ''' back, the list shows it again. The central refuses an application with no line of this group (400: False) and an id
    ''' below 1 is refused without asking.
    ''' </summary>
    <Fact>
    Public Sub ListaLidaDepoisDeValidar()
        Ambiente.Garantir()
        Dim cc As New CandidaturasController()
        Dim id = Rafael().Id
        Assert.False(Rafael().LinhasCandidatura.Single().Validada)
        Try
            Assert.True(cc.MarcaCandidatura(id, True))
            Assert.True(Rafael().LinhasCandidatura.Single().Validada)
        Finally
            Assert.True(cc.MarcaCandidatura(id, False))
        End Try
        Assert.False(Rafael().LinhasCandidatura.Single().Validada)

        Assert.False(cc.MarcaCandidatura(15, True))   ' Duarte: only preferences of another group
        Assert.False(cc.MarcaCandidatura(0, True))
    End Sub

    ''' <summary>The windows of 2021: editing closed for the 10th year, open for the 6th; sending closed for the 6th, open for the 5th.</summary>
    <Fact>
    Public Sub JanelasPorAnoCurricular()
        Ambiente.Garantir()
        Assert.False(SharedFunctions.CentralPermiteEdicao(14))
        Assert.True(SharedFunctions.CentralPermiteEdicao(10))
        Assert.False(SharedFunctions.CentralPermiteEnvio(10))
        Assert.True(SharedFunctions.CentralPermiteEnvio(9))
        Assert.False(SharedFunctions.CentralPermiteEnvio(0))
    End Sub

    Private Shared Sub MudaChave(chave As String)
        Using cn As New SqliteConnection("Data Source=" & Path.Combine(Ambiente.Pasta, "ident.db"))
            cn.Open()
            Using cmd As New SqliteCommand("UPDATE D_Escola SET AppKey = @k WHERE PK_Escola = 1", cn)
                cmd.Parameters.AddWithValue("@k", chave)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        SharedFunctions.ForceRefresh()
    End Sub

    ''' <summary>
    ''' With a key the central does not hold in the school row (read by SharedFunctions as the program reads it), the
    ''' controllers get nothing: no applications, no complaints, no published lists. With the key restored they do again.
    ''' </summary>
    <Fact>
    Public Sub ChaveRecusada()
        Ambiente.Garantir()
        Dim antes = New CandidaturasController().getCandidaturas(9).Count
        Dim reclamacoes = New ReclamacaoController().Reclamacoes.Count
        Assert.True(antes > 0)
        Assert.True(New FicheirosCandidaturaController().TemDocumentosDisponiveis())
        Dim chave = SharedFunctions.GetApiKeyCentral()
        Try
            MudaChave("chave-errada")
            Assert.Equal("chave-errada", SharedFunctions.GetApiKeyCentral())
            Assert.Empty(New CandidaturasController().getCandidaturas(9))
            Assert.Empty(New ReclamacaoController().Reclamacoes)
            Assert.False(New FicheirosCandidaturaController().TemDocumentosDisponiveis())
        Finally
            MudaChave(chave)
        End Try
        Assert.Equal(antes, New CandidaturasController().getCandidaturas(9).Count)
        Assert.Equal(reclamacoes, New ReclamacaoController().Reclamacoes.Count)
        Assert.True(New FicheirosCandidaturaController().TemDocumentosDisponiveis())
    End Sub
End Class
