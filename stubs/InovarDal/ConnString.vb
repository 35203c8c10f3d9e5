' Stand-in for the maker's InovarDal library: the connection strings of the school's databases, read from the
' <connectionStrings> of the program's config (src/App.config) by name.
Imports System.Configuration

Namespace InovarDal.SubSonicHelper.ConnString

    Public NotInheritable Class SubsonicProviderHelpers

        Private Sub New()
        End Sub

        Private Shared Function Ler(nome As String) As String
            Dim cs = ConfigurationManager.ConnectionStrings(nome)
            Return If(cs Is Nothing, "", cs.ConnectionString)
        End Function

        Public Shared ReadOnly Property Sase As String
            Get
                Return Ler("Sase")
            End Get
        End Property

        Public Shared ReadOnly Property Efa As String
            Get
                Return Ler("Efa")
            End Get
        End Property

        Public Shared ReadOnly Property Fmodulares As String
            Get
                Return Ler("Fmodulares")
            End Get
        End Property

        Public Shared ReadOnly Property Ident As String
            Get
                Return Ler("Ident")
            End Get
        End Property

        Public Shared ReadOnly Property Imagens As String
            Get
                Return Ler("Imagens")
            End Get
        End Property

        Public Shared ReadOnly Property Misi As String
            Get
                Return Ler("Misi")
            End Get
        End Property

        Public Shared ReadOnly Property Pessoal As String
            Get
                Return Ler("Pessoal")
            End Get
        End Property

        Public Shared ReadOnly Property Profissional As String
            Get
                Return Ler("Profissional")
            End Get
        End Property

        Public Shared ReadOnly Property Recorrente As String
            Get
                Return Ler("Recorrente")
            End Get
        End Property

        Public Shared ReadOnly Property Basico As String
            Get
                Return Ler("Basico")
            End Get
        End Property

    End Class

End Namespace
