Imports RestSharp
Imports CentralMatriculas.CenctralExt
Public Class ReclamacaoController

    ''' <summary>
    ''' Todas as reclamações
    ''' </summary>
    Public Property Reclamacoes As List(Of Reclamacao)

    ''' <summary>
    ''' Construtor. Obtem a lista de reclamações
    ''' </summary>
    Public Sub New()
        ' The constructor already calls the Central, so Reclamacoes stays Nothing when the Central
        ' is not configured.
        LoadReclamacoes()
    End Sub

    ''' <summary>
    ''' Obtem as reclamações na Central
    ''' </summary>
    Public Sub LoadReclamacoes()
        If (SharedFunctions.CentralNaoConfigurada()) Then
            Return
        End If
        Dim _client = New RestClient(SharedFunctions.GetUrlCentral() + "/api/reclamacao/Get")
        Dim _req = New RestRequest(Method.GET)
        _req.AddCentralHeaders()

        _req.AddHeader("AnoLetivo", SharedFunctions.GetAnoLetivoCentral())
        Dim collection = _client.Execute(Of List(Of Reclamacao))(_req).Data

        ' A failed call or an unreadable body leaves Data as Nothing, so an empty list is kept
        ' instead.
        If (collection Is Nothing) Then
            Me.Reclamacoes = New List(Of Reclamacao)
        Else
            Me.Reclamacoes = collection
        End If
    End Sub

    ''' <summary>
    ''' Aceita a reclamação
    ''' </summary>
    ''' <param name="reclamacao">Reclamação</param>
    Public Sub AceitaReclamacao(ByVal reclamacao As Reclamacao)
        If (MudaEstadoReclamacao(reclamacao, "/api/reclamacao/AceitaReclamacao") = True) Then
            ' The complaint leaves the local list only after the Central reports the change, and
            ' every entry with the same Id is removed.
            Me.Reclamacoes.RemoveAll(Function(c) (c.Id = reclamacao.Id))
        End If
    End Sub

    ''' <summary>
    ''' Recusa a reclamação
    ''' </summary>
    ''' <param name="reclamacao">Reclamação</param>
    Public Sub NaoAceitaReclamacao(ByVal reclamacao As Reclamacao)
        If (MudaEstadoReclamacao(reclamacao, "/api/reclamacao/NaoAceitaReclamacao") = True) Then
            Me.Reclamacoes.RemoveAll(Function(c) (c.Id = reclamacao.Id))
        End If
    End Sub

    ''' <summary>
    ''' Muda o estado da reclamação
    ''' </summary>
    ''' <param name="reclamacao">Reclamação</param>
    ''' <param name="endpPointURL">URL Controller + Action</param>
    ''' <returns>True = Com Sucesso, False = Erro</returns>
    Private Function MudaEstadoReclamacao(ByVal reclamacao As Reclamacao, ByVal endpPointURL As String) As Boolean
        Dim _client = New RestClient(SharedFunctions.GetUrlCentral() + endpPointURL)
        Dim _req = New RestRequest(Method.GET)
        _req.AddCentralHeaders()
        ' The complaint and the school year travel as headers, not in the URL.
        _req.AddHeader("IDReclamacao", reclamacao.Id)
        _req.AddHeader("AnoLetivo", SharedFunctions.GetAnoLetivoCentral())
        Dim _rsp = _client.Execute(_req)

        ' Only a 200 counts as success; a refusal, a server error or no answer at all returns False.
        If (_rsp.StatusCode <> Net.HttpStatusCode.OK) Then
            Return False
        End If

        Return True
    End Function

End Class
