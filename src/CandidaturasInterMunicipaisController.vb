' Finds applications that list a school in another municipality and sorts them by direction
' relative to one agrupamento of this municipality. The constructor keeps only applications with
' at least one foreign line, loads the agrupamento and municipality name lookups, and then walks
' each foreign line. A foreign line is recorded as coming in when the next preference is this
' agrupamento, and as going out when the previous preference is. Both result lists are only
' created when some application passes the filter, so otherwise they stay Nothing.
Imports InovarDal
Imports InovarSisoDal.CentralCandidaturas
Imports InovarMais.Core.Extensions.Data

Public Class CandidaturasInterMunicipaisController

    Private Property Candidaturas As List(Of CandidaturaCab)

    Public Property CandidaturasParaFora As List(Of CandidaturasInterMunicipais)

    Public Property CandidaturasDeFora As List(Of CandidaturasInterMunicipais)

    ''' <summary>
    ''' Maps agrupamento or school code to display name. Filled from three queries into one
    ''' dictionary, so a code found in more than one source keeps the name from the last query.
    ''' </summary>
    Private Agrupamentos As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Keyed by the municipality code as text, so lookups must use the zero-padded form from
    ''' CorrigeCodigoMunicipio.
    ''' </summary>
    Private Municipios As Dictionary(Of String, String)
    Private CodigoMunicipio As Integer
    Private CodigoAgrupamento As Integer

    Sub New(_candidaturas As List(Of CandidaturaCab), _codigoMunicipio As Integer, _codigoAgrupamento As Integer)
        Me.CodigoMunicipio = _codigoMunicipio
        Me.CodigoAgrupamento = _codigoAgrupamento
        ' ToList builds a new list, so the Clear at the end empties only this filtered copy and
        ' not the caller's list.
        Me.Candidaturas = (From candidatura As CandidaturaCab In _candidaturas Where (candidatura.LinhasCandidatura.Any(Function(x) x.CodigoMunicipio <> CodigoMunicipio)) Select candidatura).ToList

        ' With nothing to classify, the lookups are not loaded and both public lists are left as
        ' Nothing.
        If Candidaturas.Count = 0 Then
            Exit Sub
        End If


        CarregarAgrupamentos()
        CarregarMunicipios()
        Processar()

        Me.Candidaturas.Clear()
    End Sub

#Region "Carregamento Códigos dos Locais, agrupamentos e codigos postais"

    Private Sub CarregarAgrupamentos()
        Agrupamentos = New Dictionary(Of Integer, String)

        ' Schools whose Agrup_Id is null are loaded under their own code, so a school outside any
        ' agrupamento still resolves to a name.
        Dim dt As DataTable = DALMISI.DB.Select(DALMISI.Escolas_Misi.Columns.Cod_Escola & " Codigo", DALMISI.Escolas_Misi.Columns.Nome & " Nome").
            From(DALMISI.Escolas_Misi.Schema).Where(DALMISI.Escolas_Misi.Columns.Agrup_Id).IsNull.ExecuteDataSet.Tables(0)
        CarregaDicionarioAgrupamento(dt, Me.Agrupamentos)
        dt.Rows.Clear()
        dt = DALMISI.DB.Select(DALMISI.EscolasPrivado_Misi.Columns.Codigo, DALMISI.EscolasPrivado_Misi.Columns.Designacao & " Nome").
            From(DALMISI.EscolasPrivado_Misi.Schema).ExecuteDataSet.Tables(0)
        CarregaDicionarioAgrupamento(dt, Me.Agrupamentos)
        dt.Rows.Clear()
        dt = DALMISI.DB.Select(DALMISI.Agrupamentos_Misi.Columns.Cod_Agrupamento & " Codigo", DALMISI.Agrupamentos_Misi.Columns.Nome_Agrupamento & " Nome").
            From(DALMISI.Agrupamentos_Misi.Schema).ExecuteDataSet.Tables(0)
        CarregaDicionarioAgrupamento(dt, Me.Agrupamentos)


    End Sub

    ''' <summary>
    ''' The indexer assignment lets a duplicate code overwrite the earlier name instead of throwing.
    ''' A code that does not parse as an integer is stored under key 0.
    ''' </summary>
    Private Sub CarregaDicionarioAgrupamento(dt As DataTable, ByRef dic As Dictionary(Of Integer, String))
        For Each dr As DataRow In dt.Rows
            Dim codigo As Integer = 0
            Integer.TryParse(dr.Try("Codigo"), codigo)
            dic(codigo) = dr.Try("Nome")
        Next
    End Sub

    Private Sub CarregarMunicipios()
        'locais:

        Me.Municipios = New Dictionary(Of String, String)
        Dim dt As DataTable
        dt = DALMISI.DB.Select(DALMISI.Concelhos_Misi.Columns.CodConc, DALMISI.Concelhos_Misi.Columns.Concelho).
            From(DALMISI.Concelhos_Misi.Schema).ExecuteDataSet.Tables(0)
        For Each dr As DataRow In dt.Rows
            ' Add throws if the same CodConc appears twice.
            Municipios.Add(dr.Try(DALMISI.Concelhos_Misi.Columns.CodConc), dr.Try(DALMISI.Concelhos_Misi.Columns.Concelho))
        Next
    End Sub

