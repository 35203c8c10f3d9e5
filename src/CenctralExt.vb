Imports System.Runtime.CompilerServices
Imports RestSharp

Public Module CenctralExt

    ''' <summary>
    ''' Adds the headers every request to the Central carries: the school's api key, its agrupamento and its município.
    ''' </summary>
    <Extension()> Public Sub AddCentralHeaders(request As RestRequest)
        request.AddHeader("apikey", SharedFunctions.GetApiKeyCentral().ToString)
        request.AddHeader("codigoagrupamento", SharedFunctions.GetCodAgrupamento().ToString)
        request.AddHeader("codigomunicipio", SharedFunctions.GetCodMunicipio().ToString)
    End Sub

End Module
