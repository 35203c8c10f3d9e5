' Prepares and submits a course-change application for a student who is already enrolled.
' LoadProcesso must run first. It validates the inputs, finds the student by process number and
' the enrolment for the given year, and records the current course. It then builds a
' CandidaturaCab for the following year with the student's, school's and guardian's data.
' AtribuirCursoEEnviar then adds a single preference line for the new course, sends it through
' CentralCandidaturasService and turns the per-entry replies into one message. Postal codes are
' normalised to the four-digit, hyphen, three-digit form along the way.
Imports InovarSisoDal.CentralCandidaturas
Imports InovarDal
Imports InovarServices.GLOBAL_
Imports InovarAlunos.Commons
Imports System.Text.RegularExpressions
Imports InovarServices.EnsinoBasico
Imports InovarServices.MatriculaQuestionarios
Imports InovarServices.DALDTOs

Public Class CandidaturasMudancaCursoController

    Public Property Candidatura As CandidaturaCab
    Private Property AnoLetivo As Integer
    Private Property CodigoMunicipio As Integer
    Private Property UserName As String

    ''' <summary>
    ''' Course code from the current enrolment. AtribuirCursoEEnviar compares against it to refuse a
    ''' request for the same course.
    ''' </summary>
    Public Property CodigoInternoCurso As Integer

    ''' <summary>
    ''' Each failure returns Sucesso False with a message and leaves Candidatura unchanged from any
    ''' earlier call. Only a full pass replaces it.
    ''' </summary>
    Public Function LoadProcesso(processo As Integer, _anoLetivo As Integer, _codigoMunicipio As Integer, _username As String) As ResultadoOperacao
        Me.AnoLetivo = _anoLetivo
        Me.CodigoMunicipio = _codigoMunicipio
        Me.UserName = _username
        If processo = 0 Then
            Return New ResultadoOperacao(False, "Número de processo em falta")
        End If

        If AnoLetivo = 0 Then
            Return New ResultadoOperacao(False, "Ano letivo em falta")
        End If


        Dim aluno As New DALIDENT.IdentAluno(DALIDENT.IdentAluno.Columns.NumeroProcesso, processo)


        If aluno.IsNew Then
            Return New ResultadoOperacao(False, "Número de processo inválido")
        End If


        Dim matricula As InovarServices.DTOMatriculaTurma = (New MatriculasNovoLayoutService).DaMatriculaETurma(aluno.Pk_IdentAluno, AnoLetivo)

        If matricula Is Nothing Then
            Return New ResultadoOperacao(False, "Aluno sem matrícula no ano letivo " + AnoLetivo.ToString + "/" + (AnoLetivo + 1).ToString)
        End If

        Dim alucurso = (New InovarServices.EnsinoBasico.MatriculaService).GetAlunoCurso(matricula.Pk_Matricula)
        Dim curso As New DALENSINOBASICO.Curso(alucurso.fkCurso)
        Me.CodigoInternoCurso = curso.Codigo_Interno

        Candidatura = New CandidaturaCab

        Candidatura.PkAluno = aluno.Pk_IdentAluno
        Candidatura.NumeroDeIdentificacao = aluno.NFiscal
        Candidatura.Processo = aluno.NumeroProcesso

        Candidatura.NomeAluno = aluno.Nome
        Candidatura.MoaradaAluno = aluno.Residencia

        Dim codigoPostal As New DALMISI.T_Codigos_Postai(aluno.Id_Codigo_Postal)

        Dim utilservice As New UtilService

        ' Joins the main code and the three-digit suffix, then normalises the result. A record
        ' missing the suffix yields something like "4700-", which normalises to "4700-000".
        Candidatura.CodigoPostalAluno = DaCodigoPostal(utilservice.TryGetValue(Of String)(codigoPostal.Codigo, "") & "-" & utilservice.TryGetValue(Of String)(codigoPostal.CP3, ""))
        Candidatura.LocalidadeAluno = utilservice.TryGetValue(Of String)(codigoPostal.Localidade, "")

        Candidatura.DataNascimento = aluno.Nascimento

        ' The application targets the year after the enrolment year read above.
        Candidatura.AnoLetivo = AnoLetivo + 1
        Candidatura.CodigoMunicipio = CodigoMunicipio
        Dim codigoEscola = CInt(New DALIDENT.EscolasAgrupamento(matricula.Fk_Escola).CodigoEscolaMISI)
        Dim codigoAgrupamento = New DALMISI.Escolas_Misi(DALMISI.Escolas_Misi.Columns.Cod_Escola, codigoEscola).Agrup_Id

        ' Agrup_Id 0 means the school belongs to no agrupamento, so the school code stands in as
        ' its agrupamento. This matches how the inter-municipal lookup loads such schools under
        ' their own code.
        If codigoAgrupamento = 0 Then
            codigoAgrupamento = codigoEscola
        End If

        Candidatura.CodigoEscolaAnoAnterior = codigoEscola
        Candidatura.CodigoAgrupamentoAnoAnterior = codigoAgrupamento

        Candidatura.CodigoAgrupamentoMISIEnvio = codigoAgrupamento
        Candidatura.Proveniencia = "Escola pública do concelho"

        Candidatura.NeeCei = matricula.CEI
        Candidatura.NeeReduzTurma = matricula.RedutorTurma

        Dim matriculaModel As New DALENSINOBASICO.Matricula(matricula.Pk_Matricula)
        Dim encedu As DTOEncEducacao = (New InovarServices.EnsinoBasico.MatriculaService).DaDadosEncarregadoEducacao(matriculaModel.Fk_EncarregadoEducacao)
        Candidatura.NomeEncEduc = encedu.Nome
        Candidatura.DocumentoIDEncEduc = encedu.Nif

        ' The guardian's extra data for the year is preferred for the work and residence
        ' addresses. Each field is set only when it has content.
        Dim dadosExtraEEnc = MatriculasDadosExtra_Service.GetRegistoDadosEE(aluno.Pk_IdentAluno, AnoLetivo)
        Dim codigoPostalTrabalho = DaCodigoPostal(dadosExtraEEnc.CodPostalTrabalho)
        If Not String.IsNullOrWhiteSpace(codigoPostalTrabalho) Then Candidatura.CodigoPostalTrabalhoEncEduc = codigoPostalTrabalho
        ' The locality is whatever remains after removing the extracted postal code. "4700-123
        ' Braga" gives "Braga". When only four digits were found, the padded "-000" code is not in
        ' the raw text, so the whole trimmed string is kept as the locality.
        If Not String.IsNullOrWhiteSpace(codigoPostalTrabalho) Then Candidatura.LocalidadeTrabalhoEncEduc = dadosExtraEEnc.CodPostalTrabalho.Replace(codigoPostalTrabalho, "").Trim
        If Not String.IsNullOrWhiteSpace(dadosExtraEEnc.MoradaTrabalho) Then Candidatura.MoaradaTrabalhoEncEduc = dadosExtraEEnc.MoradaTrabalho

        Dim codigoPostalResidencia = DaCodigoPostal(dadosExtraEEnc.CodPostal)
        If Not String.IsNullOrWhiteSpace(codigoPostalResidencia) Then Candidatura.CodigoPostalResidenciaEncEduc = codigoPostalResidencia
        If Not String.IsNullOrWhiteSpace(codigoPostalResidencia) Then Candidatura.LocalidadeResidenciaEncEduc = dadosExtraEEnc.CodPostal.Replace(codigoPostalResidencia, "").Trim
        If Not String.IsNullOrWhiteSpace(dadosExtraEEnc.Morada) Then Candidatura.MoaradaResidenciaEncEduc = dadosExtraEEnc.Morada

        ' Falls back to the guardian record itself only when a guardian exists and no residence
        ' locality came from the extra data. The postal code and address are overwritten as well,
        ' so they stay consistent with that locality.
        If encedu.PK_EncarregadoEducacao > 0 AndAlso String.IsNullOrWhiteSpace(Candidatura.LocalidadeResidenciaEncEduc) Then
            Candidatura.CodigoPostalResidenciaEncEduc = DaCodigoPostal(encedu.CP4 + "-" + encedu.CP3)
            Candidatura.MoaradaResidenciaEncEduc = encedu.Residencia
            Candidatura.LocalidadeResidenciaEncEduc = encedu.Localidade
        End If

        Return New ResultadoOperacao(True, "")
    End Function
    Public Function AtribuirCursoEEnviar(codigoCurso As Integer, nomeCurso As String, disciplinas As List(Of String), codigoEscolas As Integer) As ResultadoOperacao
        ' Lines are cleared before the course check, so a refused request also leaves the
        ' candidature without lines.
        Me.Candidatura.LinhasCandidatura.Clear()

        If codigoCurso = CodigoInternoCurso Then
            Return New ResultadoOperacao With {.Mensagem = "Curso de candiatura igual ao curso frequentado pelo aluno.", .Sucesso = False}
        End If

        Dim linha As New CandidaturaLinha
        ' Candidatura must already be set by LoadProcesso, otherwise this method fails on Nothing.
        linha.AnoCurricular = 14
        linha.AnoLetivo = Candidatura.AnoLetivo
        ' The single line keeps the previous year's agrupamento and this municipality. Only the
        ' school is taken from the chosen codigoEscolas, converted to its MISI code.
        linha.CodigoAgrupamento = Candidatura.CodigoAgrupamentoAnoAnterior
        linha.CodigoEscola = CInt(New DALIDENT.EscolasAgrupamento(codigoEscolas).CodigoEscolaMISI)
        linha.CodigoMunicipio = CodigoMunicipio
        linha.DisciplinasDesejadas = disciplinas
        linha.NomeCurso = nomeCurso
        linha.CodigoCurso = codigoCurso
        linha.OrdemPreferencia = 1


        Candidatura.LinhasCandidatura.Add(linha)

        Dim listaCandidaturas As New List(Of CandidaturaCab)
        listaCandidaturas.Add(Candidatura)

        Dim resultadoExportacao = CentralCandidaturasService.EnviaCandidaturasV2(Candidatura.CodigoMunicipio, Candidatura.CodigoAgrupamentoMISIEnvio,
                                                                                 listaCandidaturas, Candidatura.AnoLetivo, UserName, Nothing)

        ' Sucesso is always True once the service returns. Per-entry failures appear only inside
        ' the message text.
        Dim result As New ResultadoOperacao
        result.Sucesso = True
        result.Mensagem = TrataResultadoExportacao(resultadoExportacao)

        Return result
    End Function

    ''' <summary>
    ''' Tries the full pattern first, then falls back to the first four digits with "-000" appended.
    ''' "Rua 12, 4700 Braga" gives "4700-000", and text with no four-digit run, or Nothing, gives
    ''' "". There are no anchors, so the digits may come from inside a longer number.
    ''' </summary>
    Private Function DaCodigoPostal(codPostal As String) As String
        If codPostal Is Nothing Then Return ""

        Dim regexObj1 As New Regex("\d{4}(-\d{3})")

        Dim my_matches = regexObj1.Matches(codPostal)
        If my_matches.Count > 0 Then
            Return my_matches(0).Value
        Else
            Dim regexObj2 As New Regex("\d{4}")

            Dim my_matches2 = regexObj2.Matches(codPostal)

            If my_matches2.Count > 0 Then
                Return my_matches2.Item(0).Value & "-000"
            End If
        End If

        Return ""
    End Function

    Public Function EscolasAgrupamento() As List(Of DALIDENT.EscolasAgrupamento)
        ' Only rows with Activa equal to 1 are returned.
        Return DALIDENT.DB.Select.From(DALIDENT.EscolasAgrupamento.Schema).Where(DALIDENT.EscolasAgrupamento.Columns.Activa).IsEqualTo(1).ExecuteAsCollection(Of DALIDENT.EscolasAgrupamentoCollection)().ToList()
    End Function
    ''' <summary>
    ''' An entry counts as sent when its reply contains "sucesso" or "gravadas", ignoring case.
    ''' Every other entry is listed as "key - value" under a separator. For example, three replies
    ''' with two successes give "Candidaturas enviadas com sucesso : 2" followed by one failure
    ''' line.
    ''' </summary>
    Private Function TrataResultadoExportacao(resultadoExportacao As Dictionary(Of String, String)) As String
        If resultadoExportacao.Count = 0 Then Return "Não existem candidaturas a enviar."
        Dim str_res = ""
        Dim num_sucessos As Integer = 0
        For Each kvp As KeyValuePair(Of String, String) In resultadoExportacao
            If kvp.Value.Trim.ToLower.Contains("sucesso") OrElse kvp.Value.Trim.ToLower.Contains("gravadas") Then
                num_sucessos += 1
            Else
                str_res += kvp.Key + " - " + kvp.Value + vbCrLf
            End If
        Next
        Dim resultado = "Candidaturas enviadas com sucesso : " + num_sucessos.ToString()
        Dim sb As New Text.StringBuilder

        ' The separator block is added only when at least one entry failed.
        If str_res <> "" Then
            sb.AppendLine("")
            sb.AppendLine("")
            sb.AppendLine("##############################")
            sb.AppendLine("")
            sb.AppendLine("")
            sb.AppendLine("")
            sb.AppendLine("")
            sb.AppendLine(str_res)
        End If

        resultado += sb.ToString

        Return resultado
    End Function
End Class
