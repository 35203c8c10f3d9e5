' Stand-in for the maker's EnsinoBasico report-button contract (IAmReportButton, ReportDataNeeded): what a
' report button tells the host listing it: its document, its names, the teaching levels it serves and which
' data it needs the host to load.
Namespace EnsinoBasico

    ''' <summary>Data a report may need the host to load before printing.</summary>
    Public Enum ReportDataNeeded
        Alunos
        Turmas
        EncarregadosDeEducacao
    End Enum

    Public Interface IAmReportButton
        ReadOnly Property PDF As Byte()
        ReadOnly Property NomeExtensoRelatorio As String
        ReadOnly Property NomeReduzidoRelatorio As String
        ReadOnly Property NiveisEnsino As Global.InovarServices.EnsinoBasico.NivelEnsino()
        ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean)
    End Interface

End Namespace
