' Replacement of the municipality's central enrolment server: its store (applications, complaints, files, keys,
' schools, postal codes, windows, publications, import log), kept in memory and saved as one JSON file.
Imports System.IO
Imports InovarSisoDal.CentralCandidaturas

Public Class Armazem
    Public Property Chaves As New List(Of ChaveApi)
    Public Property Municipios As New List(Of Municipio)
    Public Property Escolas As New List(Of Escola)
    Public Property Janelas As New List(Of Janela)
    Public Property Publicacoes As New List(Of Publicacao)
    Public Property Candidaturas As New List(Of CandidaturaCab)
    Public Property Reclamacoes As New List(Of Reclamacao)
    Public Property Logs As New List(Of LogImportacao)
    Public Property Ficheiros As New List(Of Ficheiro)

    Public Shared Function Carrega(ficheiro As String) As Armazem
        If Not File.Exists(ficheiro) Then Throw New FileNotFoundException("Store file not found: " & ficheiro, ficheiro)
        Dim a = Json.Le(Of Armazem)(File.ReadAllText(ficheiro, Text.Encoding.UTF8))
        If a Is Nothing Then Throw New InvalidDataException("Store file is not valid JSON: " & ficheiro)
        For Each c In a.Candidaturas
            a.Normaliza(c)
        Next
        Return a
    End Function

    ' Written to a temporary file first, so a stop in the middle never leaves half a store.
    Public Sub Grava(ficheiro As String)
        Dim tmp = ficheiro & ".tmp"
        File.WriteAllText(tmp, Json.Escreve(Me), New Text.UTF8Encoding(False))
        If File.Exists(ficheiro) Then File.Delete(ficheiro)
        File.Move(tmp, ficheiro)
    End Sub

    Public Function NovoIdCandidatura() As Integer
        Return If(Candidaturas.Any, Candidaturas.Max(Function(c) c.Id), 0) + 1
    End Function

    Public Function NovoIdLinha() As Integer
        Dim linhas = Candidaturas.SelectMany(Function(c) c.LinhasCandidatura)
        Return If(linhas.Any, linhas.Max(Function(l) l.Id), 0) + 1
    End Function

    Public Function NovoIdReclamacao() As Integer
        Return If(Reclamacoes.Any, Reclamacoes.Max(Function(r) r.Id), 0) + 1
    End Function

    Public Function Candidatura(id As Integer) As CandidaturaCab
        Return Candidaturas.FirstOrDefault(Function(c) c.Id = id)
    End Function

    Public Function Linha(id As Integer, ByRef cab As CandidaturaCab) As CandidaturaLinha
        For Each c In Candidaturas
            Dim l = c.LinhasCandidatura.FirstOrDefault(Function(x) x.Id = id)
            If l IsNot Nothing Then
                cab = c
                Return l
            End If
        Next
        Return Nothing
    End Function

    Public Function Escola(codigo As Integer) As Escola
        Return Escolas.FirstOrDefault(Function(e) e.Codigo = codigo)
    End Function

    Public Function NomeEscola(codigo As Integer) As String
        Dim e = Escola(codigo)
        Return If(e Is Nothing, "", e.Nome)
    End Function

    Public Function NomeAgrupamento(codigo As Integer) As String
        Dim e = Escolas.FirstOrDefault(Function(x) x.CodigoAgrupamento = codigo AndAlso Not String.IsNullOrEmpty(x.NomeAgrupamento))
        Return If(e Is Nothing, "", e.NomeAgrupamento)
    End Function

    ' The open/closed state of a window: the row of that curricular year, else the row of the whole school year
    ' (AnoCurricular 0). No row means closed.
    Public Function JanelaAberta(anoLetivo As Integer, anoCurricular As Integer, edicao As Boolean) As Boolean
        Dim j = Janelas.FirstOrDefault(Function(x) x.AnoLetivo = anoLetivo AndAlso x.AnoCurricular = anoCurricular)
        If j Is Nothing Then j = Janelas.FirstOrDefault(Function(x) x.AnoLetivo = anoLetivo AndAlso x.AnoCurricular = 0)
        If j Is Nothing Then Return False
        Return If(edicao, j.EdicaoAberta, j.EnvioAberto)
    End Function

    ' Fills the line fields the program reads but never sends: the parent, the pupil, the aliases of the order,
    ' the year and the school, the names (school, course), the originating line and whether a line can be selected in the normal ranking.
    Public Sub Normaliza(c As CandidaturaCab)
        If c.LinhasCandidatura Is Nothing Then c.LinhasCandidatura = New List(Of CandidaturaLinha)
        If c.DataNascimento.Kind = DateTimeKind.Utc Then c.DataNascimento = c.DataNascimento.ToLocalTime()
        c.DataNascimento = DateTime.SpecifyKind(c.DataNascimento, DateTimeKind.Unspecified)
        If String.IsNullOrEmpty(c.NumeroDeIdentificacao) Then c.NumeroDeIdentificacao = ""
        For Each l In c.LinhasCandidatura
            l.Fk_CandidaturaCab = c.Id
            l.NumeroDeIdentificacao = c.NumeroDeIdentificacao
            l.NomeAluno = c.NomeAluno
            If l.AnoLetivo = 0 Then l.AnoLetivo = c.AnoLetivo
            l.Ordem = l.OrdemPreferencia
            l.TipoEnsino = If(l.AnoCurricular >= 1 AndAlso l.AnoCurricular <= 4, 1, l.AnoCurricular)
            l.CodigoEstabelecimento = l.CodigoEscola
            l.AnoDescricao = DescricaoAno(l.AnoCurricular)
            Dim nome = NomeEscola(l.CodigoEscola)
            If nome <> "" Then l.NomeEscola = nome
            If String.IsNullOrEmpty(l.NomeCurso) Then
                Dim curso = Listas.Cursos().FirstOrDefault(Function(t) t.Item1 = l.CodigoCurso)
                If curso IsNot Nothing Then l.NomeCurso = curso.Item2
            End If
            If l.DisciplinasDesejadas Is Nothing Then l.DisciplinasDesejadas = New List(Of String)
            ' Lines of the regular courses can be selected in the normal ranking; vocational lines are pre-selected instead.
            l.PodeSerSelecionado = Not l.CursoProfissional AndAlso (l.CodigoCurso = 480 OrElse l.CodigoCurso = 521 OrElse (l.CodigoCurso >= 276 AndAlso l.CodigoCurso <= 281))
        Next
        ' The program looks up the line of the first submission (ImportadoDoPortal) on every application it opens.
        If c.LinhasCandidatura.Any AndAlso Not c.LinhasCandidatura.Any(Function(l) l.ImportadoDoPortal) Then
            Dim doEnvio = c.LinhasCandidatura.Where(Function(l) l.CodigoAgrupamento = c.CodigoAgrupamentoMISIEnvio).ToList
            If Not doEnvio.Any Then doEnvio = {c.LinhasCandidatura.OrderBy(Function(l) l.OrdemPreferencia).First}.ToList
            doEnvio.ForEach(Sub(l) l.ImportadoDoPortal = True)
        End If
    End Sub

    Public Shared Function DescricaoAno(anoCurricular As Integer) As String
        Select Case anoCurricular
            Case 1 To 4 : Return "Ensino Pré-Escolar"
            Case 5 To 13 : Return (anoCurricular - 4) & ".º Ano, Ensino Básico"
            Case 14 To 16 : Return (anoCurricular - 4) & ".º Ano, Ensino Secundário"
        End Select
        Return ""
    End Function

    ' Pre-school is asked as 1 and stored as 1 to 4.
    Public Shared Function MesmoAno(anoDaLinha As Integer, anoPedido As Integer) As Boolean
        If anoPedido = 1 Then Return anoDaLinha >= 1 AndAlso anoDaLinha <= 4
        Return anoDaLinha = anoPedido
    End Function
End Class

Public Class ChaveApi
    Public Property Chave As String
    Public Property CodigoAgrupamento As Integer
    Public Property CodigoMunicipio As Integer
End Class

' A municipality and the first four digits of its postal codes.
Public Class Municipio
    Public Property Codigo As Integer
    Public Property Nome As String
    Public Property CodigosPostais As New List(Of String)
End Class

' A school (MISI code) of the registry, with its group and the courses it offers.
Public Class Escola
    Public Property Codigo As Integer
    Public Property Nome As String
    Public Property CodigoAgrupamento As Integer
    Public Property NomeAgrupamento As String
    Public Property CodigoMunicipio As Integer
    Public Property Cursos As New List(Of Integer)
End Class

' Editing and sending windows of a school year; AnoCurricular 0 is the default of the year.
Public Class Janela
    Public Property AnoLetivo As Integer
    Public Property AnoCurricular As Integer
    Public Property EdicaoAberta As Boolean
    Public Property EnvioAberto As Boolean
End Class

' A published placement list of a municipality.
Public Class Publicacao
    Public Property AnoLetivo As Integer
    Public Property IdAno As Integer
    Public Property NomeAno As String
    Public Property CodigoMunicipio As Integer
End Class

Public Enum EstadoReclamacao
    Pendente = 0
    Aceite = 1
    NaoAceite = 2
    AceitePeloMunicipio = 3
    NaoAceitePeloMunicipio = 4
    Cancelada = 5
End Enum

' A complaint about the área de influência of one address (TipoMorada 1 residence of the guardian, 2 work of the
' guardian, 3 residence of the pupil) held by another preference of the same application.
Public Class Reclamacao
    Public Property Id As Integer
    Public Property NumeroDeIdentificacao As String
    Public Property Nome As String
    Public Property CodigoAgrupamentoReclama As Integer
    Public Property CodigoEscolaReclama As Integer
    Public Property NomeEscolaReclama As String
    Public Property NomeAgrupamentoReclama As String
    Public Property CodigoAgrupamentoReclamado As Integer
    Public Property CodigoEscolaReclamada As Integer
    Public Property NomeEscolaReclamada As String
    Public Property NomeAgrupamentoReclamado As String
    Public Property MoradaReclamada As String
    Public Property DataReclamacao As Date
    Public Property Estado As EstadoReclamacao
    Public Property DataEstado As Date
    Public Property AnoLetivo As Integer
    Public Property CodigoMunicipio As Integer
    Public Property IDCandidatura As Integer
    Public Property TipoMorada As Integer
    Public Property LoginInovar As String
End Class

' One import notice (body of RecebeLog) and when it came.
Public Class LogImportacao
    Public Property CodigoMunicipio As Integer
    Public Property CodigoAgrupamento As Integer
    Public Property Tipo As Integer
    Public Property Agrupamento As String
    Public Property DescricaoDoLog As String
    Public Property LoginInovar As String
    Public Property AnoLetivo As String
    Public Property CodAnoCurricular As Integer
    Public Property AnoCurricular As String
    Public Property Data As Date
End Class

' A stored file: "RTP" (proof attached to an application) or "ZIP" (an import's sheets).
Public Class Ficheiro
    Public Property Tipo As String
    Public Property IdCandidatura As Integer
    Public Property CodigoAgrupamento As Integer
    Public Property AnoCurricular As Integer
    Public Property Nome As String
    Public Property Conteudo As Byte()
    Public Property Data As Date
End Class

' ServiceStack.Text with the settings both readers of the replies accept: ISO 8601 dates (RestSharp's reader and
' ServiceStack's both parse them) and enums as numbers (as RestSharp writes them).
Friend Module Json
    Private Function Escopo() As IDisposable
        Return Global.ServiceStack.Text.JsConfig.With(New Global.ServiceStack.Text.Config With {
            .DateHandler = Global.ServiceStack.Text.DateHandler.ISO8601,
            .TreatEnumAsInteger = True})
    End Function

    Public Function Escreve(obj As Object) As String
        Using Escopo()
            Return Global.ServiceStack.Text.JsonSerializer.SerializeToString(obj, obj.GetType())
        End Using
    End Function

    Public Function Le(Of T)(texto As String) As T
        Using Escopo()
            Return Global.ServiceStack.Text.JsonSerializer.DeserializeFromString(Of T)(texto)
        End Using
    End Function
End Module
