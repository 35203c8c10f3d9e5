Imports System.Reflection
Imports InovarSisoDal.CentralCandidaturas

''' <summary>
''' The manual application (MenuCM "Candidatura manual" → JAddCandidatura) and the course change in secondary
''' (candidates tab → JCandidaturasMudancaCurso). Both buttons show only in an Inovar session, the one Form1 opens, with
''' the school's current year (2020: the central's 2021 applications are for the next year).
''' </summary>
Public Class NovaCandidaturaTests

    ''' <summary>
    ''' Each call reloads the central's store from central.json in Ambiente.Pasta, so it reflects
    ''' what the central has written since the last call rather than a cached copy.
    ''' </summary>
    Private Shared ReadOnly Loja As Func(Of Global.Central.Armazem) =
        Function() Global.Central.Armazem.Carrega(IO.Path.Combine(Ambiente.Pasta, "central.json"))

    ''' <summary>
    ''' Clears the recorded messages after the menu opens, so the first Mensagens call of a test
    ''' sees only messages raised by that test's own steps.
    ''' </summary>
    Private Shared Function MenuInovar() As MenuCM
        Dim menu = Ambiente.AbreMenu()
        EnsinoBasico.MyMsg.Mostradas.Clear()
        Return menu
    End Function

    ''' <summary>
    ''' Single throws unless the candidates tab holds exactly one MunicipiosCentralMatriculas, so a
    ''' missing or duplicated control fails the test here.
    ''' </summary>
    Private Shared Function Candidatos(menu As MenuCM) As MunicipiosCentralMatriculas
        Return menu.TabCandidatos.Controls.OfType(Of MunicipiosCentralMatriculas).Single()
    End Function

    ''' <summary>
    ''' Pumps pending events before reading, so messages raised by posted handlers are recorded. It
    ''' then joins them with " | " and clears the list, so each call returns only what was shown
    ''' since the previous call, and "" means nothing was shown.
    ''' </summary>
    Private Shared Function Mensagens() As String
        Application.DoEvents()
        Dim m = String.Join(" | ", EnsinoBasico.MyMsg.Mostradas)
        EnsinoBasico.MyMsg.Mostradas.Clear()
        Return m
    End Function

    ''' <summary>
    ''' btNovo is not public, so it is read by reflection as an instance property. Clicking it opens
    ''' JAdicionarEscolaCandidatura, which Ambiente.Aberto then returns.
    ''' </summary>
    Private Shared Function NovaOpcao(f As JAddCandidatura) As JAdicionarEscolaCandidatura
        CType(GetType(JAddCandidatura).GetProperty("btNovo", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), Button).PerformClick()
        Return Ambiente.Aberto(Of JAdicionarEscolaCandidatura)()
    End Function

    ''' <summary>Adds an option in the given group and school, ticking its first subject.</summary>
    Private Shared Sub Opcao(f As JAddCandidatura, agrupamento As Integer, escola As Integer)
        Dim a = NovaOpcao(f)
        ' The group is set before the school. In the calls below each school code is paired with
        ' its own group (343901 and 343902 with 172376, 344002 with 172431).
        a.cmbAgrupamento.SelectedValue = agrupamento
        a.cmbEscola.SelectedValue = escola
        a.dg.Rows(0).Cells(a.ckb.Index).Value = True
        a.btnGuardar.PerformClick()
        ' Espera's result is ignored here. If the dialog refuses the option and stays open, that
        ' is caught only by the later checks on Opcoes.
        Ambiente.Espera(Function() a.IsDisposed)
    End Sub

    ''' <summary>The options grid as "rank:school" pairs.</summary>
    Private Shared Function Opcoes(f As JAddCandidatura) As String
        ' Each row gives the rank from dgtOpcao and the school from the CandidaturaLinha kept in
        ' its Tag. For example, three options give "1:343902,2:344002,3:343901".
        Return String.Join(",", f.dgEscolas.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(f.dgtOpcao.Index).Value & ":" & CType(r.Tag, CandidaturaLinha).CodigoEscola))
    End Function

    ''' <summary>Opens or closes the central's 2021 sending window for the 10th year (the seed keeps it closed).</summary>
    Private Shared Sub EnvioDo10Ano(aberto As Boolean)
        ' Single throws unless exactly one window exists for 2021 and curricular year 14. The
        ' central is stopped while central.json is rewritten and started again afterwards, so it
        ' runs on the changed file.
        Dim a = Loja()
        a.Janelas.Single(Function(j) j.AnoLetivo = 2021 AndAlso j.AnoCurricular = 14).EnvioAberto = aberto
        Ambiente.Central.Stop()
        a.Grava(IO.Path.Combine(Ambiente.Pasta, "central.json"))
        Ambiente.Central.Start()
    End Sub

    <Fact>
    Public Sub CandidaturaManualComOpcoesOrdenadasEditadasGravaNaCentralERecarregaOSeparador()
        ' The Finally restores the always-yes answer and closes every form even when an assert
        ' fails, so the next test starts from the same state.
        Try
            Dim menu = MenuInovar()
            Ambiente.EscolheAno(menu, 6)
            Assert.True(menu.btnNovasCandidaturas.Visible)
            menu.btnNovasCandidaturas.PerformClick()
            Dim f = Ambiente.Aberto(Of JAddCandidatura)()
            ' The menu year loaded is 2021 and the title names the following school year.
            Assert.EndsWith("PARA 2021/2022", f.Text)
            f.txtDocIndAluno.Text = "271000090"
            f.txtNomeAluno.Text = "Lara Manual Teste"
            f.txtMoradaAluno.Text = "Rua Nova, 3"
            f.txtCodPostalAluno.Text = "4700-123"
            f.txtLocalidadeAluno.Text = "Vila Teste"
            f.txtDtnNascimento.Text = "05-04-2014"
            f.cmbDocIdenEE.SelectedValue = 5
            f.txtDocIndEE.Text = "210000099"
            f.txtNomeEE.Text = "Rosa Manual Teste"

            ' Options are ranked in the order they are added: 343902 gets 1, 344002 gets 2 and
            ' 343901 gets 3.
            Opcao(f, 172376, 343902)
            Opcao(f, 172431, 344002)
            Opcao(f, 172376, 343901)
            Assert.Equal("1:343902,2:344002,3:343901", Opcoes(f))
            ' Up on row 2 gives 343902,343901,344002, and Down on row 0 then gives
            ' 343901,343902,344002. Ranks follow the row position, so they stay 1,2,3.
            Ambiente.Clica(f.dgEscolas, f.dgtUp.Index, 2)
            Ambiente.Clica(f.dgEscolas, f.dgtDown.Index, 0)
            Assert.Equal("1:343901,2:343902,3:344002", Opcoes(f))
            ' Deleting the first row renumbers the remaining two as ranks 1 and 2.
            Ambiente.Clica(f.dgEscolas, f.dgtApagar.Index, 0)
            Assert.Equal("1:343902,2:344002", Opcoes(f))
            Ambiente.Clica(f.dgEscolas, f.dgtEditar.Index, 0)
            Dim a = Ambiente.Aberto(Of JAdicionarEscolaCandidatura)()
            ' Editing reopens the dialog filled with the option's group, school, course 521 and
            ' its ticked subject. Changing only the school replaces the row in place, keeping rank
            ' 1.
            Assert.Equal({172376, 343902, 521}, {CInt(a.cmbAgrupamento.SelectedValue), CInt(a.cmbEscola.SelectedValue), CInt(a.cmbCurso.SelectedValue)})
            Assert.True(CBool(a.dg.Rows(0).Cells(a.ckb.Index).Value))
            a.cmbEscola.SelectedValue = 343903
            a.btnGuardar.PerformClick()
            Ambiente.Espera(Function() a.IsDisposed)
            Assert.Equal("1:343903,2:344002", Opcoes(f))

            ' With options entered, closing asks first (No keeps the form); once saved, it closes without asking.
            Dim perguntas As New List(Of String)
            ' Every question asked is recorded. The unsaved-data question is answered No and any
            ' other question Yes, so closing the form with options entered must leave it open.
            EnsinoBasico.MyMsg.Resposta = Function(m)
                                              perguntas.Add(m)
                                              Return Not m.StartsWith("Os dados não foram guardados")
                                          End Function
            f.Close()
            Application.DoEvents()
            Assert.False(f.IsDisposed)
            ' Refused by the central (its window closed meanwhile): the form stays, with the answer.
            Ambiente.AlteraCentral(Sub(x) x.Janelas.Add(New Global.Central.Janela With {.AnoLetivo = 2021, .AnoCurricular = 6}))
            f.btnGuardar.PerformClick()
            Assert.Contains("envio de candidaturas está fechado", Mensagens())
            Assert.False(f.IsDisposed)
            ' Once the 6th-year windows are removed the save goes through and the form disposes by
            ' itself; Espera returns True when that happens.
            Ambiente.AlteraCentral(Sub(x) x.Janelas.RemoveAll(Function(j) j.AnoCurricular = 6))
            f.btnGuardar.PerformClick()
            Assert.True(Ambiente.Espera(Function() f.IsDisposed))
            Assert.Equal("", Mensagens())
            ' The unsaved-data question was asked only once, by the earlier Close. The successful
            ' save closed the form without asking again.
            Assert.Single(perguntas, Function(m) m.StartsWith("Os dados não foram guardados"))
            ' The tab reloaded: the new application is listed with its first option.
            Dim linha = Candidatos(menu).dgMatriculas.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(Candidatos(menu).dgtNome.Index).Value) = "Lara Manual Teste")
            Assert.StartsWith("1ª Opção", CStr(linha.Cells(Candidatos(menu).dgtEscola.Index).Value))

            ' Read back through CandidaturasController. The lines are sorted by OrdemPreferencia,
            ' so the edited school 343903 must come first and 344002 second.
            Dim c = New CandidaturasController().getCandidaturas(6).Single(Function(x) x.NomeAluno = "Lara Manual Teste")
            Assert.True(c.CandidaturaManual)
            Assert.Equal({"271000090", "2021", "6", "Rosa Manual Teste"}, {c.NumeroDeIdentificacao, CStr(c.AnoLetivo), CStr(c.CodAnoAnterior), c.NomeEncEduc})
            Assert.Equal("1:343903:521:Educação Moral e Religiosa,2:344002:521:Educação Moral e Religiosa",
                         String.Join(",", c.LinhasCandidatura.OrderBy(Function(l) l.OrdemPreferencia).Select(Function(l) l.OrdemPreferencia & ":" & l.CodigoEscola & ":" & l.CodigoCurso & ":" & String.Join("+", l.DisciplinasDesejadas))))
        Finally
            EnsinoBasico.MyMsg.Resposta = Function(m) True
            Ambiente.FechaTudo()
        End Try
    End Sub

    <Fact>
    Public Sub CandidaturaManualRecusaCamposEmFaltaNifInvalidoEOpcaoSemEscola()
        Try
            Dim menu = MenuInovar()
            Ambiente.EscolheAno(menu, 6)
            ' The central's count before the attempt lets the check further down prove that no
            ' refused form reached the central.
            Dim antes = Loja().Candidaturas.Count
            menu.btnNovasCandidaturas.PerformClick()
            Dim f = Ambiente.Aberto(Of JAddCandidatura)()
            f.txtDocIndAluno.Text = "271000091"
            f.txtMoradaAluno.Text = "Rua Nova, 3"
            f.btnGuardar.PerformClick()
            Dim m = Mensagens()
            ' Every listed error must appear in the joined text. The address was typed, so no
            ' address error is expected.
            For Each erro In {"NIF inválido.", "Nome do aluno inválido.", "Localidade do aluno inválida.", "Data de nascimento do aluno inválida.",
                              "Nome do enc. educação inválido.", "Tem que adicionar pelo menos uma escola."}
                Assert.Contains(erro, m)
            Next
            Assert.DoesNotContain("Morada do aluno", m)
            Assert.False(f.IsDisposed)

            ' An option needs a school: the group's default leaves the "<Escolas do agrupamento>" row chosen.
            Dim a = NovaOpcao(f)
            ' A new option opens with school value 0, which saving refuses with the dialog left
            ' open.
            Assert.Equal(0, CInt(a.cmbEscola.SelectedValue))
            a.btnGuardar.PerformClick()
            Assert.Equal("Não selecionou uma escola." & vbNewLine, Mensagens())
            Assert.False(a.IsDisposed)
            ' The "<Ano curricular>" row has no courses: the course stays unchosen.
            a.cmbAno.SelectedValue = 0
            a.btnGuardar.PerformClick()
            Assert.Equal("Não selecionou um ano curricular." & vbNewLine & "Não selecionou uma escola." & vbNewLine & "Não selecionou um curso." & vbNewLine, Mensagens())
            Assert.Equal(0, f.dgEscolas.Rows.Count)
            Assert.Equal(antes, Loja().Candidaturas.Count)
            ' What was typed is not dropped by closing: the question comes first (answered No here).
            EnsinoBasico.MyMsg.Resposta = Function(q) Not q.StartsWith("Os dados não foram guardados")
            f.Close()
            Application.DoEvents()
            Assert.False(f.IsDisposed)
        Finally
            EnsinoBasico.MyMsg.Resposta = Function(m) True
            Ambiente.FechaTudo()
        End Try
    End Sub

    <Fact>
    Public Sub MudancaDeCursoProcuraOAlunoPeloProcessoEGravaOCursoNaEscolaEscolhida()
        Try
            Dim menu = MenuInovar()
            Ambiente.EscolheAno(menu, 15)
            Assert.True(Candidatos(menu).btnNovasCandidaturas.Visible)
            Candidatos(menu).btnNovasCandidaturas.PerformClick()
            Dim f = Ambiente.Aberto(Of JCandidaturasMudancaCurso)()
            f.txtProcesso.Text = "1010"
            ' The protected OnKeyDown is invoked by reflection with Enter, which runs the same
            ' lookup as the search button for process 1010.
            GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f.txtProcesso, {New KeyEventArgs(Keys.Enter)})
            Application.DoEvents()
            Assert.Equal("Catarina Luís Vieira", f.txtNome.Text)
            ' The course she attends (278) is not offered.
            Dim cursos = f.cmbcurso.Items.Cast(Of Tuple(Of Integer, String)).Select(Function(x) x.Item1).ToList()
            Assert.Contains(280, cursos)
            Assert.DoesNotContain(278, cursos)
            f.cmbcurso.SelectedValue = 280
            f.dg.Rows(0).Cells(f.colSel.Index).Value = True
            ' The first subject's name is kept so it can be compared with the stored
            ' DisciplinasDesejadas.
            Dim disciplina = CStr(f.dg.Rows(0).Cells(f.colDisciplina.Index).Value)
            f.cmbEscolas.SelectedIndex = 1
            Assert.Equal("Escola Básica e Secundária Teste", f.cmbEscolas.Text)

            ' The 14th-year window is open only around the save. The Finally closes it again even
            ' if the click throws, so the seed's closed state holds for other tests.
            EnvioDo10Ano(True)
            Try
                f.btnGuardar.PerformClick()
            Finally
                EnvioDo10Ano(False)
            End Try
            ' The result dialog's text is built from its direct controls, joined with spaces, and
            ' must report one application sent.
            Dim r = Ambiente.Aberto(Of EnsinoBasico.JErrosProgressBar)()
            Assert.Contains("Candidaturas enviadas com sucesso : 1", String.Join(" ", r.Controls.Cast(Of Control).Select(Function(x) x.Text)))
            Assert.Equal("", f.txtNome.Text)

            ' The stored application is found by the pupil's id, although the lookup used process
            ' 1010. It carries group 172376 and a single line for year 14, school 343901 and
            ' course 280.
            Dim c = Loja().Candidaturas.Single(Function(x) x.NumeroDeIdentificacao = "271000010")
            Assert.Equal({"Catarina Luís Vieira", "1010", "2021", "172376"}, {c.NomeAluno, CStr(c.Processo), CStr(c.AnoLetivo), CStr(c.CodigoAgrupamentoMISIEnvio)})
            Dim l = c.LinhasCandidatura.Single()
            Assert.Equal({14, 343901, 280}, {l.AnoCurricular, l.CodigoEscola, l.CodigoCurso})
            Assert.Equal({disciplina}, l.DisciplinasDesejadas)
        Finally
            Ambiente.FechaTudo()
        End Try
    End Sub

    <Fact>
    Public Sub MudancaDeCursoRecusaAnoAbaixoDo10ProcessoEmFaltaInvalidoOuSemMatricula()
        Try
            Dim menu = MenuInovar()
            Ambiente.EscolheAno(menu, 6)
            Candidatos(menu).btnNovasCandidaturas.PerformClick()
            ' With the 6th year loaded the course-change button only warns and opens no form.
            Assert.Equal("Deve ter selecionado o 10.º ano para poder criar candidaturas de reingresso", Mensagens())
            Assert.False(Application.OpenForms.OfType(Of JCandidaturasMudancaCurso).Any())

            Ambiente.EscolheAno(menu, 15)
            Candidatos(menu).btnNovasCandidaturas.PerformClick()
            Dim f = Ambiente.Aberto(Of JCandidaturasMudancaCurso)()
            f.btnGuardar.PerformClick()
            Assert.Equal("Número de processo em falta", Mensagens())
            ' Each case types a process, runs the search and checks that the exact message appears
            ' and that the name box stays empty.
            For Each caso In {Tuple.Create("", "Número de processo em falta"),
                              Tuple.Create("abc", "Número de processo inválido"),
                              Tuple.Create("9999", "Número de processo inválido"),
                              Tuple.Create("1014", "Aluno sem matrícula no ano letivo 2020/2021")}
                f.txtProcesso.Text = caso.Item1
                f.btnProcurar.PerformClick()
                Assert.Equal(caso.Item2, Mensagens())
                Assert.Equal("", f.txtNome.Text)
            Next

            ' The year given is the one loaded (the session's is 2020), and the application keeps the municipality.
            Dim c As New CandidaturasMudancaCursoController()
            ' The controller is called directly with 2021, so the message names 2021/2022. For
            ' process 1008 the municipality 1110 passed in comes back as CodigoMunicipio.
            Assert.Equal("Aluno sem matrícula no ano letivo 2021/2022", c.LoadProcesso(1010, 2021, 1110, "teste").Mensagem)
            Assert.True(c.LoadProcesso(1008, 2021, 1110, "teste").Sucesso)
            Assert.Equal({"1110", "Hospital Central, Piso 2"}, {CStr(c.Candidatura.CodigoMunicipio), c.Candidatura.MoaradaTrabalhoEncEduc})
        Finally
            Ambiente.FechaTudo()
        End Try
    End Sub
End Class
