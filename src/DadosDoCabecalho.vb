''' <summary>
''' Holds the header of an application: the student's identification, birth date, school year,
''' municipality, school, cluster and several true-or-false conditions such as Repetente, NEECEI and
''' ReduzTurma. Three address groups, for the student, the guardian's home and the guardian's
''' workplace, each keep postcode, address and locality as separate strings. The class does not link
''' exclusion to its justification, so JustificacaoDaExclusao can be set or empty whatever
''' ExcluidaDaSeriacao holds. Unset numbers stay 0, strings Nothing, and DataNascimento the minimum
''' Date.
''' </summary>
Public Class DadosDoCabecalho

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
    ''' <summary>
    ''' Código do agrupamento no ficheiro de envio
    ''' A preencher apenas no agrupamento de envio, se regista na Central numa candidatura de Saída.
    ''' </summary>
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
    Public Property AnoCurricularAnterior As Integer
End Class
