' Lists six named integer states numbered 0 to 5; an unset value defaults to Pendente (0).
Imports System
Imports SubSonic.Schema
Imports SubSonic.DataProviders
Imports SubSonic
Imports SubSonic.Utilities


Public Enum EstadoReclamacao As Integer
    Pendente = 0
    Aceite = 1
    NaoAceite = 2
    AceitePeloMunicipio = 3
    NaoAceitePeloMunicipio = 4
    Cancelada = 5
End Enum
