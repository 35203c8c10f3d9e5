' Stand-in for the maker's InovarMais.Core library: the [Shared] module with the names of the school's databases
' (BdItem) and the kinds of file sent to the user (DownloadContentType).
Namespace InovarMais.Core

    Public Module [Shared]

        ''' <summary>
        ''' The school's databases. Only the first eleven get a connection string (SQL.SetConnectionString); the other
        ''' names are aliases, by value, of the database whose tables their queries read.
        ''' </summary>
        Public Enum BdItem
            Sase = 1
            Efa
            Fmodulares
            Ident
            Imagens
            Misi
            Pessoal
            Profissional
            Recorrente
            Basico
            Coordenada

            BDIdent = Ident
            MCI = Ident
            Agrupamento = Ident
            Servidor9 = Ident
            Servidor10 = Misi
            ENSINOBASICO = Basico
            BDEnsinoBasico = Basico
            ADesenvolvimento = Basico
            Servidor2 = Basico
            AreaAluno = Basico
        End Enum

        ''' <summary>The kind of a file sent to the user: it gives the download's MIME type.</summary>
        Public Enum DownloadContentType
            PDF = 1
            Excel = 2
            Zip = 3
        End Enum

    End Module

End Namespace
