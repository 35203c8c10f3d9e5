Imports Gizmox.WebGUI.Forms
Imports InovarSisoDal.CentralCandidaturas
Imports InovarServices
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports EnsinoBasico

Partial Public Class JMunicipiosFichaDeCandidatura
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' Shows the conditional button only when the rows differ from the municipality's expected
    ''' count, there is no non-vocational first preference, the session's agrupamento is selected,
    ''' and the age on 15 September is 5 but differs on 1 January, e.g. a child born in November.
    ''' </summary>
    Private Sub GereCondicional()
        Dim idadeReferenciaCondicional = 5
        Dim idade = (New GLOBAL_.UtilService).CalculaIdade(candidatura.DataNascimento, New Date(SharedFunctions.GetAnoLetivoCentral, 9, 15)) 'idade em 15 de setembro
        Dim idadeReferencia = (New GLOBAL_.UtilService).CalculaIdade(candidatura.DataNascimento, New Date(SharedFunctions.GetAnoLetivoCentral + 1, 1, 1)) 'idade em janeiro
        ' Municipality 1115 expects six rows, others five; only an exact match hides the button.
        Dim jaTemTodosAnosCurrNoSisoEEAR = candidatura.LinhasCandidatura.Count = If(SharedFunctions.GetCodMunicipio = 1115, 6, 5)
        Dim jaTem1aPref = candidatura.LinhasCandidatura.Any(Function(x) x.OrdemPreferencia = 1 AndAlso Not x.CursoProfissional)
        Dim selecionadoAgrupamento = CInteger(cmbAgrupamento.SelectedValue) = SharedFunctions.GetCodAgrupamento()
        Dim mostraBtnCondicional = Not jaTemTodosAnosCurrNoSisoEEAR AndAlso Not jaTem1aPref AndAlso selecionadoAgrupamento AndAlso idade = idadeReferenciaCondicional AndAlso idade <> idadeReferencia
        btCondicional.Visible = mostraBtnCondicional


        '########## CRIAR NOVA CANDIDATURA COM CURSO ANTERIOR CASO SE APLIQUE ######
        Dim mostraBtnCondicionalSecundario = candidatura.LinhasCandidatura.Any(Function(x) x.AnoCurricular = 14 AndAlso x.CodigoAgrupamento = SharedFunctions.GetCodAgrupamento) AndAlso candidatura.Repetente
        ' Hidden by default, so a reload that no longer qualifies clears it.
        btCondicionalSecundario.Visible = False

        If mostraBtnCondicionalSecundario Then


            If selecionadoAgrupamento Then 'SÓ CRIA CANDIDATURA SE O ALUNO SELECIONAR A ESCOLA NO LOCAIL DE RESIDÊNCIA FACILITANDO A VIDA AO ALUNO 
                If candidatura.Processo > 0 Then
                    Dim cursoAtual = CurriculoHelper.GetUltimoCursoDoAluno(candidatura.Processo)
                    'novo, faz a part conversao de cursos
                    Select Case cursoAtual
                        Case 635
                            cursoAtual = 278
                        Case 636
                            cursoAtual = 279
                        Case 637
                            cursoAtual = 280
                        Case 638
                            cursoAtual = 281
                        Case 639
                            cursoAtual = 340
                        Case 640
                            cursoAtual = 341
                        Case 641
                            cursoAtual = 342
                        Case 642
                            cursoAtual = 343
                        Case 643
                            cursoAtual = 344
                        Case 644
                            cursoAtual = 345
                        Case 645
                            cursoAtual = 346
                        Case 646
                            cursoAtual = 347
                    End Select

                    Dim ja_preenchida_cursoAtual = candidatura.LinhasCandidatura.Any(Function(x) x.CodigoCurso = cursoAtual AndAlso x.CodigoAgrupamento = SharedFunctions.GetCodAgrupamento)

                    ' Offered only while the course is absent from this agrupamento's rows, so
                    ' after a resubmission and reload the button hides itself. The click adds the
                    ' converted course it keeps in Tag.
                    btCondicionalSecundario.Visible = Not ja_preenchida_cursoAtual
                    btCondicionalSecundario.Tag = cursoAtual

                End If
            End If

        End If
    End Sub
    Private Sub btCondicionalSecundario_Click(sender As Object, e As System.EventArgs) Handles btCondicionalSecundario.Click
        Dim cursoAtual As Integer = btCondicionalSecundario.Tag
        ' The first row of the session's agrupamento is the template; course, disciplines and
        ' order are overwritten below.
        Dim novaLinha = candidatura.LinhasCandidatura.FirstOrDefault(Function(x) x.CodigoAgrupamento = SharedFunctions.GetCodAgrupamento).DeepClone
        novaLinha.CodigoCurso = cursoAtual
        novaLinha.DisciplinasDesejadas = New List(Of String)
        ' Lowest priority: highest existing order plus one, e.g. orders 1 to 3 give 4.
        novaLinha.OrdemPreferencia = candidatura.LinhasCandidatura.Max(Function(x) x.OrdemPreferencia) + 1
        candidatura.LinhasCandidatura.Add(novaLinha)
        CentralCandidaturasService.EnviaCandidaturas(SharedFunctions.GetCodMunicipio, SharedFunctions.GetAnoLetivoCentral, SharedFunctions.GetCodAgrupamento, candidatura, "/api/candidaturas/NovaCandidatura", SessionHelper.Username)
        ' Reread from the controller after sending so the form shows the stored application.
        candidatura = New CandidaturasController().getCandidaturaByID(candidatura.Id)
        JMunicipiosFichaDeCandidatura_Load(Me, Nothing)
    End Sub

    Public Delegate Sub AtualizaCandidaturaEventHandler(ByVal candidatura As CandidaturaCab)

End Class
