' Replacement of the municipality's central enrolment server: the applications (lists, readings, new ones as an
' upsert, header and line updates, validation, placement marks, deferral, conditional lines, deletions, siblings,
' escalão, schools, import log, hashes, pupils leaving, the editing and sending windows).
Imports InovarSisoDal.CentralCandidaturas

Partial Public Class Servidor

    Private Const TextoAdiamento As String = "Adiamento de ingresso aceite."

    Private ReadOnly Property Candidaturas As List(Of CandidaturaCab)
        Get
            Return _armazem.Candidaturas
        End Get
    End Property

    ' ---- windows ----

    Private Function Janela(p As Pedido, edicao As Boolean) As Resposta
        Dim ano = p.CabecalhoInt("AnoLetivo"), anoC = p.CabecalhoInt("AnoCurricular")
        Dim oque = If(edicao, "A edição de candidaturas está ", "O envio de candidaturas está ")
        If _armazem.JanelaAberta(ano, anoC, edicao) Then Return Resposta.Texto(200, oque & If(edicao, "aberta.", "aberto."))
        Return Resposta.Texto(400, oque & If(edicao, "fechada", "fechado") & " para o ano curricular " & anoC & " de " & ano & ".")
    End Function

    ' ---- readings ----

    Private Function ListaDoAno(p As Pedido) As Resposta
        Dim agr = p.ArgInt(0), ano = p.ArgInt(1), anoC = p.ArgInt(2)
        Dim l = Candidaturas.Where(Function(c) c.AnoLetivo = ano AndAlso
                                       c.LinhasCandidatura.Any(Function(x) x.CodigoAgrupamento = agr AndAlso Armazem.MesmoAno(x.AnoCurricular, anoC))) _
                            .OrderBy(Function(c) c.NomeAluno).ToList()
        Return Resposta.Json(l)
    End Function

    Private Function PorId(p As Pedido) As Resposta
        Dim c = _armazem.Candidatura(p.CabecalhoInt("id"))
        If c Is Nothing Then Return Resposta.ComRazao(404, "Candidatura nao encontrada")
        Return Resposta.Json(c)
    End Function

    Private Function PorIdPortal(p As Pedido) As Resposta
        Dim c = DoPortal(p.Arg(0)).FirstOrDefault()
        If c Is Nothing Then Return Resposta.ComRazao(404, "Candidatura nao encontrada")
        Return Resposta.Json(c)
    End Function

    ' Newest first.
    Private Function DoPortal(idPortal As String) As List(Of CandidaturaCab)
        If String.IsNullOrWhiteSpace(idPortal) Then Return New List(Of CandidaturaCab)
        Return Candidaturas.Where(Function(c) c.IdMatriculaDoPortal = idPortal).OrderByDescending(Function(c) c.Id).ToList()
    End Function

    Private Function UltimaImportacao(p As Pedido) As Resposta
        Dim anoC = p.ArgInt(0), ano = p.Arg(1)
        Dim l = _armazem.Logs.Where(Function(x) x.CodigoAgrupamento = p.Agrupamento AndAlso x.AnoLetivo = ano AndAlso x.CodAnoCurricular = anoC) _
                             .OrderByDescending(Function(x) x.Data).FirstOrDefault()
        Return Resposta.Json(If(l Is Nothing, "", l.Data.ToString("dd-MM-yyyy HH:mm")))
    End Function

    Private Function Hashes(p As Pedido) As Resposta
        Dim pedidos = If(p.Le(Of List(Of HashMatricula))(), New List(Of HashMatricula))
        Dim r As New List(Of HashMatricula)
        For Each id In pedidos.Select(Function(x) x.IdMatricula).Where(Function(x) Not String.IsNullOrWhiteSpace(x)).Distinct()
            Dim c = DoPortal(id).FirstOrDefault()
            If c Is Nothing Then Continue For
            r.Add(New HashMatricula With {
                .IdMatricula = id,
                .Hash = c.CandidaturaHash,
                .HashLinhas = c.LinhasCandidatura.Where(Function(l) Not String.IsNullOrEmpty(l.Hash)).OrderBy(Function(l) l.OrdemPreferencia) _
                                .Select(Function(l) New HashLinha With {.Ordem = l.OrdemPreferencia, .Hash = l.Hash}).ToList()})
        Next
        Return Resposta.Json(r)
    End Function

    ' Applications of that year level by pupils of the group (by identification, or internal "CI" applications whose
    ' last-year group is this one) whose first preference is in another group.
    Private Function AlunosParaFora(p As Pedido) As Resposta
        Dim d = p.Le(Of PedidoAlunosFora)()
        If d Is Nothing Then Return Resposta.Json(New List(Of CandidaturaCab))
        Dim agr = If(d.codigoAgrupamento > 0, d.codigoAgrupamento, p.Agrupamento)
        Dim ids = New HashSet(Of String)(If(d.lNifs, New List(Of String)).Select(Function(x) IdNormalizada(x)))
        Dim r = Candidaturas.Where(
            Function(c)
                If c.AnoLetivo <> d.anoLetivo Then Return False
                If Not c.LinhasCandidatura.Any(Function(l) Armazem.MesmoAno(l.AnoCurricular, d.anoCurricular)) Then Return False
                Dim doAluno = ids.Contains(IdNormalizada(c.NumeroDeIdentificacao)) OrElse
                              (c.NumeroDeIdentificacao.ToUpper().StartsWith("CI") AndAlso c.CodigoAgrupamentoAnoAnterior = agr)
                If Not doAluno Then Return False
                Dim primeira = c.LinhasCandidatura.Where(Function(l) Not l.InvalidadaPorForcaMaior).OrderBy(Function(l) l.OrdemPreferencia).FirstOrDefault()
                Return primeira IsNot Nothing AndAlso primeira.CodigoAgrupamento <> agr
            End Function).ToList()
        Return Resposta.Json(r)
    End Function

    ' "CC 12345678ZZ4" and "BI 12345678" are the same person: the civil number's first 8 characters.
    Private Shared Function IdNormalizada(s As String) As String
        s = If(s, "").Trim().ToUpperInvariant()
        Dim partes = s.Split(New Char() {" "c}, 2, StringSplitOptions.RemoveEmptyEntries)
        If partes.Length = 2 AndAlso (partes(0) = "CC" OrElse partes(0) = "BI") Then
            Dim n = partes(1).Trim()
            Return "CC " & n.Substring(0, Math.Min(8, n.Length))
        End If
        Return s
    End Function

    ' ---- validation and placement marks ----

    Private Function Valida(p As Pedido) As Resposta
        Dim c = _armazem.Candidatura(p.CabecalhoInt("id"))
        If c Is Nothing Then Return Resposta.ComRazao(404, "Candidatura nao encontrada")
        Dim minhas = c.LinhasCandidatura.Where(Function(l) l.CodigoAgrupamento = p.Agrupamento).ToList()
        If Not minhas.Any() Then Return Resposta.Texto(400, "A candidatura não tem preferências deste agrupamento.")
        Dim estado = p.CabecalhoBool("estado")
        For Each l In minhas
            l.Validada = estado
            If estado Then
                l.EstadoSeriacao = CandidaturaLinha.EstadosEscola.Validada
            ElseIf l.EstadoSeriacao = CandidaturaLinha.EstadosEscola.Validada Then
                l.EstadoSeriacao = CandidaturaLinha.EstadosEscola.Pendente
            End If
        Next
        Alterou()
        Return Resposta.Texto(200, If(estado, "Candidatura validada.", "Validação retirada."))
    End Function

    ' One pre-selection per application: a better preference already pre-selected refuses it, a worse one loses it.
    Private Function MarcaColocacao(p As Pedido) As Resposta
        Dim c As CandidaturaCab = Nothing
        Dim l = _armazem.Linha(p.CabecalhoInt("id"), c)
        If l Is Nothing Then Return Resposta.ComRazao(404, "Linha nao encontrada")
        Dim colocado = p.CabecalhoBool("colocado")
        If colocado Then
            If c.LinhasCandidatura.Any(Function(x) x IsNot l AndAlso x.ColocadaPorForcaMaior AndAlso x.OrdemPreferencia < l.OrdemPreferencia) Then
                Return Resposta.Texto(400, "Existe uma pré-seleção numa preferência anterior.")
            End If
            c.LinhasCandidatura.Where(Function(x) x IsNot l).ToList().ForEach(Sub(x) x.ColocadaPorForcaMaior = False)
        End If
        l.ColocadaPorForcaMaior = colocado
        Alterou()
        Return Resposta.Texto(200, "Pré-seleção gravada.")
    End Function

    Private Function NaoColocacao(p As Pedido) As Resposta
        Dim c As CandidaturaCab = Nothing
        Dim l = _armazem.Linha(p.ArgInt(0), c)
        If l Is Nothing Then Return Resposta.ComRazao(404, "Linha nao encontrada")
        l.ConfirmadoComoNaoColocado = p.Arg(1).Trim().Equals("true", StringComparison.OrdinalIgnoreCase)
        Alterou()
        Return Resposta.Texto(200, "Não colocação gravada.")
    End Function

    ' ---- new applications (upsert) ----

    Private Function NovaCandidatura(p As Pedido) As Resposta
        Dim c = p.Le(Of CandidaturaCab)()
        If c Is Nothing Then Return Resposta.Texto(400, "Erro: candidatura vazia.")
        Dim anoPedido = p.CabecalhoInt("AnoLetivo")
        If c.AnoLetivo = 0 Then c.AnoLetivo = anoPedido
        If c.AnoLetivo = 0 Then Return Resposta.Texto(400, "Erro: ano letivo em falta.")
        If anoPedido > 0 AndAlso anoPedido <> c.AnoLetivo Then Return Resposta.Texto(400, "Erro: a candidatura não é do ano letivo " & anoPedido & ".")
        If c.LinhasCandidatura Is Nothing OrElse Not c.LinhasCandidatura.Any() Then Return Resposta.Texto(400, "Erro: candidatura sem preferências.")
        If c.CodigoAgrupamentoMISIEnvio = 0 Then c.CodigoAgrupamentoMISIEnvio = p.Agrupamento
        If c.CodigoMunicipio = 0 Then c.CodigoMunicipio = p.Municipio

        Dim minhas = c.LinhasCandidatura.Where(Function(l) l.CodigoAgrupamento = p.Agrupamento).ToList()
        If Not minhas.Any() Then minhas = c.LinhasCandidatura
        For Each anoC In minhas.Select(Function(l) l.AnoCurricular).Distinct()
            If Not _armazem.JanelaAberta(c.AnoLetivo, anoC, False) Then
                Return Resposta.Texto(400, "Erro: o envio de candidaturas está fechado (" & Armazem.DescricaoAno(anoC) & ").")
            End If
        Next

        Dim existente As CandidaturaCab = DoPortal(c.IdMatriculaDoPortal).FirstOrDefault()
        If existente Is Nothing AndAlso c.Id > 0 Then existente = _armazem.Candidatura(c.Id)
        If existente Is Nothing AndAlso Not String.IsNullOrWhiteSpace(c.NumeroDeIdentificacao) Then
            Dim anos = AnosDe(c)
            existente = Candidaturas.FirstOrDefault(Function(x) x.NumeroDeIdentificacao = c.NumeroDeIdentificacao AndAlso x.AnoLetivo = c.AnoLetivo AndAlso
                                                        x.CodigoAgrupamentoMISIEnvio = c.CodigoAgrupamentoMISIEnvio AndAlso AnosDe(x).SequenceEqual(anos))
        End If

        If existente Is Nothing Then
            c.Id = _armazem.NovoIdCandidatura()
            If String.IsNullOrWhiteSpace(c.NumeroDeIdentificacao) Then c.NumeroDeIdentificacao = "CI " & ProximoNumeroInterno()
            AtribuiIdsLinhas(c, Nothing)
            _armazem.Normaliza(c)
            Candidaturas.Add(c)
            Alterou()
            Return Resposta.Texto(200, "Candidatura gravada com sucesso")
        End If

        If Not String.IsNullOrEmpty(c.CandidaturaHash) AndAlso c.CandidaturaHash = existente.CandidaturaHash AndAlso MesmasLinhas(c, existente) Then
            Return Resposta.Texto(200, "Candidatura supérflua")
        End If

        c.Id = existente.Id
        If String.IsNullOrWhiteSpace(c.NumeroDeIdentificacao) Then c.NumeroDeIdentificacao = existente.NumeroDeIdentificacao
        If c.Anotacoes Is Nothing Then c.Anotacoes = existente.Anotacoes
        c.CorrigidaPeloInovarAlunos = c.CorrigidaPeloInovarAlunos OrElse existente.CorrigidaPeloInovarAlunos
        AtribuiIdsLinhas(c, existente)
        _armazem.Normaliza(c)
        Candidaturas(Candidaturas.IndexOf(existente)) = c
        Alterou()
        Return Resposta.Texto(200, "Linhas gravadas com sucesso")
    End Function

    Private Shared Function AnosDe(c As CandidaturaCab) As List(Of Integer)
        Return c.LinhasCandidatura.Select(Function(l) l.AnoCurricular).Distinct().OrderBy(Function(a) a).ToList()
    End Function

    Private Shared Function MesmasLinhas(a As CandidaturaCab, b As CandidaturaCab) As Boolean
        If a.LinhasCandidatura.Count <> b.LinhasCandidatura.Count Then Return False
        For Each la In a.LinhasCandidatura
            Dim lb = b.LinhasCandidatura.FirstOrDefault(Function(x) x.OrdemPreferencia = la.OrdemPreferencia)
            If lb Is Nothing Then Return False
            If Not String.IsNullOrEmpty(la.Hash) OrElse Not String.IsNullOrEmpty(lb.Hash) Then
                If la.Hash <> lb.Hash Then Return False
            ElseIf la.CodigoEscola <> lb.CodigoEscola OrElse la.CodigoCurso <> lb.CodigoCurso OrElse la.AnoCurricular <> lb.AnoCurricular Then
                Return False
            End If
        Next
        Return True
    End Function

    ' A line keeps its Id only when it already belongs to this application and is not repeated in the body.
    Private Sub AtribuiIdsLinhas(c As CandidaturaCab, existente As CandidaturaCab)
        Dim usados As New HashSet(Of Integer)
        Dim proximo = _armazem.NovoIdLinha()
        Dim ordem = 0
        For Each l In c.LinhasCandidatura
            ordem += 1
            Dim valido = existente IsNot Nothing AndAlso l.Id > 0 AndAlso Not usados.Contains(l.Id) AndAlso
                         existente.LinhasCandidatura.Any(Function(x) x.Id = l.Id)
            If Not valido Then
                l.Id = proximo
                proximo += 1
            End If
            usados.Add(l.Id)
            If l.OrdemPreferencia <= 0 Then l.OrdemPreferencia = ordem
            If l.AnoLetivo = 0 Then l.AnoLetivo = c.AnoLetivo
        Next
    End Sub

    Private Function ProximoNumeroInterno() As Integer
        Dim maior = 0
        For Each c In Candidaturas
            Dim n As Integer
            If c.NumeroDeIdentificacao.ToUpperInvariant().StartsWith("CI ") AndAlso Integer.TryParse(c.NumeroDeIdentificacao.Substring(3).Trim(), n) Then
                maior = Math.Max(maior, n)
            End If
        Next
        Return maior + 1
    End Function

    ' ---- header and line updates ----

    ' The application of that pupil and school year, preferring one with a line of that curricular year.
    Private Function PorIdentificacao(numero As String, anoLetivo As Integer, anoCurricular As Integer) As CandidaturaCab
        Dim l = Candidaturas.Where(Function(c) c.AnoLetivo = anoLetivo AndAlso
                                       String.Equals(c.NumeroDeIdentificacao.Trim(), If(numero, "").Trim(), StringComparison.OrdinalIgnoreCase)).ToList()
        Dim doAno = l.FirstOrDefault(Function(c) c.LinhasCandidatura.Any(Function(x) Armazem.MesmoAno(x.AnoCurricular, anoCurricular)))
        Return If(doAno, l.FirstOrDefault())
    End Function

    Private Function AtualizaCabecalho(p As Pedido, correcao As Boolean) As Resposta
        Dim d = p.Le(Of DadosCabecalho)()
        If d Is Nothing OrElse String.IsNullOrWhiteSpace(d.NumeroDeIdentificacao) Then Return Resposta.Texto(400, "Erro: dados em falta.")
        Dim ano = If(d.AnoLetivo > 0, d.AnoLetivo, p.CabecalhoInt("AnoLetivo"))
        Dim c = PorIdentificacao(d.NumeroDeIdentificacao, ano, d.AnoCurricular)
        If c Is Nothing Then Return Resposta.Texto(404, "Candidatura não encontrada")

        c.NeeCei = d.NEECEI
        c.NeeReduzTurma = d.ReduzTurma
        c.PaisEstudantesMenores = d.PaisMenoresEEstudantes
        c.Repetente = d.Repetente
        c.ExcluidaDaSeriacao = d.ExcluidaDaSeriacao
        c.EncarregadoDelegadoNaoResidente = d.EEDelegadoNaoResidente
        c.CandidaturaTardia = d.CandidaturaTardia
        c.EscalaoAbonoFamilia = d.EscalaoAbonoFamilia
        If d.Proveniencia IsNot Nothing Then c.Proveniencia = d.Proveniencia
        If d.JustificacaoDaExclusao IsNot Nothing Then c.JustificacaoDaExclusao = d.JustificacaoDaExclusao
        If d.codPostalAluno IsNot Nothing Then c.CodigoPostalAluno = d.codPostalAluno
        If d.MoradaAlunos IsNot Nothing Then c.MoaradaAluno = d.MoradaAlunos
        If d.LocalidadeAluno IsNot Nothing Then c.LocalidadeAluno = d.LocalidadeAluno
        If d.codPostalMoradaEncEdu IsNot Nothing Then c.CodigoPostalResidenciaEncEduc = d.codPostalMoradaEncEdu
        If d.MoradaEncEdu IsNot Nothing Then c.MoaradaResidenciaEncEduc = d.MoradaEncEdu
        If d.LocalidadeMoradaEncEdu IsNot Nothing Then c.LocalidadeResidenciaEncEduc = d.LocalidadeMoradaEncEdu
        If d.codPostalTrabalhoEncEdu IsNot Nothing Then c.CodigoPostalTrabalhoEncEduc = d.codPostalTrabalhoEncEdu
        If d.MoradaTrabalhoEncEdu IsNot Nothing Then c.MoaradaTrabalhoEncEduc = d.MoradaTrabalhoEncEdu
        If d.LocalidadeTrabalhoEncEdu IsNot Nothing Then c.LocalidadeTrabalhoEncEduc = d.LocalidadeTrabalhoEncEdu
        If d.DataNascimento.Year > 1 Then c.DataNascimento = d.DataNascimento
        If d.Processo <> 0 Then c.Processo = d.Processo
        If d.CodigoAgrupamento > 0 Then c.CodigoAgrupamentoAnoAnterior = d.CodigoAgrupamento
        If d.CodigoEscola > 0 Then c.CodigoEscolaAnoAnterior = d.CodigoEscola
        If correcao Then c.CorrigidaPeloInovarAlunos = True
        _armazem.Normaliza(c)
        Alterou()
        Return Resposta.Texto(200, If(correcao, "Candidatura corrigida com sucesso", "Candidatura atualizada com sucesso"))
    End Function

    Private Function AtualizaLinha(p As Pedido) As Resposta
        Dim d = p.Le(Of DadosLinha)()
        If d Is Nothing Then Return Resposta.Texto(400, "Erro: dados em falta.")
        Dim c = _armazem.Candidatura(d.Fk_CandidaturasCab)
        If c Is Nothing Then Return Resposta.Texto(404, "Linha não encontrada")
        Dim l = c.LinhasCandidatura.FirstOrDefault(Function(x) x.CodigoEscola = d.CodigoEscolaAntiga AndAlso x.AnoCurricular = d.AnoCurricular)
        If l Is Nothing Then l = c.LinhasCandidatura.FirstOrDefault(Function(x) x.CodigoEscola = d.CodigoEscolaAntiga)
        If l Is Nothing Then Return Resposta.Texto(404, "Linha não encontrada")

        If d.CodigoEscola > 0 AndAlso d.CodigoEscola <> l.CodigoEscola Then
            ' An área de influência belongs to the school: a line moved elsewhere loses it.
            l.CodigoEscola = d.CodigoEscola
            l.SitInfluenciaMoradaAluno = 0
            l.SitInfluenciaMoradaResidenciaEncEduc = 0
            l.SitInfluenciaMoradaTrabalhoEncEduc = 0
        End If
        If d.CodigoAgrupamento > 0 Then l.CodigoAgrupamento = d.CodigoAgrupamento
        If d.CodigoMunicipio > 0 Then l.CodigoMunicipio = d.CodigoMunicipio
        If d.CodigoCurso > 0 Then l.CodigoCurso = d.CodigoCurso
        If d.NomeCurso IsNot Nothing Then l.NomeCurso = d.NomeCurso
        If d.Disciplinas IsNot Nothing Then l.DisciplinasDesejadas = d.Disciplinas
        l.FrequentouIpssDaArea = d.IPSS
        l.TemIrmaosNaEscola = d.TemIrmaoNaEscola
        If d.AnosEscolariedadeDosIrmaos IsNot Nothing Then l.AnosFreqIrmaos = d.AnosEscolariedadeDosIrmaos
        If d.NomeDosIrmaos IsNot Nothing Then l.NomesIrmaos = d.NomeDosIrmaos
        If d.ProcessosDosIrmaos IsNot Nothing Then l.ProcessosDosIrmaos = d.ProcessosDosIrmaos
        l.DisciplinasDeOpcaoSuportadas = d.DisciplinasDeOpcaoSuportadas
        l.IntegraUnidadeELI = d.IntegraUnidadeELI
        _armazem.Normaliza(c)
        Alterou()
        Return Resposta.Texto(200, "Linha da candidatura atualizada com sucesso")
    End Function

    Private Function Irmaos(p As Pedido) As Resposta
        Dim d = p.Le(Of PedidoIrmaos)()
        If d Is Nothing Then Return Resposta.Texto(400, "Erro: dados em falta.")
        Dim c As CandidaturaCab = Nothing
        Dim l = _armazem.Linha(d.IdCandidatura, c)
        If l Is Nothing Then Return Resposta.Texto(404, "Linha não encontrada")
        l.NomesIrmaos = d.Irmaos
        l.AnosFreqIrmaos = d.Anos
        l.ProcessosDosIrmaos = d.lProcessos
        l.TemIrmaosNaEscola = Not String.IsNullOrWhiteSpace(d.Irmaos) OrElse Not String.IsNullOrWhiteSpace(d.Anos) OrElse
                              (d.lProcessos IsNot Nothing AndAlso d.lProcessos.Any())
        Alterou()
        Return Resposta.Texto(200, "Irmãos atualizados com sucesso")
    End Function

    Private Function Anotacoes(p As Pedido) As Resposta
        Dim d = p.Le(Of PedidoAnotacao)()
        Dim c = If(d Is Nothing, Nothing, _armazem.Candidatura(d.IdCandidatura))
        If c Is Nothing Then Return Resposta.Texto(404, "Candidatura não encontrada")
        c.Anotacoes = d.Propvalue
        Alterou()
        Return Resposta.Texto(200, "Anotações gravadas")
    End Function

    Private Function Escalao(p As Pedido) As Resposta
        Dim l = DoPortal(p.Arg(0))
        If Not l.Any() Then Return Resposta.Texto(404, "Candidatura não encontrada")
        l.ForEach(Sub(c) c.EscalaoAbonoFamilia = p.ArgInt(1))
        Alterou()
        Return Resposta.Texto(200, "Escalão atualizado")
    End Function

    ' ---- deferral and conditional lines ----

    ' The 1.º ano lines are annulled and, when missing, a pre-school line at last year's school is added.
    Private Function AdiaIngresso(p As Pedido) As Resposta
        Dim c = _armazem.Candidatura(p.ArgInt(0))
        If c Is Nothing Then Return Resposta.Texto(404, "Candidatura não encontrada")
        For Each l In c.LinhasCandidatura.Where(Function(x) x.AnoCurricular = 5)
            l.InvalidadaPorForcaMaior = True
            l.ColocadaPorForcaMaior = False
            l.Validada = False
            l.EstadoSeriacao = CandidaturaLinha.EstadosEscola.Anulada
            l.JustificacaoForcaMaior = TextoAdiamento
        Next
        If Not c.LinhasCandidatura.Any(Function(x) Armazem.MesmoAno(x.AnoCurricular, 1)) Then
            Dim agr = If(c.CodigoAgrupamentoAnoAnterior > 0, c.CodigoAgrupamentoAnoAnterior, p.Agrupamento)
            Dim e = _armazem.Escola(c.CodigoEscolaAnoAnterior)
            c.LinhasCandidatura.Add(New CandidaturaLinha With {
                .Id = _armazem.NovoIdLinha(), .AnoLetivo = c.AnoLetivo, .AnoCurricular = 1,
                .CodigoCurso = 480, .NomeCurso = "Ensino Pré-Escolar",
                .CodigoEscola = c.CodigoEscolaAnoAnterior, .CodigoAgrupamento = agr,
                .CodigoMunicipio = If(e IsNot Nothing AndAlso e.CodigoMunicipio > 0, e.CodigoMunicipio, p.Municipio),
                .OrdemPreferencia = If(c.LinhasCandidatura.Any(), c.LinhasCandidatura.Max(Function(x) x.OrdemPreferencia), 0) + 1})
        End If
        c.JustificacaoDaExclusao = TextoAdiamento
        _armazem.Normaliza(c)
        Alterou()
        Return Resposta.Texto(200, "Adiamento de ingresso registado")
    End Function

    ' The conditional option of a child who may enter the 1.º ano: a pre-school line in the requester's group, at the
    ' JI the child attends (last year's school) when it is one of the group's, else at the group's JI.
    Private Function LinhaCondicional(p As Pedido) As Resposta
        Dim c = _armazem.Candidatura(p.ArgInt(0))
        If c Is Nothing Then Return Resposta.ComRazao(404, "Candidatura nao encontrada")
        Dim ja = c.LinhasCandidatura.FirstOrDefault(Function(x) Armazem.MesmoAno(x.AnoCurricular, 1) AndAlso x.CodigoAgrupamento = p.Agrupamento)
        If ja IsNot Nothing Then Return Resposta.Json(ja)
        Dim doAgr = _armazem.Escolas.Where(Function(e) e.CodigoAgrupamento = p.Agrupamento).ToList()
        Dim escola = doAgr.FirstOrDefault(Function(e) e.Codigo = c.CodigoEscolaAnoAnterior AndAlso e.Cursos.Contains(480))
        If escola Is Nothing Then escola = doAgr.FirstOrDefault(Function(e) e.Cursos.Contains(480))
        Dim l As New CandidaturaLinha With {
            .Id = _armazem.NovoIdLinha(), .AnoLetivo = c.AnoLetivo, .AnoCurricular = 1,
            .CodigoCurso = 480, .NomeCurso = "Ensino Pré-Escolar",
            .CodigoAgrupamento = p.Agrupamento, .CodigoMunicipio = p.Municipio,
            .CodigoEscola = If(escola IsNot Nothing, escola.Codigo, c.CodigoEscolaAnoAnterior),
            .OrdemPreferencia = If(c.LinhasCandidatura.Any(), c.LinhasCandidatura.Max(Function(x) x.OrdemPreferencia), 0) + 1}
        c.LinhasCandidatura.Add(l)
        _armazem.Normaliza(c)
        Alterou()
        Return Resposta.Json(l)
    End Function

    ' ---- deletions ----

    Private Sub Remove(c As CandidaturaCab)
        Candidaturas.Remove(c)
        _armazem.Ficheiros.RemoveAll(Function(f) f.Tipo = "RTP" AndAlso f.IdCandidatura = c.Id)
        For Each r In _armazem.Reclamacoes.Where(Function(x) x.IDCandidatura = c.Id AndAlso x.Estado = EstadoReclamacao.Pendente)
            r.Estado = EstadoReclamacao.Cancelada
            r.DataEstado = Now
        Next
    End Sub

    ' The reply's reason phrase is what the program shows.
    Private Function ApagaDaEscola(p As Pedido) As Resposta
        Dim d = p.Le(Of PedidoApagar)()
        If d Is Nothing Then Return Resposta.ComRazao(400, "Pedido invalido")
        Dim agr = If(d.CodigoAgrupamento > 0, d.CodigoAgrupamento, p.Agrupamento)
        Dim alvo = Candidaturas.Where(Function(c) c.NumeroDeIdentificacao = d.NumeroIdentificacao AndAlso c.AnoLetivo = d.AnoLetivo AndAlso
                                          c.CodigoAgrupamentoMISIEnvio = agr AndAlso
                                          c.LinhasCandidatura.Any(Function(l) Armazem.MesmoAno(l.AnoCurricular, d.AnoCurricular))).ToList()
        If Not alvo.Any() Then Return Resposta.ComRazao(404, "Candidatura nao encontrada")
        alvo.ForEach(AddressOf Remove)
        Alterou()
        Return Resposta.ComRazao(200, "Candidatura removida")
    End Function

    Private Function ApagaPorIdPortal(p As Pedido) As Resposta
        Dim alvo = DoPortal(p.Arg(0))
        If Not alvo.Any() Then Return Resposta.Texto(404, "Candidatura não encontrada")
        alvo.ForEach(AddressOf Remove)
        Alterou()
        Return Resposta.Texto(200, "Candidatura removida")
    End Function

    ' ---- schools and import log ----

    Private Function AtualizaEscolas(p As Pedido) As Resposta
        Dim l = If(p.Le(Of List(Of EscolaNome))(), New List(Of EscolaNome))
        For Each e In l.Where(Function(x) x.codigo > 0).GroupBy(Function(x) x.codigo).Select(Function(g) g.Last())
            Dim existe = _armazem.Escola(e.codigo)
            If existe Is Nothing Then
                _armazem.Escolas.Add(New Escola With {.Codigo = e.codigo, .Nome = e.nome})
            ElseIf Not String.IsNullOrWhiteSpace(e.nome) Then
                existe.Nome = e.nome
            End If
        Next
        Alterou()
        Return Resposta.Texto(200, "Escolas atualizadas")
    End Function

    Private Function RecebeLog(p As Pedido) As Resposta
        Dim l = p.Le(Of LogImportacao)()
        If l Is Nothing Then Return Resposta.Texto(400, "Erro: dados em falta.")
        If l.CodigoAgrupamento = 0 Then l.CodigoAgrupamento = p.Agrupamento
        If l.CodigoMunicipio = 0 Then l.CodigoMunicipio = p.Municipio
        If String.IsNullOrEmpty(l.AnoLetivo) Then l.AnoLetivo = p.Cabecalho("AnoLetivo")
        l.Data = Now
        _armazem.Logs.Add(l)
        Alterou()
        Return Resposta.Texto(200, "Registo gravado")
    End Function
End Class
