' Stand-in for the maker's InovarMais.Core library: the SQL module, which runs T-SQL on the school's databases.
' Here each database is a SQLite file (built from stubs/db) opened with Mono.Data.Sqlite: the item's file is the
' main database and the other files are attached under the names GetBdName returns. Just before running, the T-SQL
' constructs that SQLite lacks are rewritten (see Reescreve); the text the callers give is not changed otherwise.
Imports System.Configuration
Imports System.Data.Common
Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.[Shared]

Namespace InovarMais.Core

    Public Module SQL

        Private ReadOnly ligacoes As New Dictionary(Of BdItem, String)
        Private ReadOnly trinco As New Object()
        Private funcoesRegistadas As Boolean

        ''' <summary>Registers the connection string of a database item (an alias shares its database's).</summary>
        Public Sub SetConnectionString(bd As BdItem, cnn As String)
            SyncLock trinco
                ligacoes(bd) = cnn
            End SyncLock
        End Sub

        ''' <summary>Runs the T-SQL on the item's database and returns its rows (an empty table when there are none).</summary>
        Public Function Q(bd As BdItem, sql As String) As DataTable
            Return Executa(bd, sql, New Object() {})
        End Function

        ''' <summary>As Q, with values for the parameters @p0, @p1 ... named in the SQL, in that order.</summary>
        Public Function QP(bd As BdItem, sql As String, ParamArray values() As Object) As DataTable
            Return Executa(bd, sql, If(values, New Object() {}))
        End Function

        ''' <summary>
        ''' The name under which the item's database is reached from any other one (the file's name without its
        ''' extension, e.g. "ident"), as in "ident.dbo.I_IdentAluno".
        ''' </summary>
        <Extension()>
        Public Function GetBdName(bd As BdItem) As String
            Dim ficheiro = FicheiroDe(bd)
            If ficheiro Is Nothing Then Return NomeDoItem(bd).ToLowerInvariant()
            Return Path.GetFileNameWithoutExtension(ficheiro)
        End Function

#Region "Connections"

        ''' <summary>The name of the item's database (an alias gives its database's).</summary>
        Private Function NomeDoItem(bd As BdItem) As String
            Select Case bd
                Case BdItem.Sase : Return "Sase"
                Case BdItem.Efa : Return "Efa"
                Case BdItem.Fmodulares : Return "Fmodulares"
                Case BdItem.Ident : Return "Ident"
                Case BdItem.Imagens : Return "Imagens"
                Case BdItem.Misi : Return "Misi"
                Case BdItem.Pessoal : Return "Pessoal"
                Case BdItem.Profissional : Return "Profissional"
                Case BdItem.Recorrente : Return "Recorrente"
                Case BdItem.Basico : Return "Basico"
                Case BdItem.Coordenada : Return "Coordenada"
            End Select
            Return bd.ToString()
        End Function

        ''' <summary>
        ''' The item's connection string: the one registered with SetConnectionString, else the one of the program's
        ''' config named after the database (Coordenada's is "Utilizadores").
        ''' </summary>
        Private Function LigacaoDe(bd As BdItem) As String
            Dim cnn As String = Nothing
            SyncLock trinco
                ligacoes.TryGetValue(bd, cnn)
            End SyncLock
            If String.IsNullOrWhiteSpace(cnn) Then
                Dim nome = If(bd = BdItem.Coordenada, "Utilizadores", NomeDoItem(bd))
                Dim cs = ConfigurationManager.ConnectionStrings(nome)
                If cs IsNot Nothing Then cnn = cs.ConnectionString
            End If
            Return cnn
        End Function

        ''' <summary>
        ''' The full path of the item's SQLite file (the Data Source of its connection string), or Nothing when it has
        ''' none. |DataDirectory| is the AppDomain's "DataDirectory", else the folder "data" beside the program.
        ''' </summary>
        Friend Function FicheiroDe(bd As BdItem) As String
            Dim cnn = LigacaoDe(bd)
            If String.IsNullOrWhiteSpace(cnn) Then Return Nothing
            Dim b As New DbConnectionStringBuilder()
            Try
                b.ConnectionString = cnn
            Catch ex As ArgumentException
                Return Nothing
            End Try
            Dim fonte As Object = Nothing
            If Not b.TryGetValue("Data Source", fonte) OrElse fonte Is Nothing OrElse fonte.ToString().Trim() = "" Then Return Nothing
            Dim caminho = fonte.ToString().Trim()
            Const marca = "|DataDirectory|"
            If caminho.StartsWith(marca, StringComparison.OrdinalIgnoreCase) Then
                Dim pasta = TryCast(AppDomain.CurrentDomain.GetData("DataDirectory"), String)
                If String.IsNullOrEmpty(pasta) Then pasta = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
                caminho = Path.Combine(pasta, caminho.Substring(marca.Length).TrimStart("\"c, "/"c))
            End If
            Return Path.GetFullPath(caminho)
        End Function

        Private Function Executa(bd As BdItem, sql As String, valores As Object()) As DataTable
            Dim principal = FicheiroDe(bd)
            If principal Is Nothing Then Throw New InvalidOperationException("No connection string for the database " & NomeDoItem(bd) & ".")
            If Not File.Exists(principal) Then Throw New FileNotFoundException("Database file not found: " & principal, principal)
            RegistaFuncoes()

            Using cn As New SqliteConnection("Data Source=" & principal & ";FailIfMissing=True")
                cn.Open()
                Anexa(cn, bd, principal)
                Dim texto = Reescreve(sql, GetBdName(bd), cn)
                Using cmd As New SqliteCommand(texto, cn)
                    For i = 0 To valores.Length - 1
                        cmd.Parameters.Add(New SqliteParameter("@p" & i.ToString(CultureInfo.InvariantCulture), ValorParaSqlite(valores(i))))
                    Next
                    Dim dt As New DataTable()
                    Using da As New SqliteDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                    ' An expression column (no declared type) of an empty result has no type: make it text, as
                    ' such columns are (substring, isnull, CONVERT, CASE), so that Merge with a filled result works.
                    If dt.Rows.Count = 0 Then
                        For Each c As DataColumn In dt.Columns
                            If c.DataType Is GetType(Object) Then c.DataType = GetType(String)
                        Next
                    End If
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>Attaches every other database file that exists, under its GetBdName.</summary>
        Private Sub Anexa(cn As SqliteConnection, bd As BdItem, principal As String)
            Dim nomes As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"main", "temp", GetBdName(bd)}
            Dim ficheiros As New HashSet(Of String)(StringComparer.Ordinal) From {principal}
            For Each item In [Enum].GetValues(GetType(BdItem)).Cast(Of BdItem)().Distinct()
                Dim ficheiro = FicheiroDe(item)
                If ficheiro Is Nothing OrElse ficheiros.Contains(ficheiro) OrElse Not File.Exists(ficheiro) Then Continue For
                Dim nome = GetBdName(item)
                If nomes.Contains(nome) Then Continue For
                ficheiros.Add(ficheiro)
                nomes.Add(nome)
                Using cmd As New SqliteCommand("ATTACH DATABASE @ficheiro AS """ & nome.Replace("""", """""") & """", cn)
                    cmd.Parameters.Add(New SqliteParameter("@ficheiro", ficheiro))
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Sub

        ''' <summary>A parameter value as SQLite stores it: bits as 0/1, dates as the seed's "yyyy-MM-dd HH:mm:ss" text.</summary>
        Private Function ValorParaSqlite(valor As Object) As Object
            If valor Is Nothing Then Return DBNull.Value
            If TypeOf valor Is Boolean Then Return If(CBool(valor), 1, 0)
            If TypeOf valor Is Date Then Return CDate(valor).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            If valor.GetType().IsEnum Then Return Convert.ToInt32(valor, CultureInfo.InvariantCulture)
            Return valor
        End Function

        Private Sub RegistaFuncoes()
            SyncLock trinco
                If funcoesRegistadas Then Return
                SqliteFunction.RegisterFunction(GetType(SemAcentos))
                funcoesRegistadas = True
            End SyncLock
        End Sub

        ''' <summary>ci_ai(x): x without accents and in lower case, for the accent- and case-blind compares of _CI_AI collations.</summary>
        <SqliteFunction(Name:="ci_ai", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Public Class SemAcentos
            Inherits SqliteFunction

            Public Overrides Function Invoke(args() As Object) As Object
                If args Is Nothing OrElse args.Length = 0 OrElse args(0) Is Nothing OrElse TypeOf args(0) Is DBNull Then Return DBNull.Value
                Return Convert.ToString(args(0), CultureInfo.InvariantCulture).StripAccents().ToLowerInvariant()
            End Function
        End Class

#End Region

#Region "T-SQL rewriting"

        Private Const Abre As Char = ChrW(1)
        Private Const Fecha As Char = ChrW(2)

        ''' <summary>
        ''' Rewrites what SQLite lacks: db.dbo.table (→ db.table, main for the item's own database), "collate
        ''' database_default" (dropped), isnull (→ ifnull), LEFT(x, n) (→ substr), CONVERT(varchar[(n)], x[, 120])
        ''' (→ text, or strftime for style 120), "x COLLATE ..._CI_AI op y" (→ ci_ai(x) op ci_ai(y)), SUBSTRING(...)
        ''' compared with a number (the number becomes text, as SQL Server converts it), and bare names in a JOIN's ON
        ''' that SQLite finds ambiguous across the whole FROM although one table of the joins so far holds them.
        ''' String literals are left untouched.
        ''' </summary>
        Private Function Reescreve(sql As String, nomePrincipal As String, cn As SqliteConnection) As String
            Dim literais As New List(Of String)
            Dim s = Regex.Replace(sql, "'(?:[^']|'')*'", Function(m) Guarda(literais, m.Value))
            s = Regex.Replace(s, "\b(\w+)\s*\.\s*dbo\s*\.",
                              Function(m) If(String.Equals(m.Groups(1).Value, nomePrincipal, StringComparison.OrdinalIgnoreCase), "main.", m.Groups(1).Value & "."),
                              RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "\s+collate\s+database_default\b", "", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "\bisnull\s*\(", "ifnull(", RegexOptions.IgnoreCase)
            s = TrocaFuncoes(s, literais)
            s = CollateCiAi(s)
            s = SubstringComNumero(s)
            s = QualificaOn(s, cn)
            Return Regex.Replace(s, Abre & "(\d+)" & Fecha, Function(m) literais(Integer.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture)))
        End Function

        Private Function Guarda(literais As List(Of String), literal As String) As String
            literais.Add(literal)
            Return Abre & (literais.Count - 1).ToString(CultureInfo.InvariantCulture) & Fecha
        End Function

        ''' <summary>Index of the parenthesis closing the one at abreEm, or -1.</summary>
        Private Function FechoDe(s As String, abreEm As Integer) As Integer
            Dim nivel = 0
            For i = abreEm To s.Length - 1
                If s(i) = "("c Then nivel += 1
                If s(i) = ")"c Then
                    nivel -= 1
                    If nivel = 0 Then Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>The arguments of a call (the text between its parentheses), split at the top-level commas.</summary>
        Private Function Argumentos(texto As String) As List(Of String)
            Dim lista As New List(Of String)
            Dim nivel = 0, inicio = 0
            For i = 0 To texto.Length - 1
                Select Case texto(i)
                    Case "("c : nivel += 1
                    Case ")"c : nivel -= 1
                    Case ","c
                        If nivel = 0 Then
                            lista.Add(texto.Substring(inicio, i - inicio))
                            inicio = i + 1
                        End If
                End Select
            Next
            lista.Add(texto.Substring(inicio))
            Return lista
        End Function

        ''' <summary>LEFT(x, n) → substr(x, 1, n); CONVERT(char type, x[, style]) → CAST(x AS TEXT) or strftime (style 120).</summary>
        Private Function TrocaFuncoes(s As String, literais As List(Of String)) As String
            Dim chamada As New Regex("\b(convert|left)\s*\(", RegexOptions.IgnoreCase)
            Dim r As New StringBuilder()
            Dim i = 0
            Do
                Dim m = chamada.Match(s, i)
                If Not m.Success Then Exit Do
                Dim abreEm = m.Index + m.Length - 1
                Dim fechaEm = FechoDe(s, abreEm)
                If fechaEm < 0 Then Exit Do
                Dim args = Argumentos(s.Substring(abreEm + 1, fechaEm - abreEm - 1)).Select(Function(a) TrocaFuncoes(a, literais)).ToList()
                Dim novo As String = Nothing
                If m.Groups(1).Value.Equals("left", StringComparison.OrdinalIgnoreCase) Then
                    If args.Count = 2 Then novo = "substr(" & args(0).Trim() & ", 1, " & args(1).Trim() & ")"
                ElseIf args.Count >= 2 AndAlso Regex.IsMatch(args(0).Trim(), "^n?(var)?char\s*(\(\s*(\d+|max)\s*\))?$", RegexOptions.IgnoreCase) Then
                    Dim estilo = If(args.Count >= 3, args(2).Trim(), "")
                    If estilo = "120" OrElse estilo = "20" Then
                        novo = "strftime(" & Guarda(literais, "'%Y-%m-%d %H:%M:%S'") & ", " & args(1).Trim() & ")"
                    Else
                        novo = "CAST(" & args(1).Trim() & " AS TEXT)"
                    End If
                End If
                r.Append(s, i, m.Index - i)
                r.Append(If(novo, s.Substring(m.Index, abreEm + 1 - m.Index) & String.Join(",", args) & ")"))
                i = fechaEm + 1
            Loop
            r.Append(s, i, s.Length - i)
            Return r.ToString()
        End Function

        ''' <summary>"x COLLATE Xxx_CI_AI like y" → "ci_ai(x) like ci_ai(y)" (also =, &lt;&gt;, not like).</summary>
        Private Function CollateCiAi(s As String) As String
            Dim collate As New Regex("\s*\bcollate\s+\w+_CI_AI\b", RegexOptions.IgnoreCase)
            Dim operador As New Regex("\G\s*(not\s+like|like|=|<>|!=)\s*(" & Abre & "\d+" & Fecha & "|[\w.]+)", RegexOptions.IgnoreCase)
            Dim inicioBusca = 0
            Do
                Dim m = collate.Match(s, inicioBusca)
                If Not m.Success Then Return s
                ' the left operand: a call (name + balanced parentheses), a name or a literal, just before COLLATE
                Dim fim = m.Index - 1
                Dim ini = fim
                If fim >= 0 AndAlso s(fim) = ")"c Then
                    Dim nivel = 0
                    For ini = fim To 0 Step -1
                        If s(ini) = ")"c Then nivel += 1
                        If s(ini) = "("c Then nivel -= 1
                        If nivel = 0 Then Exit For
                    Next
                    ini -= 1
                End If
                While ini >= 0 AndAlso (Char.IsLetterOrDigit(s(ini)) OrElse s(ini) = "_"c OrElse s(ini) = "."c OrElse s(ini) = Abre OrElse s(ini) = Fecha)
                    ini -= 1
                End While
                ini += 1
                Dim esquerdo = s.Substring(ini, fim + 1 - ini)
                Dim depois = m.Index + m.Length
                Dim op = operador.Match(s, depois)
                Dim novo As String
                If op.Success Then
                    novo = "ci_ai(" & esquerdo & ") " & op.Groups(1).Value & " ci_ai(" & op.Groups(2).Value & ")"
                    depois = op.Index + op.Length
                Else
                    novo = "ci_ai(" & esquerdo & ")"
                End If
                s = s.Substring(0, ini) & novo & s.Substring(depois)
                inicioBusca = ini + novo.Length
            Loop
        End Function

        ''' <summary>"substring(...) = 1110" → "substring(...) = '1110'": SQL Server compares as text, SQLite would compare text with a number.</summary>
        Private Function SubstringComNumero(s As String) As String
            Dim chamada As New Regex("\b(substring|substr)\s*\(", RegexOptions.IgnoreCase)
            Dim comparacao As New Regex("\G(\s*(?:=|<>|!=|<=|>=|<|>)\s*)(-?\d+)(?![\w.])")
            Dim i = 0
            Do
                Dim m = chamada.Match(s, i)
                If Not m.Success Then Return s
                Dim fechaEm = FechoDe(s, m.Index + m.Length - 1)
                If fechaEm < 0 Then Return s
                Dim c = comparacao.Match(s, fechaEm + 1)
                If c.Success Then
                    s = s.Substring(0, c.Index) & c.Groups(1).Value & "'" & c.Groups(2).Value & "'" & s.Substring(c.Index + c.Length)
                End If
                i = m.Index + m.Length
            Loop
        End Function

        Private ReadOnly PalavrasReservadas As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "and", "or", "not", "null", "is", "in", "on", "like", "left", "right", "inner", "outer", "full", "cross", "join",
            "between", "case", "when", "then", "else", "end", "collate", "as"}

        Private Class TabelaNoFrom
            Public Esquema As String
            Public Nome As String
            Public Apelido As String
            Public Colunas As HashSet(Of String)
        End Class

        ''' <summary>
        ''' SQL Server resolves a bare name in a JOIN's ON against the tables joined so far; SQLite against the whole FROM,
        ''' where it may be ambiguous. Such a name, held by exactly one of the tables joined so far, gets that table's
        ''' alias (or name).
        ''' </summary>
        Private Function QualificaOn(s As String, cn As SqliteConnection) As String
            If Not Regex.IsMatch(s, "\bjoin\b", RegexOptions.IgnoreCase) Then Return s
            Dim mFrom = Regex.Match(s, "\bfrom\b", RegexOptions.IgnoreCase)
            If Not mFrom.Success Then Return s
            Dim mFim = Regex.Match(s, "\b(where|order\s+by|group\s+by|having|union)\b", RegexOptions.IgnoreCase)
            Do While mFim.Success AndAlso mFim.Index < mFrom.Index
                mFim = mFim.NextMatch()
            Loop
            Dim fimRegiao = If(mFim.Success, mFim.Index, s.Length)

            Dim refTabela As New Regex("\b(?:from|join)\s+(?:(\w+)\.)?(\w+)(?:\s+(?:as\s+)?(?!(?:on|join|left|right|inner|outer|full|cross|where|order|group)\b)(\w+))?", RegexOptions.IgnoreCase)
            Dim refs = refTabela.Matches(s.Substring(0, fimRegiao), mFrom.Index).Cast(Of Match)().ToList()
            If refs.Count < 2 Then Return s
            Dim tabelas = refs.Select(Function(r) New TabelaNoFrom With {
                .Esquema = r.Groups(1).Value, .Nome = r.Groups(2).Value, .Apelido = r.Groups(3).Value,
                .Colunas = ColunasDe(cn, r.Groups(1).Value, r.Groups(2).Value)}).ToList()

            Dim nome As New Regex("(?<![\w.@" & Abre & "])([A-Za-z_]\w*)(?![\w.]|\s*\()")
            Dim trocas As New List(Of Tuple(Of Integer, Integer, String))
            For k = 1 To refs.Count - 1
                Dim inicioSeg = refs(k).Index + refs(k).Length
                Dim fimSeg = If(k + 1 < refs.Count, refs(k + 1).Index, fimRegiao)
                Dim mOn = Regex.Match(s.Substring(inicioSeg, fimSeg - inicioSeg), "\bon\b", RegexOptions.IgnoreCase)
                If Not mOn.Success Then Continue For
                Dim inicioOn = inicioSeg + mOn.Index + mOn.Length
                For Each n As Match In nome.Matches(s.Substring(0, fimSeg), inicioOn)
                    Dim coluna = n.Groups(1).Value
                    If PalavrasReservadas.Contains(coluna) Then Continue For
                    Dim donos = tabelas.Where(Function(t) t.Colunas.Contains(coluna)).Count()
                    If donos < 2 Then Continue For
                    Dim noEscopo = tabelas.Take(k + 1).Where(Function(t) t.Colunas.Contains(coluna)).ToList()
                    If noEscopo.Count <> 1 Then Continue For
                    Dim t1 = noEscopo(0)
                    Dim prefixo = If(t1.Apelido <> "", t1.Apelido, If(t1.Esquema <> "", t1.Esquema & ".", "") & t1.Nome)
                    trocas.Add(Tuple.Create(n.Index, n.Length, prefixo & "." & coluna))
                Next
            Next
            For Each t In trocas.OrderByDescending(Function(x) x.Item1)
                s = s.Substring(0, t.Item1) & t.Item3 & s.Substring(t.Item1 + t.Item2)
            Next
            Return s
        End Function

        Private Function ColunasDe(cn As SqliteConnection, esquema As String, tabela As String) As HashSet(Of String)
            Dim colunas As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim prefixo = If(esquema <> "", """" & esquema.Replace("""", """""") & """.", "")
            Using cmd As New SqliteCommand("PRAGMA " & prefixo & "table_info(""" & tabela.Replace("""", """""") & """)", cn)
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        colunas.Add(Convert.ToString(r("name"), CultureInfo.InvariantCulture))
                    End While
                End Using
            End Using
            Return colunas
        End Function

#End Region

    End Module

End Namespace
