' Replacement of the municipality's central enrolment server: the HTTP side. An HttpListener on 127.0.0.1 that checks
' the apikey header against the store, routes /api/<controller>/<action>/<args> (case-blind, repeated slashes
' collapsed), answers and saves the store after each change. Usable in-process: New, Start, [Stop].
Imports System.Collections.Specialized
Imports System.Net
Imports System.Threading

Partial Public Class Servidor
    Private ReadOnly _porta As Integer
    Private ReadOnly _ficheiro As String
    Private _armazem As Armazem
    Private _ouvinte As HttpListener
    Private _fio As Thread
    Private _alterado As Boolean

    Public Sub New(porta As Integer, ficheiro As String)
        _porta = porta
        _ficheiro = IO.Path.GetFullPath(ficheiro)
    End Sub

    Public Sub Start()
        _armazem = Armazem.Carrega(_ficheiro)
        _ouvinte = New HttpListener()
        _ouvinte.Prefixes.Add("http://127.0.0.1:" & _porta & "/")
        _ouvinte.Start()
        _fio = New Thread(AddressOf Escuta) With {.IsBackground = True, .Name = "Central"}
        _fio.Start()
    End Sub

    Public Sub [Stop]()
        If _ouvinte Is Nothing Then Return
        Try
            _ouvinte.Stop()
            _ouvinte.Close()
        Catch
        End Try
        _fio.Join(5000)
        _ouvinte = Nothing
    End Sub

    ' A free TCP port on 127.0.0.1, for starting the server in tests.
    Public Shared Function PortaLivre() As Integer
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    ' One request at a time: the store needs no locking.
    Private Sub Escuta()
        Do
            Dim ctx As HttpListenerContext
            Try
                ctx = _ouvinte.GetContext()
            Catch
                Return
            End Try
            Try
                Atende(ctx)
            Catch ex As Exception
                Try
                    Envia(ctx, Resposta.Texto(500, ex.Message))
                Catch
                End Try
            End Try
        Loop
    End Sub

    Private Sub Atende(ctx As HttpListenerContext)
        Dim req = ctx.Request
        Dim p As New Pedido With {.Metodo = req.HttpMethod.ToUpperInvariant(), .Cabecalhos = req.Headers, .TipoConteudo = req.ContentType}
        Using ms As New IO.MemoryStream()
            req.InputStream.CopyTo(ms)
            p.Corpo = ms.ToArray()
        End Using

        Dim caminho = req.RawUrl
        Dim q = caminho.IndexOf("?"c)
        If q >= 0 Then caminho = caminho.Substring(0, q)
        Dim segs = caminho.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) Uri.UnescapeDataString(s)).ToList()

        Dim chave = _armazem.Chaves.FirstOrDefault(Function(c) c.Chave = p.Cabecalho("apikey"))
        If chave Is Nothing OrElse String.IsNullOrEmpty(chave.Chave) Then
            Envia(ctx, Resposta.Texto(401, "Chave de acesso inválida"))
            Return
        End If
        p.Agrupamento = chave.CodigoAgrupamento
        p.Municipio = chave.CodigoMunicipio

        If segs.Count < 2 OrElse Not segs(0).Equals("api", StringComparison.OrdinalIgnoreCase) Then
            Envia(ctx, Resposta.Texto(404, "Endereço desconhecido"))
            Return
        End If
        Dim rota = p.Metodo & " " & segs(1).ToLowerInvariant() & "/" & If(segs.Count > 2, segs(2).ToLowerInvariant(), "")
        p.Args = segs.Skip(3).ToArray()

        _alterado = False
        Dim r = Encaminha(rota, p)
        If _alterado Then _armazem.Grava(_ficheiro)
        Envia(ctx, r)
    End Sub

    ' Called by every handler that changed the store; the store is saved before the reply goes out.
    Private Sub Alterou()
        _alterado = True
    End Sub

    Private Shared Sub Envia(ctx As HttpListenerContext, r As Resposta)
        Dim resp = ctx.Response
        resp.StatusCode = r.Estado
        If Not String.IsNullOrEmpty(r.Razao) Then resp.StatusDescription = r.Razao
        For Each h In r.Cabecalhos
            resp.Headers.Add(h.Key, h.Value)
        Next
        Dim dados = If(r.Conteudo, New Byte() {})
        If r.Tipo IsNot Nothing Then resp.ContentType = r.Tipo
        resp.ContentLength64 = dados.Length
        resp.OutputStream.Write(dados, 0, dados.Length)
        resp.OutputStream.Close()
    End Sub

    Private Function Encaminha(rota As String, p As Pedido) As Resposta
        Select Case rota
            ' Windows
            Case "GET candidaturas/edicaocandidaturas" : Return Janela(p, True)
            Case "GET candidaturas/enviodecandidaturas" : Return Janela(p, False)
            ' Lists and readings
            Case "GET candidaturas/getforanoletivo" : Return ListaDoAno(p)
            Case "GET candidaturas/getbyid" : Return PorId(p)
            Case "GET candidaturas/getcandidaturabyidportal" : Return PorIdPortal(p)
            Case "GET candidaturas/getlogimportacao" : Return UltimaImportacao(p)
            Case "POST candidaturas/gethashesfor" : Return Hashes(p)
            Case "POST candidaturas/getalunosparafora" : Return AlunosParaFora(p)
            ' Changes to applications
            Case "POST candidaturas/validacandidatura" : Return Valida(p)
            Case "GET candidaturas/marcacolucacaonalinha" : Return MarcaColocacao(p)
            Case "GET candidaturas/updatenaocolocacao" : Return NaoColocacao(p)
            Case "POST candidaturas/novacandidatura" : Return NovaCandidatura(p)
            Case "POST candidaturas/atualizadadoscandidatura" : Return AtualizaCabecalho(p, False)
            Case "POST candidaturas/corrigedadoscandidaturainovaralunos" : Return AtualizaCabecalho(p, True)
            Case "POST candidaturas/atualizadadosdalinhadacandidatura" : Return AtualizaLinha(p)
            Case "POST candidaturas/apagacandidaturadaescola" : Return ApagaDaEscola(p)
            Case "DELETE candidaturas/byidportal" : Return ApagaPorIdPortal(p)
            Case "POST candidaturas/adiaringresso" : Return AdiaIngresso(p)
            Case "POST candidaturas/novalinhacandidaturacondicional" : Return LinhaCondicional(p)
            Case "POST candidaturas/updateanotacoes" : Return Anotacoes(p)
            Case "POST candidaturas/updateirmaoscandidatura" : Return Irmaos(p)
            Case "GET candidaturas/updateescalao" : Return Escalao(p)
            Case "POST candidaturas/updateschools" : Return AtualizaEscolas(p)
            Case "POST candidaturas/recebelog" : Return RecebeLog(p)
            ' Files and placement lists
            Case "POST candidaturas/savertp" : Return GravaRTP(p)
            Case "POST candidaturas/deletertp" : Return ApagaRTP(p)
            Case "GET candidaturas/getrtp" : Return LeRTP(p)
            Case "POST candidaturas/sendfiles" : Return RecebeZip(p)
            Case "GET candidaturas/verificarcolocados" : Return Publicacoes(p)
            Case "GET candidaturas/colocados" : Return ListaColocados(p)
            ' Comparator
            Case "GET comparador/daofertas" : Return Ofertas(p)
            Case "GET comparador/dacandidaturas" : Return CandidatosComparador(p)
            Case "POST comparador/" : Return Compara(p)
            ' Áreas de influência and complaints
            Case "GET areasinfluencia/validacp" : Return ValidaCP(p)
            Case "GET areasinfluencia/setareainfluenciaresidenciaee" : Return MarcaArea(p, 1)
            Case "GET areasinfluencia/setareainfluenciatrabalhoee" : Return MarcaArea(p, 2)
            Case "GET areasinfluencia/setareainfluenciaresidenciaaluno" : Return MarcaArea(p, 3)
            Case "GET areasinfluencia/setreclamacaoresidenciaee" : Return Reclama(p, 1)
            Case "GET areasinfluencia/setreclamacaotrabalhoee" : Return Reclama(p, 2)
            Case "GET areasinfluencia/setreclamacaoresidenciaaluno" : Return Reclama(p, 3)
            Case "GET reclamacao/removeareainfluenciaereclamacaoresidenciaee" : Return RemoveArea(p, 1)
            Case "GET reclamacao/removeareainfluenciaereclamacaotrabalhoee" : Return RemoveArea(p, 2)
            Case "GET reclamacao/removeareainfluenciaereclamacaoresidenciaaluno" : Return RemoveArea(p, 3)
            Case "GET reclamacao/get" : Return ReclamacoesPendentes(p)
            Case "GET reclamacao/aceitareclamacao" : Return DecideReclamacao(p, True)
            Case "GET reclamacao/naoaceitareclamacao" : Return DecideReclamacao(p, False)
        End Select
        Return Resposta.Texto(404, "Endereço desconhecido: " & rota)
    End Function
