' Stand-in for the maker's InovarDal library (DALENSINOBASICO): the enrolment database's tables (classes, enrolments, courses, assessments, subjects).
' Records of the SubSonic stand-in, with the columns the program uses; each names its table and database.
Imports InovarMais.Core.[Shared]
Imports SubSonic

Namespace InovarDal.DALENSINOBASICO

    ''' <summary>The start of a query: DB.Select(columns).From(table)...</summary>
    Public NotInheritable Class DB
        Private Sub New()
        End Sub

        Public Shared Function [Select](ParamArray columns() As String) As SqlQuery
            Return New SqlQuery(columns)
        End Function
    End Class

    ''' <summary>Physical names of the tables the program names in its own SQL.</summary>
    Public NotInheritable Class Tables
        Public Const IdentAluno As String = "I_IdentAluno"
        Public Const EscolasAgrupamento As String = "D_EscolasAgrupamento"
        Public Const Turma As String = "M_Turma"
        Public Const Matricula As String = "M_Matricula"
        Public Const AvaliacaoMatriculaTurma As String = "M_AvaliacaoMatriculaTurma"
    End Class

    ''' <summary>An enrolment (M_Matricula): a pupil in a class, at a curricular level, with its result.</summary>
    Public Class Matricula
        Inherits RecordBase(Of Matricula)

        Public Shared ReadOnly Property Schema As TableSchema.Table = New TableSchema.Table("M_Matricula", BdItem.Basico,
            "PK_Matricula", GetType(Integer), "FK_Aluno", GetType(Integer), "FK_Turma", GetType(Integer),
            "FK_Nivel", GetType(Integer), "CEI", GetType(Boolean), "ReduzTurma", GetType(Integer),
            "FK_EncarregadoEducacao", GetType(Integer), "TransitaExtenso", GetType(String),
            "FK_SituacaoDaMatricula", GetType(Integer), "EscalaoAbonoFamilia", GetType(Integer),
            "EscalaoAse", GetType(String), "DataMatricula", GetType(Date))

        ''' <summary>The physical column names.</summary>
        Public NotInheritable Class Columns
            Public Const Pk_Matricula As String = "PK_Matricula"
            Public Const Fk_Aluno As String = "FK_Aluno"
            Public Const Fk_Turma As String = "FK_Turma"
            Public Const Fk_Nivel As String = "FK_Nivel"
            Public Const Cei As String = "CEI"
            Public Const ReduzTurma As String = "ReduzTurma"
            Public Const Fk_EncarregadoEducacao As String = "FK_EncarregadoEducacao"
            Public Const TransitaExtenso As String = "TransitaExtenso"
            Public Const Fk_SituacaoDaMatricula As String = "FK_SituacaoDaMatricula"
            Public Const EscalaoAbonoFamilia As String = "EscalaoAbonoFamilia"
            Public Const EscalaoAse As String = "EscalaoAse"
            Public Const DataMatricula As String = "DataMatricula"
        End Class

        Public Shared ReadOnly Property Pk_MatriculaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("PK_Matricula")
            End Get
        End Property

        Public Shared ReadOnly Property Fk_TurmaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("FK_Turma")
            End Get
        End Property

        Public Sub New()
        End Sub

        ''' <summary>The record whose primary key is keyID (IsNew when there is none).</summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        Public Property Fk_EncarregadoEducacao As Integer
            Get
                Return GetColumnValue(Of Integer)("FK_EncarregadoEducacao")
            End Get
            Set(value As Integer)
                SetColumnValue("FK_EncarregadoEducacao", value)
            End Set
        End Property

    End Class

    ''' <summary>A class (M_Turma) of a school of the group in a school year.</summary>
    Public Class Turma
        Inherits RecordBase(Of Turma)

        Public Shared ReadOnly Property Schema As TableSchema.Table = New TableSchema.Table("M_Turma", BdItem.Basico,
            "PK_Turma", GetType(Integer), "FK_Escola", GetType(Integer), "AnoLectivo", GetType(Integer),
            "FK_Ano", GetType(Integer), "Designacao", GetType(String))

        ''' <summary>The physical column names.</summary>
        Public NotInheritable Class Columns
            Public Const Pk_Turma As String = "PK_Turma"
            Public Const Fk_Escola As String = "FK_Escola"
            Public Const AnoLectivo As String = "AnoLectivo"
            Public Const Fk_Ano As String = "FK_Ano"
            Public Const Designacao As String = "Designacao"
        End Class

        Public Shared ReadOnly Property Pk_TurmaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("PK_Turma")
            End Get
        End Property

        Public Shared ReadOnly Property Fk_EscolaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("FK_Escola")
            End Get
        End Property

        Public Sub New()
        End Sub

    End Class

    ''' <summary>An enrolment's assessment in a class (M_AvaliacaoMatriculaTurma).</summary>
    Public Class AvaliacaoMatriculaTurma
        Inherits RecordBase(Of AvaliacaoMatriculaTurma)

        Public Shared ReadOnly Property Schema As TableSchema.Table = New TableSchema.Table("M_AvaliacaoMatriculaTurma", BdItem.Basico,
            "PK_AvaliacaoMatriculaTurma", GetType(Integer), "FK_Matricula", GetType(Integer),
            "FK_Turma", GetType(Integer), "FK_AvaliacaoMatricula", GetType(Integer))

        ''' <summary>The physical column names.</summary>
        Public NotInheritable Class Columns
            Public Const Fk_Matricula As String = "FK_Matricula"
            Public Const Fk_AvaliacaoMatricula As String = "FK_AvaliacaoMatricula"
        End Class

        Public Shared ReadOnly Property Fk_MatriculaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("FK_Matricula")
            End Get
        End Property

        Public Shared ReadOnly Property Fk_TurmaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("FK_Turma")
            End Get
        End Property

        Public Sub New()
        End Sub

    End Class

    ''' <summary>A course (C_Curso); Codigo_Interno is the course's code.</summary>
    Public Class Curso
        Inherits RecordBase(Of Curso)

        Public Shared ReadOnly Property Schema As TableSchema.Table = New TableSchema.Table("C_Curso", BdItem.Basico,
            "PK_Curso", GetType(Integer), "Codigo_Interno", GetType(Integer))

        ''' <summary>The physical column names.</summary>
        Public NotInheritable Class Columns
            Public Const Codigo_Interno As String = "Codigo_Interno"
        End Class

        Public Shared ReadOnly Property Pk_CursoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("PK_Curso")
            End Get
        End Property

        Public Sub New()
        End Sub

        ''' <summary>The record whose primary key is keyID (IsNew when there is none).</summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        Public Property Codigo_Interno As Integer
            Get
                Return GetColumnValue(Of Integer)("Codigo_Interno")
            End Get
            Set(value As Integer)
                SetColumnValue("Codigo_Interno", value)
            End Set
        End Property

    End Class

    ''' <summary>The renewal of a 10th-year enrolment into a course (M_RenovacaoMatricula10ano).</summary>
    Public Class RenovacaoMatricula10ano
        Inherits RecordBase(Of RenovacaoMatricula10ano)

        Public Shared ReadOnly Property Schema As TableSchema.Table = New TableSchema.Table("M_RenovacaoMatricula10ano", BdItem.Basico,
            "PK_RenovacaoMatricula10ano", GetType(Integer), "FK_Matricula", GetType(Integer),
            "Id_Curso", GetType(Integer))

        ''' <summary>The physical column names.</summary>
        Public NotInheritable Class Columns
            Public Const Fk_Matricula As String = "FK_Matricula"
        End Class

        Public Shared ReadOnly Property Id_CursoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Id_Curso")
            End Get
        End Property

        Public Sub New()
        End Sub

    End Class

    ''' <summary>A class's curricular offer (M_OfertaCurricular).</summary>
    Public Class OfertaCurricular
        Inherits RecordBase(Of OfertaCurricular)

        Public Shared ReadOnly Property Schema As TableSchema.Table = New TableSchema.Table("M_OfertaCurricular", BdItem.Basico,
            "PK_OfertaCurricular", GetType(Integer), "FK_Turma", GetType(Integer),
            "FK_MatrizCurricular", GetType(Integer))

        Public Shared ReadOnly Property Fk_TurmaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("FK_Turma")
            End Get
        End Property

        Public Shared ReadOnly Property Fk_MatrizCurricularColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("FK_MatrizCurricular")
            End Get
        End Property

        Public Sub New()
        End Sub

    End Class

    ''' <summary>A curricular matrix of a course (C_MatrizCurricular).</summary>
    Public Class MatrizCurricular
        Inherits RecordBase(Of MatrizCurricular)

        Public Shared ReadOnly Property Schema As TableSchema.Table = New TableSchema.Table("C_MatrizCurricular", BdItem.Basico,
            "PK_MatrizCurricular", GetType(Integer), "FK_Curso", GetType(Integer))

        Public Shared ReadOnly Property Pk_MatrizCurricularColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("PK_MatrizCurricular")
            End Get
        End Property

        Public Shared ReadOnly Property Fk_CursoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("FK_Curso")
            End Get
        End Property

        Public Sub New()
        End Sub

    End Class

    ''' <summary>A subject (C_Disciplina).</summary>
    Public Class Disciplina
        Inherits RecordBase(Of Disciplina)

        Public Shared ReadOnly Property Schema As TableSchema.Table = New TableSchema.Table("C_Disciplina", BdItem.Basico,
            "PK_Disciplina", GetType(Integer), "NomeExtenso", GetType(String))

        ''' <summary>The physical column names.</summary>
        Public NotInheritable Class Columns
            Public Const Pk_Disciplina As String = "PK_Disciplina"
            Public Const NomeExtenso As String = "NomeExtenso"
        End Class

        Public Sub New()
        End Sub

        Public Property Pk_Disciplina As Integer
            Get
                Return GetColumnValue(Of Integer)("PK_Disciplina")
            End Get
            Set(value As Integer)
                SetColumnValue("PK_Disciplina", value)
            End Set
        End Property

        Public Property NomeExtenso As String
            Get
                Return GetColumnValue(Of String)("NomeExtenso")
            End Get
            Set(value As String)
                SetColumnValue("NomeExtenso", value)
            End Set
        End Property

    End Class

    Public Class DisciplinaCollection
        Inherits ActiveList(Of Disciplina, DisciplinaCollection)
    End Class

End Namespace
