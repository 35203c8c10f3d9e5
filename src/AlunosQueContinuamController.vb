Imports InovarDal
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data

Public Class AlunosQueContinuamController

    ''' <summary>
    ''' Returns the applications for idAno that match an enrolled student by document or tax number,
    ''' by process number, or by name and birth date.
    ''' </summary>
    Public Function GetAlunos (idAno As Integer) As List(Of InovarSisoDal.CentralCandidaturas.CandidaturaCab)
        ' Returns a list of Students already enrolled in the present year for which they are enrolling. 
        '
        ' These are identified in SASE as :
        ' - Associated Annual year enrollement  (Matricula) 
        ' - already having Processed & Submitted their Current (21) years enrollment
        '
        'In order to find them , we use the NÂº do Cartao do Cidadao (CITIZEN CARD Number) in Candidaturas To query their presence on the NIP table


        Dim candidaturas = New CandidaturasController().getCandidaturas(idAno)
        'COMO PODE HAVER ALUNOS COM VARIOS PROCESSOS TEMOS DE NORMALIZAR E TER UINCAMENTE OS ALUNOS

        Dim dtAlunos = SharedFunctions.DTAlunosDoNivel(idAno)

        ' Distinct ids because one student can have several enrolment rows; they feed the IN
        ' clause below.
        Dim listIdsALunos = InovarMais.Core.Extensions.Data.DataTables.Distinct(dtAlunos, InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno)

        'get details of Students From DALIDENT
        '--------------------------------------------

        ' in order to find them , we can use the NÂº do Cartao do Cidadao 
        ' We query for their presence on the NIP table


        'get details of Students From DALIDENT
        '--------------------------------------------

        Dim dtAlunosIdent = DALIDENT.DB.Select( _
                                                DALIDENT.IdentAluno.Columns.Id_TipoDocIdent, _
                                                DALIDENT.IdentAluno.Columns.OutroDocIdent, _
                                                DALIDENT.IdentAluno.Columns.NFiscal, _
                                                DALIDENT.IdentAluno.Columns.NumeroProcesso, _
                                                DALIDENT.IdentAluno.Columns.Nome, _
                                                DALIDENT.IdentAluno.Columns.Nascimento) _
        .From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(listIdsALunos) _
        .ExecuteDataSet().Tables(0)


        Dim listIdsNumerosIdentificacao = New List(Of String)

        For Each row As DataRow In dtAlunosIdent.Rows

            ' A missing type becomes 0 and falls to Case Else, so the full document number is
            ' kept.
            Dim tipoID As Integer = row.Try(DALIDENT.IdentAluno.Columns.Id_TipoDocIdent, 0)

            Dim outroID As String = row.Try(DALIDENT.IdentAluno.Columns.OutroDocIdent)

            Dim nif As String = row.Try(DALIDENT.IdentAluno.Columns.NFiscal)

            Select Case tipoID
                Case 1, 5 'CC e BI
                    ' Types 1 and 5 keep at most the first 8 characters, the same cut GetId makes,
                    ' e.g. "123456789" gives "12345678".
                    listIdsNumerosIdentificacao.Add(outroID.Substring(0, Math.Min(outroID.Length, 8)))
                Case Else
                    listIdsNumerosIdentificacao.Add(outroID)
            End Select

            ' The tax number goes into the same list, so an application identified by tax number
            ' also matches.
            listIdsNumerosIdentificacao.Add(nif)

        Next

        Dim listNumerosProcesso = dtAlunosIdent.Distinct(DALIDENT.IdentAluno.Columns.NumeroProcesso)


        'Add student name and birth date to query if CILOURLESS ENRLLING
        '---------------------------------------------------------------

        Dim listNomeData As New List(Of String)
        For Each row As DataRow In dtAlunosIdent.Rows
            Dim nome As String
            Dim dataNascimento As Date
            nome = row.Try(DALIDENT.IdentAluno.Columns.Nome)
            ' A missing birth date becomes 1 Jan 1900.
            dataNascimento = row.Try(DALIDENT.IdentAluno.Columns.Nascimento, New Date(1900, 1, 1))
            ' The key is the upper-cased, accent-stripped name, "#" and the SQL date; the
            ' application side must build it the same way.
            listNomeData.Add(nome.Trim().ToUpper().StripAccents() & "#" & dataNascimento.ToSqlDate)
        Next


        ' A process number only counts when it is positive and the identification starts with
        ' "CI".
        Return candidaturas _
            .Where(Function(x) _
                       listIdsNumerosIdentificacao.Contains(GetId(x.NumeroDeIdentificacao)) OrElse _
                           (listNumerosProcesso.Contains(x.Processo) AndAlso x.Processo > 0 AndAlso x.NumeroDeIdentificacao.ToUpper.StartsWith("CI")) OrElse _
                           listNomeData.Contains(x.NomeAluno.Trim().ToUpper().StripAccents() & "#" & x.DataNascimento.ToSqlDate)) _
            .ToList
   
    End Function

    ''' <summary>
    ''' With exactly two space-separated parts, returns the second, cut to 8 characters for CC or
    ''' BI; otherwise returns the first part, e.g. "BI 123456789" gives "12345678".
    ''' </summary>
    Public Shared Function GetId(nid As String) As String
        Dim adata = nid.Split(New Char() {" "c})
        If (adata.Length = 2 AndAlso (nid.StartsWith("CC") Or nid.StartsWith("BI"))) Then
            Return adata(1).Substring(0, Math.Min(8, adata(1).Length))
        ElseIf (adata.Length = 2) Then
            Return adata(1)
        Else
            Return adata(0)
        End If
    End Function

End Class
