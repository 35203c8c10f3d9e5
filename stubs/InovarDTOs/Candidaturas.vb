' Stand-in for the maker's InovarDTOs library: the enum AnoEnsinoLetivo of InovarDTOs.Candidaturas.

Namespace InovarDTOs.Candidaturas

    ''' <summary>School-year codes as the program's curricular-year ids use them (14 = 10.º ano, the first secondary year).</summary>
    Public Enum AnoEnsinoLetivo
        Secundario = 14
    End Enum

End Namespace
