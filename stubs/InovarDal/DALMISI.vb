' Stand-in for the maker's InovarDal library (DALMISI): the ministry's school register (schools, groups, municipalities, postal codes).
' Records of the SubSonic stand-in, with the columns the program uses; each names its table and database.
Imports InovarMais.Core.[Shared]
Imports SubSonic

Namespace InovarDal.DALMISI

    ''' <summary>The start of a query: DB.Select(columns).From(table)...</summary>
    Public NotInheritable Class DB
        Private Sub New()
        End Sub

        Public Shared Function [Select](ParamArray columns() As String) As SqlQuery
            Return New SqlQuery(columns)
        End Function
    End Class

    ''' <summary>A public school (Escolas_MISI); Agrup_Id is its group's code, 0 for a school outside any group (Agrup_IdHasValue False).</summary>
    Public Class Escolas_Misi
        Inherits RecordBase(Of Escolas_Misi)

        Public Shared ReadOnly Property Schema As TableSchema.Table = New TableSchema.Table("Escolas_MISI", BdItem.Misi,
            "PK_EscolaMISI", GetType(Integer), "Cod_Escola", GetType(Integer), "Nome", GetType(String),
            "Agrup_ID", GetType(Integer), "Freguesia", GetType(String), "Sede", GetType(String))

        ''' <summary>The physical column names.</summary>
        Public NotInheritable Class Columns
            Public Const Cod_Escola As String = "Cod_Escola"
            Public Const Nome As String = "Nome"
            Public Const Agrup_Id As String = "Agrup_ID"
            Public Const Freguesia As String = "Freguesia"
            Public Const Sede As String = "Sede"
        End Class

        Public Sub New()
        End Sub

        ''' <summary>The first record whose column equals the value (IsNew when there is none).</summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Property Pk_EscolaMISI As Integer
            Get
                Return GetColumnValue(Of Integer)("PK_EscolaMISI")
            End Get
            Set(value As Integer)
                SetColumnValue("PK_EscolaMISI", value)
            End Set
        End Property

        Public Property Cod_Escola As Integer
            Get
                Return GetColumnValue(Of Integer)("Cod_Escola")
            End Get
            Set(value As Integer)
                SetColumnValue("Cod_Escola", value)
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

        Public Property Agrup_Id As Integer
            Get
                Return GetColumnValue(Of Integer?)("Agrup_ID").GetValueOrDefault()
            End Get
            Set(value As Integer)
                SetColumnValue("Agrup_ID", value)
            End Set
        End Property

        Public Property Freguesia As String
            Get
                Return GetColumnValue(Of String)("Freguesia")
            End Get
            Set(value As String)
                SetColumnValue("Freguesia", value)
            End Set
        End Property

        Public ReadOnly Property Agrup_IdHasValue As Boolean
            Get
                Return GetColumnValue(Of Integer?)("Agrup_ID").HasValue
            End Get
        End Property

        ''' <summary>The municipality's code: the first four digits of the parish code (0 without one).</summary>
        Public ReadOnly Property Cod_Municipio As Integer
            Get
                Dim f = If(Freguesia, "").Trim()
                Dim codigo As Integer
                If f.Length >= 4 AndAlso Integer.TryParse(f.Substring(0, 4), codigo) Then Return codigo
                Return 0
            End Get
        End Property

        ''' <summary>The group's code; for a school outside any group, its own code.</summary>
        Public ReadOnly Property Cod_Agrupamento As Integer
            Get
                Return If(Agrup_IdHasValue, Agrup_Id, Cod_Escola)
            End Get
        End Property

    End Class

    ''' <summary>A private school (EscolasPrivado_MISI); Codigo is 8 digits starting with the municipality code.</summary>
    Public Class EscolasPrivado_Misi
        Inherits RecordBase(Of EscolasPrivado_Misi)

        Public Shared ReadOnly Property Schema As TableSchema.Table = New TableSchema.Table("EscolasPrivado_MISI", BdItem.Misi,
            "PK_EscolaPrivadoMISI", GetType(Integer), "Codigo", GetType(String), "Designacao", GetType(String))

        ''' <summary>The physical column names.</summary>
        Public NotInheritable Class Columns
            Public Const Codigo As String = "Codigo"
            Public Const Designacao As String = "Designacao"
        End Class

        Public Sub New()
        End Sub

        ''' <summary>The first record whose column equals the value (IsNew when there is none).</summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Property Codigo As String
            Get
                Return GetColumnValue(Of String)("Codigo")
            End Get
            Set(value As String)
                SetColumnValue("Codigo", value)
            End Set
        End Property

        Public Property Designacao As String
            Get
                Return GetColumnValue(Of String)("Designacao")
            End Get
            Set(value As String)
                SetColumnValue("Designacao", value)
            End Set
        End Property

    End Class

    ''' <summary>A school group (Agrupamentos_MISI); Concelho is the municipality's code.</summary>
    Public Class Agrupamentos_Misi
        Inherits RecordBase(Of Agrupamentos_Misi)

        Public Shared ReadOnly Property Schema As TableSchema.Table = New TableSchema.Table("Agrupamentos_MISI", BdItem.Misi,
            "PK_AgrupamentoMISI", GetType(Integer), "Cod_Agrupamento", GetType(Integer),
            "Nome_Agrupamento", GetType(String), "Concelho", GetType(String))

        ''' <summary>The physical column names.</summary>
        Public NotInheritable Class Columns
            Public Const Cod_Agrupamento As String = "Cod_Agrupamento"
            Public Const Nome_Agrupamento As String = "Nome_Agrupamento"
            Public Const Concelho As String = "Concelho"
        End Class

        Public Sub New()
        End Sub

        ''' <summary>The first record whose column equals the value (IsNew when there is none).</summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Property Pk_AgrupamentoMISI As Integer
            Get
                Return GetColumnValue(Of Integer)("PK_AgrupamentoMISI")
            End Get
            Set(value As Integer)
                SetColumnValue("PK_AgrupamentoMISI", value)
            End Set
        End Property

        Public Property Cod_Agrupamento As Integer
            Get
                Return GetColumnValue(Of Integer)("Cod_Agrupamento")
            End Get
            Set(value As Integer)
                SetColumnValue("Cod_Agrupamento", value)
            End Set
        End Property

        Public Property Nome_Agrupamento As String
            Get
                Return GetColumnValue(Of String)("Nome_Agrupamento")
            End Get
            Set(value As String)
                SetColumnValue("Nome_Agrupamento", value)
            End Set
        End Property

        Public Property Concelho As String
            Get
                Return GetColumnValue(Of String)("Concelho")
            End Get
            Set(value As String)
                SetColumnValue("Concelho", value)
            End Set
        End Property

    End Class

    ''' <summary>A municipality (Concelhos_MISI): CodConc its 4-character code, Concelho its name, IDWinga its code as a number.</summary>
    Public Class Concelhos_Misi
        Inherits RecordBase(Of Concelhos_Misi)

        Public Shared ReadOnly Property Schema As TableSchema.Table = New TableSchema.Table("Concelhos_MISI", BdItem.Misi,
            "PK_ConcelhoMISI", GetType(Integer), "CodConc", GetType(String), "Concelho", GetType(String),
            "IDWinga", GetType(Integer))

        ''' <summary>The physical column names.</summary>
        Public NotInheritable Class Columns
            Public Const CodConc As String = "CodConc"
            Public Const Concelho As String = "Concelho"
            Public Const IDWinga As String = "IDWinga"
        End Class

        Public Sub New()
        End Sub

        ''' <summary>The first record whose column equals the value (IsNew when there is none).</summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Property Concelho As String
            Get
                Return GetColumnValue(Of String)("Concelho")
            End Get
            Set(value As String)
                SetColumnValue("Concelho", value)
            End Set
        End Property

    End Class

    ''' <summary>A postal code (T_Codigos_Postais): Codigo the 4 digits, CP3 the 3 digits.</summary>
    Public Class T_Codigos_Postai
        Inherits RecordBase(Of T_Codigos_Postai)

        Public Shared ReadOnly Property Schema As TableSchema.Table = New TableSchema.Table("T_Codigos_Postais", BdItem.Misi,
            "PK_CodigoPostal", GetType(Integer), "Codigo", GetType(String), "CP3", GetType(String),
            "Localidade", GetType(String))

        Public Sub New()
        End Sub

        ''' <summary>The record whose primary key is keyID (IsNew when there is none).</summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        Public Property Codigo As String
            Get
                Return GetColumnValue(Of String)("Codigo")
            End Get
            Set(value As String)
                SetColumnValue("Codigo", value)
            End Set
        End Property

        Public Property CP3 As String
            Get
                Return GetColumnValue(Of String)("CP3")
            End Get
            Set(value As String)
                SetColumnValue("CP3", value)
            End Set
        End Property

        Public Property Localidade As String
            Get
                Return GetColumnValue(Of String)("Localidade")
            End Get
            Set(value As String)
                SetColumnValue("Localidade", value)
            End Set
        End Property

    End Class

    Public Class Escolas_MisiCollection
        Inherits ActiveList(Of Escolas_Misi, Escolas_MisiCollection)
    End Class

    Public Class EscolasPrivado_MisiCollection
        Inherits ActiveList(Of EscolasPrivado_Misi, EscolasPrivado_MisiCollection)
    End Class

    Public Class Agrupamentos_MisiCollection
        Inherits ActiveList(Of Agrupamentos_Misi, Agrupamentos_MisiCollection)
    End Class

End Namespace
