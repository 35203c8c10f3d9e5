' Stand-in for the maker's InovarServices library (GLOBAL_): the school's own configuration row (D_Escola) and the
' list of the schools of its group (D_EscolasAgrupamento, matched to the group through the ministry's school table).
Imports InovarMais.Core
Imports InovarMais.Core.[Shared]

Namespace InovarServices.GLOBAL_

    ''' <summary>The school's configuration: the central enrolment server and its key, municipality and group codes.</summary>
    Public Class DadosEscola
        Public Property EndpointCentralMatriculas As String = ""
        Public Property AppKey As String = ""
        Public Property CodigoMunicipio As String = ""
        Public Property CodigoEscola As String = ""
    End Class

    Public Class EscolaService

        ''' <summary>The configuration row idEscola; an object with empty texts when there is no such row.</summary>
        Public Function Get_DadosEscola(idEscola As Integer) As DadosEscola
            Dim dt = SQL.QP(BdItem.Ident, "SELECT EndpointCentralMatriculas, AppKey, CodigoMunicipio, CodigoEscola FROM D_Escola WHERE PK_Escola = @p0", idEscola)
            Dim dados As New DadosEscola()
            If dt.Rows.Count > 0 Then
                Dim r = dt.Rows(0)
                dados.EndpointCentralMatriculas = Texto(r("EndpointCentralMatriculas"))
                dados.AppKey = Texto(r("AppKey"))
                dados.CodigoMunicipio = Texto(r("CodigoMunicipio"))
                dados.CodigoEscola = Texto(r("CodigoEscola"))
            End If
            Return dados
        End Function

        ''' <summary>
        ''' The schools of the group whose configuration row is idEscola: the rows of D_EscolasAgrupamento whose ministry code
        ''' is a school of that group in Escolas_MISI, ordered by name. apenasActivas leaves out the schools not marked active.
        ''' </summary>
        Public Function DaListaEscolaAgrupamento(idEscola As Integer, Optional apenasActivas As Boolean = False) As List(Of Escola.Agrupamento.DTO.ConfiguracaoAnoLectivo)
            Dim misi = SQL.GetBdName(BdItem.Misi)
            Dim dt = SQL.QP(BdItem.Ident,
                "SELECT ea.PK_EscolaAgrupamento, ea.NomeEscola, ea.CodigoEscolaMISI, ea.Activa " &
                "FROM D_EscolasAgrupamento ea " &
                "JOIN D_Escola e ON e.PK_Escola = @p0 " &
                "JOIN " & misi & ".Escolas_MISI em ON em.Cod_Escola = ea.CodigoEscolaMISI AND em.Agrup_ID = e.CodigoEscola " &
                "ORDER BY ea.NomeEscola", idEscola)
            Dim lista As New List(Of Escola.Agrupamento.DTO.ConfiguracaoAnoLectivo)
            For Each r As DataRow In dt.Rows
                If apenasActivas AndAlso Not Sim(r("Activa")) Then Continue For
                lista.Add(New Escola.Agrupamento.DTO.ConfiguracaoAnoLectivo With {
                    .PK_EscolaAgrupamento = Inteiro(r("PK_EscolaAgrupamento")),
                    .NomeEscola = Texto(r("NomeEscola")),
                    .CodigoEscolaMISI = Inteiro(r("CodigoEscolaMISI"))})
            Next
            Return lista
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_.Escola.Agrupamento.DTO

    ''' <summary>A school of the group (also usable where the plain school-of-group DTO is expected).</summary>
    Public Class ConfiguracaoAnoLectivo
        Inherits InovarServices.DALDTOs.DTOEscolasAgrup
        Public Property CodigoEscolaMISI As Integer
    End Class

End Namespace
