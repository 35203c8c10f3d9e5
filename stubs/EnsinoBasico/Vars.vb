' Stand-in for the maker's EnsinoBasico library: Vars.Config, the settings it reads from the program's config.
Imports System.Configuration

Namespace EnsinoBasico.Vars

    Public NotInheritable Class Config

        Private Sub New()
        End Sub

        ''' <summary>The connection string named "Utilizadores" in the program's config ("" when there is none).</summary>
        Public Shared ReadOnly Property UtilizadoresCnnStr As String
            Get
                Dim cs = ConfigurationManager.ConnectionStrings("Utilizadores")
                Return If(cs Is Nothing, "", If(cs.ConnectionString, ""))
            End Get
        End Property

    End Class

End Namespace
