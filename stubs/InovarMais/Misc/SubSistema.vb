' Stand-in for the maker's InovarMais.Core library: SubSistema, which tells whether the school has the
' vocational (Profissional) subsystem, i.e. whether its database can be reached.
Imports System.Configuration
Imports System.Data.Common
Imports System.IO

Namespace InovarMais.Core

    Public NotInheritable Class SubSistema

        Private Sub New()
        End Sub

        ''' <summary>
        ''' True when the program's config holds a non-empty connection string for the vocational database
        ''' (a connection string whose name contains "Profissional") and, when that string names a database
        ''' file, the file exists (|DataDirectory| is the AppDomain's "DataDirectory", else the folder "data"
        ''' beside the program). The argument is not used by this stand-in: every caller passes False.
        ''' </summary>
        Public Shared Function TemProfissional(naoUsado As Boolean) As Boolean
            For Each cs As ConnectionStringSettings In ConfigurationManager.ConnectionStrings
                If cs.Name Is Nothing OrElse cs.Name.IndexOf("Profissional", StringComparison.OrdinalIgnoreCase) < 0 Then Continue For
                If String.IsNullOrWhiteSpace(cs.ConnectionString) Then Continue For
                Dim ficheiro = FicheiroDe(cs.ConnectionString)
                If ficheiro Is Nothing OrElse File.Exists(ficheiro) Then Return True
            Next
            Return False
        End Function

        ''' <summary>The database file a connection string names (Data Source ending in a file name), or Nothing.</summary>
        Private Shared Function FicheiroDe(cnn As String) As String
            Dim b As New DbConnectionStringBuilder()
            Try
                b.ConnectionString = cnn
            Catch ex As ArgumentException
                Return Nothing
            End Try
            Dim fonte As Object = Nothing
            If Not b.TryGetValue("Data Source", fonte) OrElse fonte Is Nothing Then Return Nothing
            Dim caminho = fonte.ToString()
            If Path.GetExtension(caminho) = "" Then Return Nothing ' a server, not a file
            If caminho.StartsWith("|DataDirectory|", StringComparison.OrdinalIgnoreCase) Then
                Dim pasta = TryCast(AppDomain.CurrentDomain.GetData("DataDirectory"), String)
                If String.IsNullOrEmpty(pasta) Then pasta = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
                caminho = Path.Combine(pasta, caminho.Substring("|DataDirectory|".Length).TrimStart("\"c, "/"c))
            End If
            Return Path.GetFullPath(caminho)
        End Function

    End Class

End Namespace
