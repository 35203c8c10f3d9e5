' Lists and downloads the placement files that the central server publishes for the current school
' year. The constructor asks the server for the list once and caches it in configuracao.
' TemDocumentosDisponiveis and GetDocumentos read that cache without sending another request.
' Download fetches one file's bytes when it is called.
Imports RestSharp
Imports InovarMais.Core.Extensions
Imports CentralMatriculas.CenctralExt

Public Class FicheirosCandidaturaController

    Private configuracao As List(Of PublicacaoColocados)

    Public Sub New()
        If (Not SharedFunctions.CentralNaoConfigurada()) Then
            Dim _client = New RestClient(SharedFunctions.GetUrlCentral())
            Dim _req = New RestRequest("/api/candidaturas/VerificarColocados/{0}".FormatWith(SharedFunctions.GetAnoLetivoCentral()), Method.GET)
            _req.AddCentralHeaders()
            Me.configuracao = _client.Execute(Of List(Of PublicacaoColocados))(_req).Data
        End If

        ' This covers an unconfigured central server and also a failed or unreadable response, so
        ' the list is never Nothing afterwards.
        If (Me.configuracao Is Nothing) Then
            Me.configuracao = New List(Of PublicacaoColocados)
        End If
    End Sub

    Public Function TemDocumentosDisponiveis() As Boolean
        Return Me.configuracao.Any()
    End Function

    Public Function GetDocumentos() As List(Of PublicacaoColocados)
        Return Me.configuracao
    End Function

    Public Function Download(ByVal p As PublicacaoColocados, tipo As InovarMais.Core.Shared.DownloadContentType) As Byte()
        If (SharedFunctions.CentralNaoConfigurada()) Then
            Return New Byte() {}
        End If

        Dim _client = New RestClient(SharedFunctions.GetUrlCentral())
        ' The path is the publication's own URL followed by the numeric value of the content type.
        Dim _req = New RestRequest(p.URLDownloadFicheiro & "/" & CInt(tipo), Method.GET)
        _req.AddCentralHeaders()
        Return _client.DownloadData(_req)
    End Function
End Class