End Class

' One request: method, headers, body, the path arguments after the action and who asks (from the apikey).
Friend Class Pedido
    Public Metodo As String
    Public Cabecalhos As NameValueCollection
    Public TipoConteudo As String
    Public Corpo As Byte()
    Public Args As String()
    Public Agrupamento As Integer
    Public Municipio As Integer

    Public Function Cabecalho(nome As String) As String
        Return If(Cabecalhos(nome), "")
    End Function

    Public Function CabecalhoInt(nome As String) As Integer
        Dim v As Integer
        Integer.TryParse(Cabecalho(nome).Trim(), v)
        Return v
    End Function

    Public Function CabecalhoBool(nome As String) As Boolean
        Return Cabecalho(nome).Trim().Equals("true", StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function Arg(i As Integer) As String
        Return If(i < Args.Length, Args(i), "")
    End Function

    Public Function ArgInt(i As Integer) As Integer
        Dim v As Integer
        Integer.TryParse(Arg(i), v)
        Return v
    End Function

    Public Function Texto() As String
        Return Text.Encoding.UTF8.GetString(Corpo)
    End Function

    Public Function Le(Of T)() As T
        Dim s = Texto()
        If String.IsNullOrWhiteSpace(s) Then Return Nothing
        Return Json.Le(Of T)(s)
    End Function

    ' The parts of a multipart/form-data body: (field name, file name, bytes).
    Public Function Partes() As List(Of Tuple(Of String, String, Byte()))
        Dim r As New List(Of Tuple(Of String, String, Byte()))
        Dim m = Text.RegularExpressions.Regex.Match(If(TipoConteudo, ""), "boundary=""?([^"";]+)""?")
        If Not m.Success Then Return r
        Dim latin = Text.Encoding.GetEncoding(28591)  ' one char per byte, so indexes match
        Dim corpoTxt = latin.GetString(Corpo)
        Dim sep = "--" & m.Groups(1).Value
        Dim pos = corpoTxt.IndexOf(sep, StringComparison.Ordinal)
        Do While pos >= 0
            Dim ini = pos + sep.Length
            If corpoTxt.Substring(ini).StartsWith("--") Then Exit Do
            Dim prox = corpoTxt.IndexOf(sep, ini, StringComparison.Ordinal)
            If prox < 0 Then Exit Do
            Dim parte = corpoTxt.Substring(ini, prox - ini)
            Dim fimCab = parte.IndexOf(vbCrLf & vbCrLf, StringComparison.Ordinal)
            If fimCab >= 0 Then
                Dim cab = parte.Substring(0, fimCab)
                Dim conteudo = parte.Substring(fimCab + 4)
                If conteudo.EndsWith(vbCrLf) Then conteudo = conteudo.Substring(0, conteudo.Length - 2)
                Dim nome = Text.RegularExpressions.Regex.Match(cab, "\bname=""([^""]*)""").Groups(1).Value
                Dim fich = Text.RegularExpressions.Regex.Match(cab, "filename=""([^""]*)""").Groups(1).Value
                r.Add(Tuple.Create(nome, fich, latin.GetBytes(conteudo)))
            End If
            pos = prox
        Loop
        Return r
    End Function
End Class

Friend Class Resposta
    Public Estado As Integer = 200
    Public Razao As String
    Public Tipo As String
    Public Conteudo As Byte()
    Public Cabecalhos As New List(Of KeyValuePair(Of String, String))

    Public Shared Function Json(obj As Object, Optional estado As Integer = 200) As Resposta
        Return New Resposta With {.Estado = estado, .Tipo = "application/json; charset=utf-8",
                                  .Conteudo = New Text.UTF8Encoding(False).GetBytes(Central.Json.Escreve(obj))}
    End Function

    Public Shared Function Texto(estado As Integer, msg As String) As Resposta
        Return New Resposta With {.Estado = estado, .Tipo = "text/plain; charset=utf-8",
                                  .Conteudo = New Text.UTF8Encoding(False).GetBytes(If(msg, ""))}
    End Function

    ' An empty body whose reason phrase carries the message (read by callers that show StatusDescription).
    Public Shared Function ComRazao(estado As Integer, msg As String) As Resposta
        Return New Resposta With {.Estado = estado, .Razao = msg}
    End Function

    Public Shared Function Bytes(dados As Byte(), tipo As String) As Resposta
        Return New Resposta With {.Tipo = tipo, .Conteudo = dados}
    End Function
End Class
