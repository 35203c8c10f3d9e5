' Plain data holder for a course record: a numeric id, two course names, an assigned code and a
' flag, each property reading and writing only its own backing field with no checks.
Imports InovarMais.Core.Web.UiExtensions 
Public Class CursosCentral

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property
    ''' <summary>
    ''' Integer backing field, so the id reads as 0 until it is set.
    ''' </summary>
    Dim _Id As Integer

    Public Property NomeCursoPortal() As String
        Get
            Return _NomeCursoPortal
        End Get
        Set(ByVal value As String)
            _NomeCursoPortal = value
        End Set
    End Property
    ''' <summary>
    ''' Stays Nothing until assigned, so callers must allow for a null name.
    ''' </summary>
    Dim _NomeCursoPortal As String

    Public Property NomeCursoAtribuido() As String
        Get
            Return _NomeCursoAtribuido
        End Get
        Set(ByVal value As String)
            _NomeCursoAtribuido = value
        End Set
    End Property
    Dim _NomeCursoAtribuido As String

    Public Property CodigoAtribuido() As Integer
        Get
            Return _CodigoAtribuido
        End Get
        Set(ByVal value As Integer)
            _CodigoAtribuido = value
        End Set
    End Property
    Dim _CodigoAtribuido As Integer

    Public Property CursoProfissional() As Boolean
        Get
            Return _CursoProfissional
        End Get
        Set(ByVal value As Boolean)
            _CursoProfissional = value
        End Set
    End Property
    ''' <summary>
    ''' Reads as False unless set.
    ''' </summary>
    Dim _CursoProfissional As Boolean

End Class
