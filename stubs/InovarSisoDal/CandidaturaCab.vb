' Stand-in for the maker's InovarSisoDal library (central candidatures): the header of one application as the
' municipality's central server sends and receives it (JSON, property names as they are on the wire).
Namespace InovarSisoDal.CentralCandidaturas

    Public Class CandidaturaCab
        Public Property Id As Integer
        Public Property NumeroDeIdentificacao As String
        Public Property Processo As Integer
        Public Property PkAluno As Integer
        Public Property IdExterno As Integer
        Public Property AnoLetivo As Integer
        Public Property CodigoMunicipio As Integer
        Public Property CodAnoAnterior As Integer
        Public Property CodigoEscolaAnoAnterior As Integer
        Public Property CodigoAgrupamentoAnoAnterior As Integer
        Public Property CodigoAgrupamentoMISIEnvio As Integer
        Public Property Proveniencia As String
        Public Property NomeAluno As String
        Public Property DataNascimento As Date
        Public Property MoaradaAluno As String
        Public Property CodigoPostalAluno As String
        Public Property LocalidadeAluno As String
        Public Property NomeEncEduc As String
        Public Property TipoDocIDEncEduc As Integer
        Public Property DocumentoIDEncEduc As String
        Public Property EmailEncEduc As String
        Public Property TelemovelEncEduc As String
        Public Property MoaradaResidenciaEncEduc As String
        Public Property CodigoPostalResidenciaEncEduc As String
        Public Property LocalidadeResidenciaEncEduc As String
        Public Property MoaradaTrabalhoEncEduc As String
        Public Property CodigoPostalTrabalhoEncEduc As String
        Public Property LocalidadeTrabalhoEncEduc As String
        Public Property PaiNome As String
        Public Property PaiApelido As String
        Public Property MaeNome As String
        Public Property MaeApelido As String
        Public Property EscalaoAbonoFamilia As Integer
        Public Property NeeCei As Boolean
        Public Property NeeReduzTurma As Boolean
        Public Property NEEDeclarado As Boolean
        Public Property Repetente As Boolean
        Public Property PaisEstudantesMenores As Boolean
        Public Property EncarregadoDelegadoNaoResidente As Boolean
        Public Property CandidaturaTardia As Boolean
        Public Property CandidaturaManual As Boolean
        Public Property ExcluidaDaSeriacao As Boolean
        Public Property JustificacaoDaExclusao As String
        Public Property CorrigidaPeloInovarAlunos As Boolean
        Public Property ImportadaDoPortal As Boolean
        Public Property IdMatriculaDoPortal As String
        Public Property CandidaturaHash As String
        Public Property Anotacoes As String
        Public Property LinhasCandidatura As New List(Of CandidaturaLinha)

        Public Function GetMoradaCompletaResidenciaAluno() As String
            Return MoradaCompleta(MoaradaAluno, CodigoPostalAluno, LocalidadeAluno)
        End Function

        Public Function GetMoradaCompletaResidenciaEncEdu() As String
            Return MoradaCompleta(MoaradaResidenciaEncEduc, CodigoPostalResidenciaEncEduc, LocalidadeResidenciaEncEduc)
        End Function

        Public Function GetMoradaCompletaTrabalhoEncEdu() As String
            Return MoradaCompleta(MoaradaTrabalhoEncEduc, CodigoPostalTrabalhoEncEduc, LocalidadeTrabalhoEncEduc)
        End Function

        ' "morada, código postal localidade", leaving out the empty parts ("0000-000" is no postal code).
        Private Shared Function MoradaCompleta(morada As String, codigoPostal As String, localidade As String) As String
            If codigoPostal = "0000-000" Then codigoPostal = ""
            Dim local As String = String.Join(" ", {codigoPostal, localidade}.Where(Function(s) Not String.IsNullOrWhiteSpace(s)).Select(Function(s) s.Trim()))
            Return String.Join(", ", {morada, local}.Where(Function(s) Not String.IsNullOrWhiteSpace(s)).Select(Function(s) s.Trim()))
        End Function

        ' Another preference (OrdemPreferencia <> ordem), in the agrupamento when one is given, already has the área de
        ' influência of that address.
        Private Function OutraPreferenciaComArea(ordem As Integer, codigoAgrupamento As Integer?, situacao As Func(Of CandidaturaLinha, Integer)) As Boolean
            Return LinhasCandidatura.Any(Function(l) l.OrdemPreferencia <> ordem AndAlso
                                             (codigoAgrupamento Is Nothing OrElse l.CodigoAgrupamento = codigoAgrupamento.Value) AndAlso
                                             situacao(l) = 1)
        End Function

        Public Function TenhoAreaDefinidaMoradaTrabalhoEENoutraPreferencia(ordem As Integer) As Boolean
            Return OutraPreferenciaComArea(ordem, Nothing, Function(l) l.SitInfluenciaMoradaTrabalhoEncEduc)
        End Function

        Public Function TenhoAreaDefinidaMoradaTrabalhoEENoutraPreferenciaNoAgrupamento(ordem As Integer, codigoAgrupamento As Integer) As Boolean
            Return OutraPreferenciaComArea(ordem, codigoAgrupamento, Function(l) l.SitInfluenciaMoradaTrabalhoEncEduc)
        End Function

        Public Function TenhoAreaDefinidaMoradaResidenciaEENoutraPreferencia(ordem As Integer) As Boolean
            Return OutraPreferenciaComArea(ordem, Nothing, Function(l) l.SitInfluenciaMoradaResidenciaEncEduc)
        End Function

        Public Function TenhoAreaDefinidaMoradaResidenciaEENoutraPreferenciaNoAgrupamento(ordem As Integer, codigoAgrupamento As Integer) As Boolean
            Return OutraPreferenciaComArea(ordem, codigoAgrupamento, Function(l) l.SitInfluenciaMoradaResidenciaEncEduc)
        End Function

        Public Function TenhoAreaDefinidaMoradaAlunoNoutraPreferencia(ordem As Integer) As Boolean
            Return OutraPreferenciaComArea(ordem, Nothing, Function(l) l.SitInfluenciaMoradaAluno)
        End Function

        Public Function TenhoAreaDefinidaMoradaAlunoNoutraPreferenciaNoAgrupamento(ordem As Integer, codigoAgrupamento As Integer) As Boolean
            Return OutraPreferenciaComArea(ordem, codigoAgrupamento, Function(l) l.SitInfluenciaMoradaAluno)
        End Function

    End Class

End Namespace
