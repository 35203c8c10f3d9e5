Imports System.IO
Imports Mono.Data.Sqlite

''' <summary>
''' The ground every test stands on, built once per run: the school databases from stubs/db in a temporary folder
''' (the program's DataDirectory), the central server's replacement started in-process on a free port with its seed
''' store, and the school row pointed at it. Message boxes answer Yes and are recorded instead of shown.
''' </summary>
Public NotInheritable Class Ambiente
    Public Shared Property Pasta As String
    Public Shared Property Central As Global.Central.Servidor
    Public Shared Property Raiz As String

    ''' <summary>
    ''' Builds the ground on the first call; every call gives the central back its seed store, so each test starts
    ''' from the same applications whatever ran before it.
    ''' </summary>
    Public Shared Sub Garantir()
        If Central IsNot Nothing Then
            Central.Stop()
            File.Copy(Path.Combine(Raiz, "stubs/Central/seed.json"), Path.Combine(Pasta, "central.json"), True)
            Central.Start()
            Return
        End If
        Raiz = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(Raiz, "CentralMatriculas.slnx"))
            Raiz = Path.GetDirectoryName(Raiz.TrimEnd("/"c))
        End While
        Pasta = Path.Combine(Path.GetTempPath(), "cm-testes-" & Guid.NewGuid.ToString("N"))
        Using p = Process.Start(New ProcessStartInfo("bash", """" & Path.Combine(Raiz, "stubs/db/criar.sh") & """ """ & Pasta & """") With {.UseShellExecute = False})
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New InvalidOperationException("criar.sh failed")
        End Using
        Dim loja = Path.Combine(Pasta, "central.json")
        File.Copy(Path.Combine(Raiz, "stubs/Central/seed.json"), loja)
        Dim porta = Global.Central.Servidor.PortaLivre()
        Using cn As New SqliteConnection("Data Source=" & Path.Combine(Pasta, "ident.db"))
            cn.Open()
            Using cmd As New SqliteCommand("UPDATE D_Escola SET EndpointCentralMatriculas = @url", cn)
                cmd.Parameters.AddWithValue("@url", "http://127.0.0.1:" & porta)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        AppDomain.CurrentDomain.SetData("DataDirectory", Pasta)
        EnsinoBasico.MyMsg.Resposta = Function(m) True
        Central = New Global.Central.Servidor(porta, loja)
        Central.Start()
    End Sub

    ''' <summary>Pumps the message loop until the condition holds, for at most a few seconds.</summary>
    Public Shared Function Espera(condicao As Func(Of Boolean), Optional segundos As Integer = 10) As Boolean
        Dim fim = Now.AddSeconds(segundos)
        While Now < fim
            Application.DoEvents()
            If condicao() Then Return True
            Threading.Thread.Sleep(20)
        End While
        Return condicao()
    End Function

    ''' <summary>The open form of type T, once it shows.</summary>
    Public Shared Function Aberto(Of T As Form)() As T
        Dim f As T = Nothing
        Espera(Function()
                   f = Application.OpenForms.OfType(Of T)().LastOrDefault()
                   Return f IsNot Nothing
               End Function)
        Return f
    End Function

    ''' <summary>Starts Form1 as the program does and returns the MenuCM its Load shows.</summary>
    Public Shared Function AbreMenu() As MenuCM
        Garantir()
        FechaTudo()
        Dim principal As New Form1()
        principal.Show()
        Application.DoEvents()
        Return principal.Controls.OfType(Of MenuCM)().Single()
    End Function

    ''' <summary>Picks the curricular year in the menu's combo, as a user does.</summary>
    Public Shared Sub EscolheAno(menu As MenuCM, idAno As Integer)
        menu.cmbAno.SelectedValue = idAno
        Application.DoEvents()
    End Sub

    ''' <summary>Raises a protected On... of a control (a grid's CellClick, a panel's Click, a link's LinkClicked).</summary>
    Public Shared Sub Invoca(c As Object, metodo As String, e As EventArgs)
        Dim t = c.GetType()
        Dim m As Reflection.MethodInfo = Nothing
        While m Is Nothing
            m = t.GetMethod(metodo, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly)
            t = t.BaseType
        End While
        m.Invoke(c, {e})
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks (or double-clicks) a grid cell as the user does.</summary>
    Public Shared Sub Clica(grelha As DataGridView, coluna As Integer, linha As Integer, Optional duplo As Boolean = False)
        grelha.CurrentCell = grelha.Rows(linha).Cells(coluna)
        Invoca(grelha, If(duplo, "OnCellDoubleClick", "OnCellClick"), New DataGridViewCellEventArgs(coluna, linha))
    End Sub

    ''' <summary>Index of the first row whose cell in that column holds the text.</summary>
    Public Shared Function Linha(grelha As DataGridView, coluna As Integer, texto As String) As Integer
        Return grelha.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(coluna).Value) = texto).Index
    End Function

    ''' <summary>A control of a form by its designer name (for the forms whose fields are private).</summary>
    Public Shared Function Ctl(Of T As Control)(f As Control, nome As String) As T
        Return CType(f.Controls.Find(nome, True).First(), T)
    End Function

    ''' <summary>Where SendFile writes this file (the PastaFicheiros setting), with any earlier copy removed.</summary>
    Public Shared Function Ficheiro(nome As String) As String
        Dim caminho = Path.GetFullPath(Path.Combine(Configuration.ConfigurationManager.AppSettings("PastaFicheiros"), nome))
        If File.Exists(caminho) Then File.Delete(caminho)
        Return caminho
    End Function

    ''' <summary>Runs statements on one of the school databases (ident, misi, basico, profissional).</summary>
    Public Shared Sub Executa(base As String, comandos As String)
        Using cn As New SqliteConnection("Data Source=" & Path.Combine(Pasta, base & ".db"))
            cn.Open()
            Using cmd As New SqliteCommand(comandos, cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Shared Sub FechaTudo()
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>Changes the central's store (e.g. opens a window, adds an application); the next Garantir puts the seed back.</summary>
    Public Shared Sub AlteraCentral(altera As Action(Of Global.Central.Armazem))
        Dim loja = Path.Combine(Pasta, "central.json")
        Central.Stop()
        Dim a = Global.Central.Armazem.Carrega(loja)
        altera(a)
        a.Grava(loja)
        Central.Start()
    End Sub
End Class
