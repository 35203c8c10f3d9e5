' Replacement of the municipality's central enrolment server: the shapes of the request and reply bodies that are
' the program's own classes (names and types as they travel; JSON names are read case-blind).

' Body of AtualizaDadosCandidatura and CorrigeDadosCandidaturaInovarAlunos: a header patch keyed by
' NumeroDeIdentificacao + AnoLetivo (+ a line of AnoCurricular); CodigoAgrupamento/CodigoEscola are last year's.
Public Class DadosCabecalho
    Public Property NumeroDeIdentificacao As String
    Public Property DataNascimento As Date
    Public Property AnoLetivo As Integer
    Public Property AnoCurricular As Integer
    Public Property CodigoMunicipio As Integer
    Public Property Proveniencia As String
    Public Property CodigoEscola As Integer
    Public Property CodigoAgrupamento As Integer
    Public Property Repetente As Boolean
    Public Property NEECEI As Boolean
    Public Property ReduzTurma As Boolean
    Public Property PaisMenoresEEstudantes As Boolean
    Public Property CodigoAgrupamentoMISIEnvio As Integer
    Public Property codPostalAluno As String
    Public Property MoradaAlunos As String
    Public Property LocalidadeAluno As String
    Public Property codPostalMoradaEncEdu As String
    Public Property MoradaEncEdu As String
    Public Property LocalidadeMoradaEncEdu As String
    Public Property codPostalTrabalhoEncEdu As String
    Public Property MoradaTrabalhoEncEdu As String
    Public Property LocalidadeTrabalhoEncEdu As String
    Public Property Processo As Integer
    Public Property ExcluidaDaSeriacao As Boolean
    Public Property EEDelegadoNaoResidente As Boolean
    Public Property JustificacaoDaExclusao As String
    Public Property CandidaturaTardia As Boolean
    Public Property EscalaoAbonoFamilia As Integer
End Class

' Body of AtualizaDadosDaLinhaDaCandidatura: a line patch keyed by the application Id and the line's old school.
Public Class DadosLinha
    Public Property Fk_CandidaturasCab As Integer
    Public Property AnoLetivo As Integer
    Public Property AnoCurricular As Integer
    Public Property CodigoMunicipio As Integer
    Public Property CodigoEscola As Integer
    Public Property CodigoEscolaAntiga As Integer
    Public Property CodigoAgrupamento As Integer
    Public Property CodigoCurso As Integer
    Public Property NomeCurso As String
    Public Property Disciplinas As List(Of String)
    Public Property IPSS As Boolean
    Public Property TemIrmaoNaEscola As Boolean
    Public Property AnosEscolariedadeDosIrmaos As String
    Public Property NomeDosIrmaos As String
    Public Property ProcessosDosIrmaos As List(Of Integer)
    Public Property DisciplinasDeOpcaoSuportadas As Boolean
    Public Property IntegraUnidadeELI As Boolean
End Class

' Body of ApagaCandidaturaDaEscola.
Public Class PedidoApagar
    Public Property AnoCurricular As Integer
    Public Property AnoLetivo As Integer
    Public Property CodigoAgrupamento As Integer
    Public Property NumeroIdentificacao As String
    Public Property LoginInovar As String
End Class

' Body of UpdateAnotacoes.
Public Class PedidoAnotacao
    Public Property IdCandidatura As Integer
    Public Property Propvalue As String
End Class

' Body of UpdateIrmaosCandidatura (IdCandidatura is a line Id).
Public Class PedidoIrmaos
    Public Property IdCandidatura As Integer
    Public Property Irmaos As String
    Public Property Anos As String
    Public Property lProcessos As List(Of Integer)
End Class

' Body of GetAlunosParaFora.
Public Class PedidoAlunosFora
    Public Property anoLetivo As Integer
    Public Property codigoAgrupamento As Integer
    Public Property anoCurricular As Integer
    Public Property lNifs As List(Of String)
End Class

' Body and reply of GetHashesFor.
Public Class HashMatricula
    Public Property IdMatricula As String
    Public Property Hash As String
    Public Property HashLinhas As List(Of HashLinha)
End Class

Public Class HashLinha
    Public Property Ordem As Integer
    Public Property Hash As String
End Class

' Body of UpdateSchools.
Public Class EscolaNome
    Public Property codigo As Integer
    Public Property nome As String
End Class

' Body of the comparator.
Public Class PedidoComparador
    Public Property AnoLetivo As Integer
    Public Property AnoCurricular As Integer
    Public Property CodigoEscola As Integer
    Public Property CodigoMunicipio As Integer
    Public Property Alunos As New List(Of AlunoComparador)
End Class

Public Class AlunoComparador
    Public Property CodigoInterno As String
    Public Property NIF As String
End Class

' Replies of Comparador/DaOfertas and VerificarColocados.
Public Class Oferta
    Public Property CodigoEscola As Integer
    Public Property NomeEscola As String
    Public Property Cursos As New List(Of CursoOferta)
End Class

Public Class CursoOferta
    Public Property CodigoCurso As Integer
    Public Property NomeCurso As String
End Class

Public Class PublicacaoColocados
    Public Property IdAno As Integer
    Public Property NomeAno As String
    Public Property URLDownloadFicheiro As String
End Class
