Imports SubSonic

' Table classes of the DALENSINOBASICO provider. Ensino básico e secundário: classes, enrolments, courses, evaluations, subjects.
' Columns holds the column names, Schema the table, XColumn a column for joins.
Namespace InovarDal.DALENSINOBASICO

    ''' <summary>
    ''' Shared by every table class below: Provider is the provider name each Schema is built with,
    ''' and Select starts a query.
    ''' </summary>
    Public Class DB
        ''' <summary>
        ''' Friend keeps it inside this assembly; since every Schema here passes it, all these
        ''' tables go through one provider.
        ''' </summary>
        Friend Const Provider As String = "Basico"

        ''' <summary>
        ''' Returns a new SubSonic query over the given column names, best taken from the Columns
        ''' constants; called with none, columns is an empty array.
        ''' </summary>
        Public Shared Function [Select](ParamArray columns As String()) As SqlQuery
            Return New SqlQuery(columns)
        End Function
    End Class

    ''' <summary>
    ''' Each name repeats the literal given to the matching class's Schema, so renaming a table
    ''' means changing both; three of the eight table classes are listed.
    ''' </summary>
    Public Class Tables
        Public Const Turma As String = "M_Turma"
        Public Const Matricula As String = "M_Matricula"
        Public Const AvaliacaoMatriculaTurma As String = "M_AvaliacaoMatriculaTurma"
    End Class

    ''' <summary>
    ''' Every name in Columns has a typed property here, each reading and writing the record's value
    ''' through that same constant.
    ''' </summary>
    Public Class Matricula
        Inherits ActiveRecord(Of Matricula)

        ''' <summary>
        ''' Each constant's value equals its own name and is used in Schema, in GetColumn and in the
        ''' property accessors, so one edit here keeps all three in step.
        ''' </summary>
        Public Class Columns
            Public Const Pk_Matricula As String = "Pk_Matricula"
            Public Const Fk_Aluno As String = "Fk_Aluno"
            Public Const Fk_Turma As String = "Fk_Turma"
            Public Const Fk_Nivel As String = "Fk_Nivel"
            Public Const Fk_SituacaoDaMatricula As String = "Fk_SituacaoDaMatricula"
            Public Const Fk_EncarregadoEducacao As String = "Fk_EncarregadoEducacao"
            Public Const Cei As String = "Cei"
            Public Const ReduzTurma As String = "ReduzTurma"
            Public Const TransitaExtenso As String = "TransitaExtenso"
            Public Const EscalaoAbonoFamilia As String = "EscalaoAbonoFamilia"
            Public Const EscalaoAse As String = "EscalaoAse"
            Public Const DataMatricula As String = "DataMatricula"
        End Class

        ''' <summary>
        ''' Shared initializers run in declaration order, so Schema exists before the two column
        ''' properties below call Schema.GetColumn; moving them above it would have them call it on
        ''' Nothing and fail while the class is first set up.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("M_Matricula", DB.Provider, Columns.Pk_Matricula, Columns.Fk_Aluno, Columns.Fk_Turma, Columns.Fk_Nivel, Columns.Fk_SituacaoDaMatricula, Columns.Fk_EncarregadoEducacao, Columns.Cei, Columns.ReduzTurma, Columns.TransitaExtenso, Columns.EscalaoAbonoFamilia, Columns.EscalaoAse, Columns.DataMatricula)
        Public Shared ReadOnly Property Pk_MatriculaColumn As TableSchema.TableColumn = Schema.GetColumn(Columns.Pk_Matricula)
        ''' <summary>
        ''' Fk_TurmaColumn pairs by name with Turma.Pk_TurmaColumn, the column a join between the
        ''' two would use.
        ''' </summary>
        Public Shared ReadOnly Property Fk_TurmaColumn As TableSchema.TableColumn = Schema.GetColumn(Columns.Fk_Turma)

        ''' <summary>
        ''' For a record built empty and then filled through the properties.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' The key is handed unchanged to the ActiveRecord constructor.
        ''' </summary>
        Public Sub New(key As Object)
            MyBase.New(key)
        End Sub

        ''' <summary>
        ''' The type argument of GetColumnValue fixes the type the stored value is read as; the same
        ''' holds for every property below.
        ''' </summary>
        Public Property Pk_Matricula As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Matricula)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Matricula, value)
            End Set
        End Property

        Public Property Fk_Aluno As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Aluno)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Aluno, value)
            End Set
        End Property

        Public Property Fk_Turma As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Turma)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Turma, value)
            End Set
        End Property

        Public Property Fk_Nivel As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Nivel)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Nivel, value)
            End Set
        End Property

        Public Property Fk_SituacaoDaMatricula As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_SituacaoDaMatricula)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_SituacaoDaMatricula, value)
            End Set
        End Property

        Public Property Fk_EncarregadoEducacao As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_EncarregadoEducacao)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_EncarregadoEducacao, value)
            End Set
        End Property

        ''' <summary>
        ''' Read as Boolean, unlike the Integer keys around it.
        ''' </summary>
        Public Property Cei As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.Cei)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.Cei, value)
            End Set
        End Property

        Public Property ReduzTurma As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.ReduzTurma)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.ReduzTurma, value)
            End Set
        End Property

        Public Property TransitaExtenso As String
            Get
                Return GetColumnValue(Of String)(Columns.TransitaExtenso)
            End Get
            Set(value As String)
                SetColumnValue(Columns.TransitaExtenso, value)
            End Set
        End Property

        Public Property EscalaoAbonoFamilia As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.EscalaoAbonoFamilia)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.EscalaoAbonoFamilia, value)
            End Set
        End Property

        ''' <summary>
        ''' EscalaoAse is read as String while EscalaoAbonoFamilia above is Integer, so the two
        ''' cannot be compared without a conversion.
        ''' </summary>
        Public Property EscalaoAse As String
            Get
                Return GetColumnValue(Of String)(Columns.EscalaoAse)
            End Get
            Set(value As String)
                SetColumnValue(Columns.EscalaoAse, value)
            End Set
        End Property

        ''' <summary>
        ''' DataMatricula is read as Date through the same accessor pattern.
        ''' </summary>
        Public Property DataMatricula As Date
            Get
                Return GetColumnValue(Of Date)(Columns.DataMatricula)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.DataMatricula, value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Columns names five columns, but the class gives only the Schema and two join columns; with
    ''' no constructor declared, VB supplies just the parameterless one.
    ''' </summary>
    Public Class Turma
        Inherits ActiveRecord(Of Turma)

        Public Class Columns
            Public Const Pk_Turma As String = "Pk_Turma"
            Public Const Fk_Escola As String = "Fk_Escola"
            Public Const AnoLectivo As String = "AnoLectivo"
            Public Const Fk_Ano As String = "Fk_Ano"
            Public Const Designacao As String = "Designacao"
        End Class

        ''' <summary>
        ''' Same declaration-order rule as in Matricula: Schema must stay above the GetColumn
        ''' lookups.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("M_Turma", DB.Provider, Columns.Pk_Turma, Columns.Fk_Escola, Columns.AnoLectivo, Columns.Fk_Ano, Columns.Designacao)
        Public Shared ReadOnly Property Pk_TurmaColumn As TableSchema.TableColumn = Schema.GetColumn(Columns.Pk_Turma)
        ''' <summary>
        ''' Fk_EscolaColumn lets a query filter or join on Fk_Escola.
        ''' </summary>
        Public Shared ReadOnly Property Fk_EscolaColumn As TableSchema.TableColumn = Schema.GetColumn(Columns.Fk_Escola)
    End Class

    ''' <summary>
    ''' Its table name starts with C_ where Matricula's and Turma's start with M_; the literal, not
    ''' the class name, is what Schema uses.
    ''' </summary>
    Public Class Curso
        Inherits ActiveRecord(Of Curso)

        Public Class Columns
            Public Const Pk_Curso As String = "Pk_Curso"
            Public Const Codigo_Interno As String = "Codigo_Interno"
        End Class

        Public Shared ReadOnly Property Schema As New TableSchema.Table("C_Curso", DB.Provider, Columns.Pk_Curso, Columns.Codigo_Interno)
        Public Shared ReadOnly Property Pk_CursoColumn As TableSchema.TableColumn = Schema.GetColumn(Columns.Pk_Curso)

        Public Sub New()
        End Sub

        Public Sub New(key As Object)
            MyBase.New(key)
        End Sub

        Public Property Pk_Curso As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Curso)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Curso, value)
            End Set
        End Property

        Public Property Codigo_Interno As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Codigo_Interno)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Codigo_Interno, value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Fk_Turma matches Turma.Pk_TurmaColumn by name and Fk_MatrizCurricular matches
    ''' MatrizCurricular.Pk_MatrizCurricularColumn; Pk_OfertaCurricular is in the Schema but has no
    ''' column property.
    ''' </summary>
    Public Class OfertaCurricular
        Inherits ActiveRecord(Of OfertaCurricular)

        Public Class Columns
            Public Const Pk_OfertaCurricular As String = "Pk_OfertaCurricular"
            Public Const Fk_Turma As String = "Fk_Turma"
            Public Const Fk_MatrizCurricular As String = "Fk_MatrizCurricular"
        End Class

        Public Shared ReadOnly Property Schema As New TableSchema.Table("M_OfertaCurricular", DB.Provider, Columns.Pk_OfertaCurricular, Columns.Fk_Turma, Columns.Fk_MatrizCurricular)
        Public Shared ReadOnly Property Fk_TurmaColumn As TableSchema.TableColumn = Schema.GetColumn(Columns.Fk_Turma)
        Public Shared ReadOnly Property Fk_MatrizCurricularColumn As TableSchema.TableColumn = Schema.GetColumn(Columns.Fk_MatrizCurricular)
    End Class

    ''' <summary>
    ''' Its two exposed columns continue the chain from OfertaCurricular: Pk_MatrizCurricular on one
    ''' side, Fk_Curso toward Curso.Pk_CursoColumn.
    ''' </summary>
    Public Class MatrizCurricular
        Inherits ActiveRecord(Of MatrizCurricular)

        Public Class Columns
            Public Const Pk_MatrizCurricular As String = "Pk_MatrizCurricular"
            Public Const Fk_Curso As String = "Fk_Curso"
        End Class

        Public Shared ReadOnly Property Schema As New TableSchema.Table("C_MatrizCurricular", DB.Provider, Columns.Pk_MatrizCurricular, Columns.Fk_Curso)
        Public Shared ReadOnly Property Pk_MatrizCurricularColumn As TableSchema.TableColumn = Schema.GetColumn(Columns.Pk_MatrizCurricular)
        ''' <summary>
        ''' With it, the exposed columns form one path by matching names: Turma, OfertaCurricular,
        ''' MatrizCurricular, Curso.
        ''' </summary>
        Public Shared ReadOnly Property Fk_CursoColumn As TableSchema.TableColumn = Schema.GetColumn(Columns.Fk_Curso)
    End Class

    ''' <summary>
    ''' Only Id_CursoColumn is exposed; unlike the Fk_ columns its name matches no Pk_ column here,
    ''' so which key it is joined to is the caller's choice.
    ''' </summary>
    Public Class RenovacaoMatricula10ano
        Inherits ActiveRecord(Of RenovacaoMatricula10ano)

        Public Class Columns
            Public Const Pk_RenovacaoMatricula10ano As String = "Pk_RenovacaoMatricula10ano"
            Public Const Fk_Matricula As String = "Fk_Matricula"
            Public Const Id_Curso As String = "Id_Curso"
        End Class

        Public Shared ReadOnly Property Schema As New TableSchema.Table("M_RenovacaoMatricula10ano", DB.Provider, Columns.Pk_RenovacaoMatricula10ano, Columns.Fk_Matricula, Columns.Id_Curso)
        Public Shared ReadOnly Property Id_CursoColumn As TableSchema.TableColumn = Schema.GetColumn(Columns.Id_Curso)
    End Class

    ''' <summary>
    ''' Fk_TurmaColumn and Fk_MatriculaColumn are exposed; Fk_AvaliacaoMatricula is in the Schema
    ''' only.
    ''' </summary>
    Public Class AvaliacaoMatriculaTurma
        Inherits ActiveRecord(Of AvaliacaoMatriculaTurma)

        Public Class Columns
            Public Const Pk_AvaliacaoMatriculaTurma As String = "Pk_AvaliacaoMatriculaTurma"
            Public Const Fk_Turma As String = "Fk_Turma"
            Public Const Fk_Matricula As String = "Fk_Matricula"
            Public Const Fk_AvaliacaoMatricula As String = "Fk_AvaliacaoMatricula"
        End Class

        ''' <summary>
        ''' The literal matches Tables.AvaliacaoMatriculaTurma; change both together.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("M_AvaliacaoMatriculaTurma", DB.Provider, Columns.Pk_AvaliacaoMatriculaTurma, Columns.Fk_Turma, Columns.Fk_Matricula, Columns.Fk_AvaliacaoMatricula)
        Public Shared ReadOnly Property Fk_TurmaColumn As TableSchema.TableColumn = Schema.GetColumn(Columns.Fk_Turma)
        Public Shared ReadOnly Property Fk_MatriculaColumn As TableSchema.TableColumn = Schema.GetColumn(Columns.Fk_Matricula)
    End Class

    ''' <summary>
    ''' With no constructor declared, VB supplies only the parameterless one, so unlike Matricula
    ''' and Curso there is no constructor taking a key.
    ''' </summary>
    Public Class Disciplina
        Inherits ActiveRecord(Of Disciplina)

        Public Class Columns
            Public Const Pk_Disciplina As String = "Pk_Disciplina"
            Public Const NomeExtenso As String = "NomeExtenso"
        End Class

        ''' <summary>
        ''' No column property is declared here; a join column comes from Schema.GetColumn with a
        ''' Columns constant.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("C_Disciplina", DB.Provider, Columns.Pk_Disciplina, Columns.NomeExtenso)

        Public Property Pk_Disciplina As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Disciplina)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Disciplina, value)
            End Set
        End Property

        Public Property NomeExtenso As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeExtenso)
            End Get
            Set(value As String)
                SetColumnValue(Columns.NomeExtenso, value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A list of Disciplina records; the second type argument names this class itself.
    ''' </summary>
    Public Class DisciplinaCollection
        Inherits ActiveList(Of Disciplina, DisciplinaCollection)
    End Class
End Namespace
