' Replacement of the municipality's central enrolment server: files (RTP proofs, import zips), the published
' placement lists and the comparator (offers, candidates, and the criteria matrix as text).
Imports System.IO
Imports System.IO.Compression
Imports InovarSisoDal.CentralCandidaturas

Partial Public Class Servidor

    ' ---- RTP proofs and import zips ----

    Private Function GravaRTP(p As Pedido) As Resposta
        Dim c = _armazem.Candidatura(p.CabecalhoInt("MyIdCandidaturaCab"))
        If c Is Nothing Then Return Resposta.Texto(404, "Candidatura não encontrada")
        Dim partes = p.Partes()
        Dim parte = If(partes.FirstOrDefault(Function(x) x.Item1 = "RTP"), partes.FirstOrDefault())
        If parte Is Nothing Then Return Resposta.Texto(400, "Erro: ficheiro em falta.")
        Dim nome = p.Cabecalho("MyFileName")
        If String.IsNullOrEmpty(nome) Then nome = parte.Item2
        _armazem.Ficheiros.RemoveAll(Function(f) f.Tipo = "RTP" AndAlso f.IdCandidatura = c.Id)
        _armazem.Ficheiros.Add(New Ficheiro With {.Tipo = "RTP", .IdCandidatura = c.Id, .CodigoAgrupamento = p.Agrupamento,
                                                  .Nome = nome, .Conteudo = parte.Item3, .Data = Now})
        Alterou()
        Return Resposta.Texto(200, "Anexo gravado")
    End Function

    Private Function ApagaRTP(p As Pedido) As Resposta
        Dim id = p.ArgInt(0)
        If _armazem.Ficheiros.RemoveAll(Function(f) f.Tipo = "RTP" AndAlso f.IdCandidatura = id) > 0 Then Alterou()
        Return Resposta.Texto(200, "Anexo removido")
    End Function

    ' The program reads the file name from the "Name" header, which must be there even when there is no file.
    Private Function LeRTP(p As Pedido) As Resposta
        Dim id = p.ArgInt(0)
        Dim f = _armazem.Ficheiros.FirstOrDefault(Function(x) x.Tipo = "RTP" AndAlso x.IdCandidatura = id)
        Dim r = Resposta.Bytes(If(f Is Nothing, New Byte() {}, f.Conteudo), "application/octet-stream")
        r.Cabecalhos.Add(New KeyValuePair(Of String, String)("Name", If(f Is Nothing, "", f.Nome)))
        Return r
    End Function

    Private Function RecebeZip(p As Pedido) As Resposta
        Dim parte = p.Partes().FirstOrDefault()
        If parte Is Nothing Then Return Resposta.Texto(400, "Erro: ficheiro em falta.")
        _armazem.Ficheiros.Add(New Ficheiro With {.Tipo = "ZIP", .CodigoAgrupamento = p.Agrupamento, .AnoCurricular = p.CabecalhoInt("AnoCurricular"),
                                                  .Nome = parte.Item2, .Conteudo = parte.Item3, .Data = Now})
        Alterou()
        Return Resposta.Texto(200, "Ficheiro recebido")
    End Function

    ' ---- placement lists ----

    Private Function Publicacoes(p As Pedido) As Resposta
        Dim ano = p.ArgInt(0)
        Dim l = _armazem.Publicacoes.Where(Function(x) x.AnoLetivo = ano AndAlso x.CodigoMunicipio = p.Municipio).OrderBy(Function(x) x.IdAno) _
                    .Select(Function(x) New PublicacaoColocados With {.IdAno = x.IdAno, .NomeAno = x.NomeAno,
                                                                      .URLDownloadFicheiro = "/api/candidaturas/Colocados/" & x.AnoLetivo & "/" & x.IdAno}).ToList()
        Return Resposta.Json(l)
    End Function

    ' The requester's valid lines of a published year, by school, placed first, then by the seriation order; a zip holding
    ' colocados.csv (";"-separated, UTF-8), or colocados.txt (the same rows as plain text) when a PDF is asked for.
    Private Function ListaColocados(p As Pedido) As Resposta
        Dim ano = p.ArgInt(0), idAno = p.ArgInt(1)
        If Not _armazem.Publicacoes.Any(Function(x) x.AnoLetivo = ano AndAlso x.IdAno = idAno AndAlso x.CodigoMunicipio = p.Municipio) Then
            Return Resposta.Texto(404, "Lista não publicada")
        End If
        Dim candidatos = (From c In Candidaturas Where c.AnoLetivo = ano
                          From l In c.LinhasCandidatura Where l.CodigoAgrupamento = p.Agrupamento AndAlso Armazem.MesmoAno(l.AnoCurricular, idAno) AndAlso Not l.InvalidadaPorForcaMaior
                          Select Tuple.Create(c, l)).ToList()
        Dim ordenados = candidatos.GroupBy(Function(t) t.Item2.CodigoEscola).OrderBy(Function(g) g.Key) _
                                  .SelectMany(Function(g) g.Where(Function(t) t.Item2.Colocada).OrderBy(Function(t) t, OrdemSeriacao()) _
                                                          .Concat(g.Where(Function(t) Not t.Item2.Colocada).OrderBy(Function(t) t, OrdemSeriacao())))
        Dim linhas As New List(Of String())
        linhas.Add({"Escola", "Curso", "Ano", "Número de identificação", "Nome", "Preferência", "Colocado"})
        For Each t In ordenados
            Dim c = t.Item1, l = t.Item2
            linhas.Add({Campo(_armazem.NomeEscola(l.CodigoEscola)), Campo(l.NomeCurso), Campo(Armazem.DescricaoAno(l.AnoCurricular)),
                        Campo(c.NumeroDeIdentificacao), Campo(c.NomeAluno), l.OrdemPreferencia & ".ª", If(l.Colocada, "Sim", "Não")})
        Next
        Dim texto = p.ArgInt(2) = InovarMais.Core.Shared.DownloadContentType.PDF
        Dim conteudo As New Text.StringBuilder()
        For Each campos In linhas
            If texto Then
                conteudo.AppendLine(String.Join(" | ", campos.Select(Function(x, i) x.PadRight(linhas.Max(Function(r) r(i).Length)))))
            Else
                conteudo.AppendLine(String.Join(";", campos))
            End If
        Next
        Using ms As New MemoryStream()
            Using zip As New ZipArchive(ms, ZipArchiveMode.Create, True)
                Using w As New StreamWriter(zip.CreateEntry(If(texto, "colocados.txt", "colocados.csv")).Open(), New Text.UTF8Encoding(True))
                    w.Write(conteudo.ToString())
                End Using
            End Using
            Return Resposta.Bytes(ms.ToArray(), "application/zip")
        End Using
    End Function

    Private Shared Function Campo(s As String) As String
        Return If(s, "").Replace(";", ",").Replace(vbCr, " ").Replace(vbLf, " ")
    End Function

    ' ---- comparator ----

    Private Function Ofertas(p As Pedido) As Resposta
        Dim agr = p.ArgInt(0), ano = p.ArgInt(1), anoC = p.ArgInt(2)
        Dim linhas = Candidaturas.Where(Function(c) c.AnoLetivo = ano).SelectMany(Function(c) c.LinhasCandidatura) _
                                 .Where(Function(l) l.CodigoAgrupamento = agr AndAlso Armazem.MesmoAno(l.AnoCurricular, anoC))
        Dim r = linhas.GroupBy(Function(l) l.CodigoEscola).Select(
            Function(g) New Oferta With {
                .CodigoEscola = g.Key,
                .NomeEscola = If(_armazem.NomeEscola(g.Key) <> "", _armazem.NomeEscola(g.Key), If(g.First().NomeEscola, "Escola " & g.Key)),
                .Cursos = g.GroupBy(Function(l) l.CodigoCurso).OrderBy(Function(cg) cg.Key) _
                           .Select(Function(cg) New CursoOferta With {.CodigoCurso = cg.Key, .NomeCurso = cg.First().NomeCurso}).ToList()}) _
            .OrderBy(Function(o) o.NomeEscola).ToList()
        Return Resposta.Json(r)
    End Function

    ' The competing lines (not excluded, not annulled) of a school and course.
    Private Function CandidatosComparador(p As Pedido) As Resposta
        Dim agr = p.ArgInt(0), ano = p.ArgInt(1), anoC = p.ArgInt(2), escola = p.ArgInt(3), curso = p.ArgInt(4)
        Dim r = Candidaturas.Where(Function(c) c.AnoLetivo = ano AndAlso Not c.ExcluidaDaSeriacao).SelectMany(Function(c) c.LinhasCandidatura) _
                            .Where(Function(l) l.CodigoAgrupamento = agr AndAlso Armazem.MesmoAno(l.AnoCurricular, anoC) AndAlso
                                               l.CodigoEscola = escola AndAlso l.CodigoCurso = curso AndAlso Not l.InvalidadaPorForcaMaior) _
                            .OrderBy(Function(l) l.OrdemPreferencia).ThenBy(Function(l) l.NomeAluno).ToList()
        Return Resposta.Json(r)
    End Function

    ' The priority criteria in seriation order; each gives (text, whether it counts in favour).
    Private Shared Function Criterios() As List(Of Tuple(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean)))
        Dim l As New List(Of Tuple(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean)))
        l.Add(Tuple.Create(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))("NEE / currículo específico individual", Function(c, x) c.NeeCei))
        l.Add(Tuple.Create(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))("Irmãos a frequentar o estabelecimento", Function(c, x) x.TemIrmaosNaEscola))
        l.Add(Tuple.Create(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))("Escalão A do abono de família", Function(c, x) c.EscalaoAbonoFamilia = 1))
        l.Add(Tuple.Create(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))("Área de influência (residência do EE)", Function(c, x) x.SitInfluenciaMoradaResidenciaEncEduc = 1))
        l.Add(Tuple.Create(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))("Área de influência (trabalho do EE)", Function(c, x) x.SitInfluenciaMoradaTrabalhoEncEduc = 1))
        l.Add(Tuple.Create(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))("Frequentou IPSS da área", Function(c, x) x.FrequentouIpssDaArea))
        l.Add(Tuple.Create(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))("Área de influência (residência do aluno)", Function(c, x) x.SitInfluenciaMoradaAluno = 1))
        l.Add(Tuple.Create(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))("Escalão B do abono de família", Function(c, x) c.EscalaoAbonoFamilia = 2))
        l.Add(Tuple.Create(Of String, Func(Of CandidaturaCab, CandidaturaLinha, Boolean))("Candidatura dentro do prazo", Function(c, x) Not c.CandidaturaTardia))
        Return l
    End Function

    ' Seriation order: each criterion in favour first, then the older pupil, then the better preference, then name.
    Private Shared Function OrdemSeriacao() As IComparer(Of Tuple(Of CandidaturaCab, CandidaturaLinha))
        Return Comparer(Of Tuple(Of CandidaturaCab, CandidaturaLinha)).Create(
            Function(a, b)
                For Each cr In Criterios()
                    Dim va = cr.Item2(a.Item1, a.Item2), vb = cr.Item2(b.Item1, b.Item2)
                    If va <> vb Then Return If(va, -1, 1)
                Next
                Dim na = If(a.Item1.DataNascimento.Year > 1, a.Item1.DataNascimento, Date.MaxValue)
                Dim nb = If(b.Item1.DataNascimento.Year > 1, b.Item1.DataNascimento, Date.MaxValue)
                If na <> nb Then Return na.CompareTo(nb)
                If a.Item2.OrdemPreferencia <> b.Item2.OrdemPreferencia Then Return a.Item2.OrdemPreferencia.CompareTo(b.Item2.OrdemPreferencia)
                Return String.Compare(a.Item1.NomeAluno, b.Item1.NomeAluno, StringComparison.CurrentCulture)
            End Function)
    End Function

    ' The criteria matrix as the program parses it: a JSON string of ";" rows joined by \r\n (and one at the end),
    ' row 0 the pupils' names, column 0 the criterion; a single line when no pupil can be compared.
    Private Function Compara(p As Pedido) As Resposta
        Dim d = p.Le(Of PedidoComparador)()
        If d Is Nothing OrElse d.Alunos Is Nothing OrElse Not d.Alunos.Any() Then Return Resposta.Json("Não foram indicados alunos para comparar.")
        Dim alunos As New List(Of Tuple(Of CandidaturaCab, CandidaturaLinha))
        For Each a In d.Alunos
            Dim numero = If(a.NIF, a.CodigoInterno)
            Dim c = Candidaturas.FirstOrDefault(Function(x) x.AnoLetivo = d.AnoLetivo AndAlso x.NumeroDeIdentificacao = numero AndAlso
                                                    x.LinhasCandidatura.Any(Function(l) l.CodigoEscola = d.CodigoEscola AndAlso Armazem.MesmoAno(l.AnoCurricular, d.AnoCurricular)))
            If c Is Nothing OrElse alunos.Any(Function(t) t.Item1 Is c) Then Continue For
            alunos.Add(Tuple.Create(c, c.LinhasCandidatura.First(Function(l) l.CodigoEscola = d.CodigoEscola AndAlso Armazem.MesmoAno(l.AnoCurricular, d.AnoCurricular))))
        Next
        If Not alunos.Any() Then Return Resposta.Json("Nenhum dos alunos indicados tem candidatura a esta escola neste ano.")

        Dim ordenados = alunos.OrderBy(Function(t) t, OrdemSeriacao()).ToList()
        Dim linhas As New List(Of String)
        linhas.Add("Critério;" & String.Join(";", alunos.Select(Function(t) Campo(t.Item1.NomeAluno))))
        linhas.Add("Número de identificação;" & String.Join(";", alunos.Select(Function(t) Campo(t.Item1.NumeroDeIdentificacao))))
        linhas.Add("Preferência;" & String.Join(";", alunos.Select(Function(t) t.Item2.OrdemPreferencia & ".ª")))
        For Each cr In Criterios()
            linhas.Add(cr.Item1 & ";" & String.Join(";", alunos.Select(Function(t) TextoCriterio(cr.Item1, cr.Item2(t.Item1, t.Item2), t.Item2))))
        Next
        Dim dia15 As New Date(d.AnoLetivo, 9, 15)
        linhas.Add("Idade a " & dia15.ToString("dd/MM/yyyy") & ";" & String.Join(";", alunos.Select(Function(t) Idade(t.Item1.DataNascimento, dia15))))
        linhas.Add("Posição relativa;" & String.Join(";", alunos.Select(Function(t) (ordenados.IndexOf(t) + 1) & ".º")))
        Return Resposta.Json(String.Join(vbCrLf, linhas) & vbCrLf)
    End Function

    Private Shared Function TextoCriterio(criterio As String, aFavor As Boolean, l As CandidaturaLinha) As String
        If aFavor Then Return "Sim"
        Dim emReclamacao = (criterio.Contains("residência do EE") AndAlso l.SitInfluenciaMoradaResidenciaEncEduc = 2) OrElse
                           (criterio.Contains("trabalho do EE") AndAlso l.SitInfluenciaMoradaTrabalhoEncEduc = 2) OrElse
                           (criterio.Contains("residência do aluno") AndAlso l.SitInfluenciaMoradaAluno = 2)
        Return If(emReclamacao, "Não (em reclamação)", "Não")
    End Function

    Private Shared Function Idade(nascimento As Date, em As Date) As String
        If nascimento.Year <= 1 OrElse nascimento > em Then Return "Desconhecida"
        Dim meses = (em.Year - nascimento.Year) * 12 + em.Month - nascimento.Month
        If em.Day < nascimento.Day Then meses -= 1
        Return (meses \ 12) & " anos e " & (meses Mod 12) & " meses"
    End Function
End Class
