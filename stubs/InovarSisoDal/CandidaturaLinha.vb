' Stand-in for the maker's InovarSisoDal library (central candidatures): one school preference (line) of an
' application as the municipality's central server sends and receives it (JSON, property names as on the wire).
Namespace InovarSisoDal.CentralCandidaturas

    Public Class CandidaturaLinha

        Public Enum EstadosEscola
            Pendente = 0
            Validada = 1
            Anulada = 2
            Desmarcada = 3
        End Enum

        Public Property Id As Integer
        Public Property Fk_CandidaturaCab As Integer
        Public Property NumeroDeIdentificacao As String
        Public Property NomeAluno As String
        Public Property AnoLetivo As Integer
        Public Property AnoCurricular As Integer
        Public Property AnoDescricao As String
        Public Property TipoEnsino As Integer
        Public Property CodigoMunicipio As Integer
        Public Property CodigoAgrupamento As Integer
        Public Property CodigoEscola As Integer
        Public Property CodigoEstabelecimento As Integer
        Public Property NomeEscola As String
        Public Property CodigoCurso As Integer
        Public Property NomeCurso As String
        Public Property CursoProfissional As Boolean
        Public Property OrdemPreferencia As Integer
        Public Property Ordem As Integer
        Public Property DisciplinasDesejadas As New List(Of String)
        Public Property DisciplinasDeOpcaoSuportadas As Boolean
        Public Property IntegraUnidadeELI As Boolean
        Public Property PercursoSimplificado As Boolean
        Public Property SitInfluenciaMoradaAluno As Integer
        Public Property SitInfluenciaMoradaResidenciaEncEduc As Integer
        Public Property SitInfluenciaMoradaTrabalhoEncEduc As Integer
        Public Property AreaInfluenciaCasaAluno As Boolean
        Public Property AreaInfluenciaTrabalhoAluno As Boolean
        Public Property AreaInfluenciaCasaEncEdu As Boolean
        Public Property AreaInfluenciaTrabalhoEncEdu As Boolean
        Public Property FrequentouIpssDaArea As Boolean
        Public Property TemIrmaosNaEscola As Boolean
        Public Property NomesIrmaos As String
        Public Property AnosFreqIrmaos As String
        Public Property ProcessosDosIrmaos As List(Of Integer)
        Public Property Validada As Boolean
        Public Property EstadoSeriacao As EstadosEscola
        Public Property PodeSerSelecionado As Boolean
        Public Property Colocada As Boolean
        Public Property ConfirmadoComoNaoColocado As Boolean
        Public Property ColocadaPorForcaMaior As Boolean
        Public Property InvalidadaPorForcaMaior As Boolean
        Public Property JustificacaoForcaMaior As String
        Public Property ImportadoDoPortal As Boolean
        Public Property Hash As String

        ' The wished optional subjects, for display.
        Public ReadOnly Property Disciplinas As String
            Get
                If DisciplinasDesejadas Is Nothing Then Return ""
                Return String.Join(", ", DisciplinasDesejadas)
            End Get
        End Property

        ' Text of an área de influência situation (0 none, 1 área de influência, 2 reclamação). On the lines of
        ' the given agrupamento, which may mark it, "none" reads as the action.
        Public Function RetornaDescricaoSitAreaInfluencia(codigoAgrupamento As Integer, sitAreaInfluencia As Integer) As String
            Select Case sitAreaInfluencia
                Case 1
                    Return "Área de influência"
                Case 2
                    Return "Reclamação"
                Case Else
                    Return If(Me.CodigoAgrupamento = codigoAgrupamento, "Marcar", "")
            End Select
        End Function

    End Class

End Namespace
