' Replacement of the municipality's central enrolment server: áreas de influência (set, remove, postal codes of
' the municipality) and complaints between groups (set, list, accept, contest). The address kinds: 1 residence of the
' guardian, 2 work of the guardian, 3 residence of the pupil. Situation of a line: 0 none, 1 área, 2 complaint.
Imports InovarSisoDal.CentralCandidaturas

Partial Public Class Servidor

    Private Shared Function Sit(l As CandidaturaLinha, tipo As Integer) As Integer
        Select Case tipo
            Case 1 : Return l.SitInfluenciaMoradaResidenciaEncEduc
            Case 2 : Return l.SitInfluenciaMoradaTrabalhoEncEduc
            Case Else : Return l.SitInfluenciaMoradaAluno
        End Select
    End Function

    Private Shared Sub PoeSit(l As CandidaturaLinha, tipo As Integer, valor As Integer)
        Select Case tipo
            Case 1 : l.SitInfluenciaMoradaResidenciaEncEduc = valor
            Case 2 : l.SitInfluenciaMoradaTrabalhoEncEduc = valor
            Case Else : l.SitInfluenciaMoradaAluno = valor
        End Select
    End Sub

    Private Shared Function Morada(c As CandidaturaCab, tipo As Integer) As String
        Select Case tipo
            Case 1 : Return c.GetMoradaCompletaResidenciaEncEdu()
            Case 2 : Return c.GetMoradaCompletaTrabalhoEncEdu()
            Case Else : Return c.GetMoradaCompletaResidenciaAluno()
        End Select
    End Function

    ' The application named by the headers (NumeroDeIdentificacao, AnoLetivo) with a line at CodigoEscola of the
    ' requester's group; Nothing and the refusal otherwise.
    Private Function PedidoDeArea(p As Pedido, ByRef c As CandidaturaCab, ByRef linhas As List(Of CandidaturaLinha)) As Resposta
        Dim escola = p.CabecalhoInt("CodigoEscola")
        Dim anoC = p.CabecalhoInt("AnoCurricular")
        Dim todas = Candidaturas.Where(Function(x) x.AnoLetivo = p.CabecalhoInt("AnoLetivo") AndAlso
                                           String.Equals(x.NumeroDeIdentificacao.Trim(), p.Cabecalho("NumeroDeIdentificacao").Trim(), StringComparison.OrdinalIgnoreCase) AndAlso
                                           x.LinhasCandidatura.Any(Function(l) l.CodigoEscola = escola)).ToList()
        c = If(todas.FirstOrDefault(Function(x) x.LinhasCandidatura.Any(Function(l) l.CodigoEscola = escola AndAlso Armazem.MesmoAno(l.AnoCurricular, anoC))),
               todas.FirstOrDefault())
        If c Is Nothing Then Return Resposta.Texto(404, "Candidatura não encontrada")
        linhas = c.LinhasCandidatura.Where(Function(l) l.CodigoEscola = escola).ToList()
        If Not linhas.Any(Function(l) l.CodigoAgrupamento = p.Agrupamento) Then
            Return Resposta.Texto(400, "A escola " & escola & " não pertence a este agrupamento.")
        End If
        Return Nothing
    End Function

    Private Function MarcaArea(p As Pedido, tipo As Integer) As Resposta
        Dim c As CandidaturaCab = Nothing, linhas As List(Of CandidaturaLinha) = Nothing
        Dim recusa = PedidoDeArea(p, c, linhas)
        If recusa IsNot Nothing Then Return recusa
        Dim escola = p.CabecalhoInt("CodigoEscola")
        If c.LinhasCandidatura.Any(Function(l) l.CodigoEscola <> escola AndAlso Sit(l, tipo) = 1) Then
            Return Resposta.Texto(400, "Área de influência já atribuída noutra preferência")
        End If
        linhas.ForEach(Sub(l) PoeSit(l, tipo, 1))
        Alterou()
        Return Resposta.Texto(200, "Área de influência atribuída")
    End Function

    Private Function Reclama(p As Pedido, tipo As Integer) As Resposta
        Dim c As CandidaturaCab = Nothing, linhas As List(Of CandidaturaLinha) = Nothing
        Dim recusa = PedidoDeArea(p, c, linhas)
        If recusa IsNot Nothing Then Return recusa
        Dim escola = p.CabecalhoInt("CodigoEscola")
        Dim detentora = c.LinhasCandidatura.FirstOrDefault(Function(l) l.CodigoEscola <> escola AndAlso Sit(l, tipo) = 1)
        If detentora Is Nothing Then Return Resposta.Texto(400, "Nenhuma outra preferência tem esta área de influência")
        Dim cid = c
        If _armazem.Reclamacoes.Any(Function(r) r.IDCandidatura = cid.Id AndAlso r.TipoMorada = tipo AndAlso r.CodigoEscolaReclama = escola AndAlso
                                        r.Estado = EstadoReclamacao.Pendente) Then
            Return Resposta.Texto(400, "Já existe uma reclamação pendente")
        End If
        linhas.ForEach(Sub(l) PoeSit(l, tipo, 2))
        _armazem.Reclamacoes.Add(New Reclamacao With {
            .Id = _armazem.NovoIdReclamacao(),
            .NumeroDeIdentificacao = c.NumeroDeIdentificacao, .Nome = c.NomeAluno,
            .CodigoAgrupamentoReclama = p.Agrupamento, .CodigoEscolaReclama = escola,
            .NomeEscolaReclama = _armazem.NomeEscola(escola), .NomeAgrupamentoReclama = _armazem.NomeAgrupamento(p.Agrupamento),
            .CodigoAgrupamentoReclamado = detentora.CodigoAgrupamento, .CodigoEscolaReclamada = detentora.CodigoEscola,
            .NomeEscolaReclamada = _armazem.NomeEscola(detentora.CodigoEscola), .NomeAgrupamentoReclamado = _armazem.NomeAgrupamento(detentora.CodigoAgrupamento),
            .MoradaReclamada = Morada(c, tipo), .DataReclamacao = Now, .Estado = EstadoReclamacao.Pendente, .DataEstado = Now,
            .AnoLetivo = c.AnoLetivo, .CodigoMunicipio = p.Municipio, .IDCandidatura = c.Id, .TipoMorada = tipo,
            .LoginInovar = p.Cabecalho("loginInovar")})
        Alterou()
        Return Resposta.Texto(200, "Reclamação registada")
    End Function

    ' Clears the área or the complaint at that school; its open complaints are cancelled.
    Private Function RemoveArea(p As Pedido, tipo As Integer) As Resposta
        Dim c As CandidaturaCab = Nothing, linhas As List(Of CandidaturaLinha) = Nothing
        Dim recusa = PedidoDeArea(p, c, linhas)
        If recusa IsNot Nothing Then Return recusa
        Dim escola = p.CabecalhoInt("CodigoEscola")
        linhas.ForEach(Sub(l) PoeSit(l, tipo, 0))
        Dim cid = c
        For Each r In _armazem.Reclamacoes.Where(Function(x) x.IDCandidatura = cid.Id AndAlso x.TipoMorada = tipo AndAlso x.CodigoEscolaReclama = escola AndAlso
                                                     (x.Estado = EstadoReclamacao.Pendente OrElse x.Estado = EstadoReclamacao.NaoAceite))
            r.Estado = EstadoReclamacao.Cancelada
            r.DataEstado = Now
        Next
        Alterou()
        Return Resposta.Texto(200, "Área de influência removida")
    End Function

    ' The postal code normalised as the program does (dddd-ddd, or dddd as dddd-000); true when its first four
    ' digits are the requester's municipality's.
    Private Function ValidaCP(p As Pedido) As Resposta
        Dim texto = p.Arg(0)
        Dim m = Text.RegularExpressions.Regex.Match(texto, "\d{4}(-\d{3})")
        If Not m.Success Then m = Text.RegularExpressions.Regex.Match(texto, "\d{4}")
        If Not m.Success Then Return Resposta.Json(False)
        Dim cp4 = m.Value.Substring(0, 4)
        Dim mun = _armazem.Municipios.FirstOrDefault(Function(x) x.Codigo = p.Municipio)
        Return Resposta.Json(mun IsNot Nothing AndAlso mun.CodigosPostais.Contains(cp4))
    End Function

    ' The pending complaints against the requester's group in that school year.
    Private Function ReclamacoesPendentes(p As Pedido) As Resposta
        Dim ano = p.CabecalhoInt("AnoLetivo")
        Dim l = _armazem.Reclamacoes.Where(Function(r) r.CodigoAgrupamentoReclamado = p.Agrupamento AndAlso r.AnoLetivo = ano AndAlso
                                               r.Estado = EstadoReclamacao.Pendente).OrderBy(Function(r) r.DataReclamacao).ToList()
        Return Resposta.Json(l)
    End Function

    ' Accepting moves the área from the line that held it to the claimant's lines; contesting leaves the complaint
    ' for the municipality.
    Private Function DecideReclamacao(p As Pedido, aceita As Boolean) As Resposta
        Dim id = p.CabecalhoInt("IDReclamacao")
        Dim r = _armazem.Reclamacoes.FirstOrDefault(Function(x) x.Id = id)
        If r Is Nothing Then Return Resposta.Texto(400, "Reclamação não encontrada")
        If r.CodigoAgrupamentoReclamado <> p.Agrupamento Then Return Resposta.Texto(400, "A reclamação não é dirigida a este agrupamento")
        If r.Estado <> EstadoReclamacao.Pendente Then Return Resposta.Texto(400, "A reclamação não está pendente")
        r.Estado = If(aceita, EstadoReclamacao.Aceite, EstadoReclamacao.NaoAceite)
        r.DataEstado = Now
        If aceita Then
            Dim c = _armazem.Candidatura(r.IDCandidatura)
            If c IsNot Nothing Then
                For Each l In c.LinhasCandidatura
                    If l.CodigoEscola = r.CodigoEscolaReclamada AndAlso Sit(l, r.TipoMorada) = 1 Then PoeSit(l, r.TipoMorada, 0)
                    If l.CodigoEscola = r.CodigoEscolaReclama Then PoeSit(l, r.TipoMorada, 1)
                Next
            End If
        End If
        Alterou()
        Return Resposta.Texto(200, If(aceita, "Reclamação aceite", "Reclamação contestada"))
    End Function
End Class