#End Region

    Private Sub Processar()
        Me.CandidaturasParaFora = New List(Of CandidaturasInterMunicipais)
        Me.CandidaturasDeFora = New List(Of CandidaturasInterMunicipais)

        For Each candidatura In Me.Candidaturas
            Dim linhasExtraMunicipios = (From linha In candidatura.LinhasCandidatura Where linha.CodigoMunicipio <> CodigoMunicipio).ToList

            ' Every application kept by the constructor has at least one foreign line, so this
            ' guard does not normally skip anything.
            If linhasExtraMunicipios Is Nothing OrElse linhasExtraMunicipios.Count = 0 Then
                Continue For
            End If

            ProcessarLinhas(candidatura, linhasExtraMunicipios)

        Next

    End Sub

    Private Sub ProcessarLinhas(candidatura As CandidaturaCab, linhasExtraMunicipais As List(Of CandidaturaLinha))
        For Each linhaExtraMunicipal In linhasExtraMunicipais
            ProcessaEntrada(candidatura, linhaExtraMunicipal)
            ProcessaSaida(candidatura, linhaExtraMunicipal)
        Next
    End Sub

    Private Sub ProcessaEntrada(candidatura As CandidaturaCab, linhaExtraMunicipal As CandidaturaLinha)

        Dim linhaSelecionada = candidatura.LinhasCandidatura.Find(Function(x) x.OrdemPreferencia = linhaExtraMunicipal.OrdemPreferencia + 1)

        If linhaSelecionada IsNot Nothing AndAlso linhaSelecionada.CodigoAgrupamento = CodigoAgrupamento Then
            Me.CandidaturasDeFora.Add(CriaObjecto(candidatura, linhaExtraMunicipal))
            ' entra 
            ' globosmente com origem fora

        End If
    End Sub

    Private Sub ProcessaSaida(candidatura As CandidaturaCab, linhaExtraMunicipal As CandidaturaLinha)

        Dim linhaSelecionada = candidatura.LinhasCandidatura.Find(Function(x) x.OrdemPreferencia = linhaExtraMunicipal.OrdemPreferencia - 1)
        If linhaSelecionada IsNot Nothing AndAlso linhaSelecionada.CodigoAgrupamento = CodigoAgrupamento Then
            Me.CandidaturasParaFora.Add(CriaObjecto(candidatura, linhaExtraMunicipal))
            ' sai 
        End If
    End Sub

    Private Function CriaObjecto(candidatura As CandidaturaCab, linha As CandidaturaLinha)

        Dim inter As New CandidaturasInterMunicipais
        inter.NomeAluno = candidatura.NomeAluno
        inter.NomeEncarregado = candidatura.NomeEncEduc
        inter.NrsIdetificacao = candidatura.NumeroDeIdentificacao
        inter.OrdemPreferencia = linha.OrdemPreferencia
        Dim agrupamento As String = ""

        Dim municipio As String = ""
        ' Code 0 gets "Indeterminado" unless the padded code "0000" exists in the lookup, which
        ' replaces it. An unknown non-zero code leaves the municipality empty.
        If linha.CodigoMunicipio = 0 Then
            municipio = "Indeterminado"
        End If
        Dim codigoMunicipioFormatado As String = CorrigeCodigoMunicipio(linha.CodigoMunicipio.ToString())
        If Municipios.ContainsKey(codigoMunicipioFormatado) Then
            municipio = Municipios(codigoMunicipioFormatado)
        End If

        If Agrupamentos.ContainsKey(linha.CodigoAgrupamento) Then
            agrupamento = Agrupamentos(linha.CodigoAgrupamento)
        Else
            ' Unknown codes fall back to showing the raw number so the row is still identifiable.
            agrupamento = "Agrupamento: " & linha.CodigoAgrupamento
        End If
        inter.AgrupamentoFora = agrupamento
        inter.MunicipioFora = municipio
        Return inter
    End Function


    ''' <summary>
    ''' Left-pads recursively with zeros up to four characters, so "312" becomes "0312" and "5"
    ''' becomes "0005". Strings of four or more characters are returned unchanged.
    ''' </summary>
    Private Function CorrigeCodigoMunicipio(codigoMunicipio As String) As String
        If codigoMunicipio.Length < 4 Then
            Return CorrigeCodigoMunicipio("0" + codigoMunicipio)
        End If
        Return codigoMunicipio

    End Function

End Class
