' Stand-in for the maker's InovarMais.Core library: SubSistema, which tells whether the school has the
' vocational (Profissional) subsystem, i.e. whether its database can be reached.
Imports System.IO

Namespace InovarMais.Core

    Public NotInheritable Class SubSistema

        Private Sub New()
        End Sub

        ''' <summary>
        ''' True when the vocational database has a connection string whose file exists. The argument is not used by
        ''' this stand-in: every caller passes False.
        ''' </summary>
        Public Shared Function TemProfissional(naoUsado As Boolean) As Boolean
            Dim ficheiro = SQL.FicheiroDe([Shared].BdItem.Profissional)
            Return ficheiro IsNot Nothing AndAlso File.Exists(ficheiro)
        End Function

    End Class

End Namespace
