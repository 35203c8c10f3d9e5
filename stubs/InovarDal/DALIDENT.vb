' Stand-in for the maker's InovarDal library (DALIDENT): the identification database's tables (pupils, guardians, the group's schools).
' Records of the SubSonic stand-in, with the columns the program uses; each names its table and database.
Imports InovarMais.Core.[Shared]
Imports SubSonic

Namespace InovarDal.DALIDENT

    ''' <summary>The start of a query: DB.Select(columns).From(table)...</summary>
    Public NotInheritable Class DB
        Private Sub New()
        End Sub

        Public Shared Function [Select](ParamArray columns() As String) As SqlQuery
            Return New SqlQuery(columns)
        End Function
    End Class

    ''' <summary>A pupil (I_IdentAluno).</summary>
    Public Class IdentAluno
        Inherits RecordBase(Of IdentAluno)

        Public Shared ReadOnly Property Schema As TableSchema.Table = New TableSchema.Table("I_IdentAluno", BdItem.Ident,
            "PK_IdentAluno", GetType(Integer), "NumeroProcesso", GetType(Integer), "Nome", GetType(String),
            "Residencia", GetType(String), "Id_Codigo_Postal", GetType(Integer), "Nascimento", GetType(Date),
            "Id_TipoDocIdent", GetType(Integer), "OutroDocIdent", GetType(String), "NFiscal", GetType(Integer))

        ''' <summary>The physical column names.</summary>
        Public NotInheritable Class Columns
            Public Const Pk_IdentAluno As String = "PK_IdentAluno"
            Public Const NumeroProcesso As String = "NumeroProcesso"
            Public Const Nome As String = "Nome"
            Public Const Residencia As String = "Residencia"
            Public Const Id_Codigo_Postal As String = "Id_Codigo_Postal"
            Public Const Nascimento As String = "Nascimento"
            Public Const Id_TipoDocIdent As String = "Id_TipoDocIdent"
            Public Const OutroDocIdent As String = "OutroDocIdent"
            Public Const NFiscal As String = "NFiscal"
        End Class

        Public Sub New()
        End Sub

        ''' <summary>The first record whose column equals the value (IsNew when there is none).</summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Property Pk_IdentAluno As Integer
            Get
                Return GetColumnValue(Of Integer)("PK_IdentAluno")
            End Get
            Set(value As Integer)
                SetColumnValue("PK_IdentAluno", value)
            End Set
        End Property

        Public Property NumeroProcesso As Integer
            Get
                Return GetColumnValue(Of Integer)("NumeroProcesso")
            End Get
            Set(value As Integer)
                SetColumnValue("NumeroProcesso", value)
            End Set
        End Property

        Public Property Nome As String
            Get
                Return GetColumnValue(Of String)("Nome")
            End Get
            Set(value As String)
                SetColumnValue("Nome", value)
            End Set
        End Property

        Public Property Residencia As String
            Get
                Return GetColumnValue(Of String)("Residencia")
            End Get
            Set(value As String)
                SetColumnValue("Residencia", value)
            End Set
        End Property

        Public Property Id_Codigo_Postal As Integer
            Get
                Return GetColumnValue(Of Integer)("Id_Codigo_Postal")
            End Get
            Set(value As Integer)
                SetColumnValue("Id_Codigo_Postal", value)
            End Set
        End Property

        Public Property Nascimento As Date
            Get
                Return GetColumnValue(Of Date)("Nascimento")
            End Get
            Set(value As Date)
                SetColumnValue("Nascimento", value)
            End Set
        End Property

        Public Property NFiscal As Integer
            Get
                Return GetColumnValue(Of Integer)("NFiscal")
            End Get
            Set(value As Integer)
                SetColumnValue("NFiscal", value)
            End Set
        End Property

    End Class

    ''' <summary>A guardian (D_EncarregadoEducacao).</summary>
    Public Class EncarregadoEducacao
        Inherits RecordBase(Of EncarregadoEducacao)

        Public Shared ReadOnly Property Schema As TableSchema.Table = New TableSchema.Table("D_EncarregadoEducacao", BdItem.Ident,
            "PK_EncarregadoEducacao", GetType(Integer), "Nome", GetType(String), "Residencia", GetType(String),
            "FK_CodigoPostal", GetType(Integer))

        ''' <summary>The physical column names.</summary>
        Public NotInheritable Class Columns
            Public Const Pk_EncarregadoEducacao As String = "PK_EncarregadoEducacao"
            Public Const Nome As String = "Nome"
            Public Const Residencia As String = "Residencia"
            Public Const Fk_CodigoPostal As String = "FK_CodigoPostal"
        End Class

        Public Sub New()
        End Sub

    End Class

    ''' <summary>A school of the group (D_EscolasAgrupamento); CodigoEscolaMISI is its code in Escolas_MISI, as text.</summary>
    Public Class EscolasAgrupamento
        Inherits RecordBase(Of EscolasAgrupamento)

        Public Shared ReadOnly Property Schema As TableSchema.Table = New TableSchema.Table("D_EscolasAgrupamento", BdItem.Ident,
            "PK_EscolaAgrupamento", GetType(Integer), "CodigoEscolaMISI", GetType(String),
            "NomeEscola", GetType(String), "Activa", GetType(Boolean))

        ''' <summary>The physical column names.</summary>
        Public NotInheritable Class Columns
            Public Const Pk_EscolaAgrupamento As String = "PK_EscolaAgrupamento"
            Public Const CodigoEscolaMISI As String = "CodigoEscolaMISI"
            Public Const Activa As String = "Activa"
        End Class

        Public Sub New()
        End Sub

        ''' <summary>The record whose primary key is keyID (IsNew when there is none).</summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        Public Property Pk_EscolaAgrupamento As Integer
            Get
                Return GetColumnValue(Of Integer)("PK_EscolaAgrupamento")
            End Get
            Set(value As Integer)
                SetColumnValue("PK_EscolaAgrupamento", value)
            End Set
        End Property

        Public Property CodigoEscolaMISI As String
            Get
                Return GetColumnValue(Of String)("CodigoEscolaMISI")
            End Get
            Set(value As String)
                SetColumnValue("CodigoEscolaMISI", value)
            End Set
        End Property

        Public Property NomeEscola As String
            Get
                Return GetColumnValue(Of String)("NomeEscola")
            End Get
            Set(value As String)
                SetColumnValue("NomeEscola", value)
            End Set
        End Property

    End Class

    Public Class EscolasAgrupamentoCollection
        Inherits ActiveList(Of EscolasAgrupamento, EscolasAgrupamentoCollection)
    End Class

End Namespace
