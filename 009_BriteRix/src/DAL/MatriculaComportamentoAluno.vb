' Maps rows of the M_MatriculaComportamentoAluno table to objects through SubSonic's ActiveRecord
' base, so each instance holds one row's column values and can load and save itself. The first use
' of Schema, CreateQuery, any constructor or a typed column property builds the table description
' once, stores it as BaseSchema and registers it with the SubSonicProvider data service; every
' later access reuses that shared schema. Typed properties read and write values by the column
' names held in the Columns structure, turning database NULL into 0, False or 1 January 1900.
' Paired HasValue properties report and set the NULL state. The shared Insert and Update methods
' fill a fresh instance from plain arguments and save it under the current user's name.
Imports SubSonic
Imports System.Web
Imports System.Xml.Serialization

Namespace DAL
''' <summary>
''' ActiveRecord class which wraps the M_MatriculaComportamentoAluno table.
''' </summary>
<Serializable()> _
Public Class MatriculaComportamentoAluno
    Inherits ActiveRecord(Of MatriculaComportamentoAluno)
#Region "Default Settings"
    ''' <summary>
    ''' Creates an unsaved record. SetSQLProps runs first because SetDefaults needs the registered
    ''' columns to know what to fill. MarkNew then flags the object so that Save inserts a row
    ''' rather than updating one.
    ''' </summary>
    Public Sub New()
        SetSQLProps()
        InitSetDefaults()
        MarkNew()
    End Sub

    ''' <summary>
    ''' Skips InitSetDefaults. With True, ForceDefaults supplies the column defaults instead. With
    ''' False no default step runs at all, so the columns start unset. Either way the object is
    ''' marked new, as in the parameterless constructor.
    ''' </summary>
    Public Sub New(ByVal useDatabaseDefaults As Boolean)
        SetSQLProps()
        If useDatabaseDefaults Then
            ForceDefaults()
        End If
        MarkNew()
    End Sub

    ''' <summary>
    ''' Gives the constructors that apply ordinary defaults one shared call into the base class's
    ''' SetDefaults.
    ''' </summary>
    Private Sub InitSetDefaults()
        SetDefaults()
    End Sub

    ''' <summary>
    ''' Loads the row whose PK_MatriculaComportamentoAluno equals keyID. Defaults are set before the
    ''' load, so columns the load fills replace them. Unlike the parameterless constructors, MarkNew
    ''' is not called, because the object stands for a row read from the table.
    ''' </summary>
    Public Sub New(ByVal keyID As Object)
        SetSQLProps()
        InitSetDefaults()
        LoadByKey(keyID)
    End Sub

    ''' <summary>
    ''' Loads a row by matching columnName against columnValue. The name should be a database column
    ''' name, such as Columns.Fk_Matricula, which holds "FK_Matricula", rather than a property name.
    ''' </summary>
    Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
        SetSQLProps()
        InitSetDefaults()
        LoadByParam(columnName, columnValue)
    End Sub

    ''' <summary>
    ''' Declared Overloads and Shared so that this type builds its own schema. Calling it repeatedly
    ''' costs little, because GetTableSchema does nothing once the schema is initialised.
    ''' </summary>
    Protected Overloads Shared Sub SetSQLProps()
        GetTableSchema()
    End Sub
#End Region

#Region "Schema and Query Accessor"
    ''' <summary>
    ''' Builds the table description lazily: the first read, while BaseSchema is Nothing, triggers
    ''' SetSQLProps, and later reads return the stored object. CreateQuery and every typed column
    ''' property go through here, so none of them sees an unbuilt schema.
    ''' </summary>
    Public Shared ReadOnly Property Schema() As TableSchema.Table
        Get
            If BaseSchema Is Nothing Then
                SetSQLProps()
            End If
            Return BaseSchema
        End Get
    End Property

    ''' <summary>
    ''' Builds the column list once for the type. The IsSchemaInitialized guard keeps repeat calls
    ''' from rebuilding the columns or registering the table with the provider a second time.
    ''' </summary>
    Private Shared Sub GetTableSchema()
        If Not IsSchemaInitialized Then
            'Schema declaration
            Dim schema As TableSchema.Table = New TableSchema.Table("M_MatriculaComportamentoAluno", TableType.Table, DataService.GetInstance("SubSonicProvider"))
            ' Columns start empty and are appended in table order. The typed column properties
            ' near the end read them by position, so inserting, removing or reordering a block
            ' here shifts every index after it.
            schema.Columns = New TableSchema.TableColumnCollection()
            ' Queries refer to the table under the dbo schema name.
            schema.SchemaName = "dbo"
            '==================================================================================================
            Dim colvarPk_MatriculaComportamentoAluno As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' Identity key: AutoIncrement means the database assigns the value on insert. That is
            ' why Insert never sets it, while Update must pass it to say which row to change.
            colvarPk_MatriculaComportamentoAluno.ColumnName = "PK_MatriculaComportamentoAluno"
            colvarPk_MatriculaComportamentoAluno.DataType = DbType.Int32
            colvarPk_MatriculaComportamentoAluno.MaxLength = 0
            colvarPk_MatriculaComportamentoAluno.AutoIncrement = True
            colvarPk_MatriculaComportamentoAluno.IsNullable = False
            ' This is the only column marked as primary key and the only one declared
            ' non-nullable.
            colvarPk_MatriculaComportamentoAluno.IsPrimaryKey = True
            colvarPk_MatriculaComportamentoAluno.IsForeignKey = False
            colvarPk_MatriculaComportamentoAluno.IsReadOnly = False
            schema.Columns.Add(colvarPk_MatriculaComportamentoAluno)
            '==================================================================================================
            Dim colvarFk_Matricula As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' MaxLength stays 0 for the integer, date and Boolean columns because a length only
            ' applies to strings. IsForeignKey is False for every FK_ column in this schema, so no
            ' relationship to another table is declared.
            colvarFk_Matricula.ColumnName = "FK_Matricula"
            colvarFk_Matricula.DataType = DbType.Int32
            colvarFk_Matricula.MaxLength = 0
            colvarFk_Matricula.AutoIncrement = False
            colvarFk_Matricula.IsNullable = True
            colvarFk_Matricula.IsPrimaryKey = False
            colvarFk_Matricula.IsForeignKey = False
            colvarFk_Matricula.IsReadOnly = False
            schema.Columns.Add(colvarFk_Matricula)
            '==================================================================================================
            Dim colvarComportamento As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarComportamento.ColumnName = "Comportamento"
            colvarComportamento.DataType = DbType.AnsiString
            ' Comportamento is non-Unicode ANSI text with a declared limit of 5000 characters.
            colvarComportamento.MaxLength = 5000
            colvarComportamento.AutoIncrement = False
            colvarComportamento.IsNullable = True
            colvarComportamento.IsPrimaryKey = False
            colvarComportamento.IsForeignKey = False
            colvarComportamento.IsReadOnly = False
            schema.Columns.Add(colvarComportamento)
            '==================================================================================================
            Dim colvarGrau As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarGrau.ColumnName = "Grau"
            ' Grau is a nullable integer; its property reports NULL as 0.
            colvarGrau.DataType = DbType.Int32
            colvarGrau.MaxLength = 0
            colvarGrau.AutoIncrement = False
            colvarGrau.IsNullable = True
            colvarGrau.IsPrimaryKey = False
            colvarGrau.IsForeignKey = False
            colvarGrau.IsReadOnly = False
            schema.Columns.Add(colvarGrau)
            '==================================================================================================
            Dim colvarData As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarData.ColumnName = "Data"
            ' Data is a nullable DateTime; its property reports NULL as 1 January 1900.
            colvarData.DataType = DbType.DateTime
            colvarData.MaxLength = 0
            colvarData.AutoIncrement = False
            colvarData.IsNullable = True
            colvarData.IsPrimaryKey = False
            colvarData.IsForeignKey = False
            colvarData.IsReadOnly = False
            schema.Columns.Add(colvarData)
            '==================================================================================================
            Dim colvarFk_Professor As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarFk_Professor.ColumnName = "FK_Professor"
            colvarFk_Professor.DataType = DbType.Int32
            colvarFk_Professor.MaxLength = 0
            colvarFk_Professor.AutoIncrement = False
            colvarFk_Professor.IsNullable = True
            colvarFk_Professor.IsPrimaryKey = False
            colvarFk_Professor.IsForeignKey = False
            colvarFk_Professor.IsReadOnly = False
            schema.Columns.Add(colvarFk_Professor)
            '==================================================================================================
            Dim colvarFk_Disciplina As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarFk_Disciplina.ColumnName = "FK_Disciplina"
            colvarFk_Disciplina.DataType = DbType.Int32
            colvarFk_Disciplina.MaxLength = 0
            colvarFk_Disciplina.AutoIncrement = False
            colvarFk_Disciplina.IsNullable = True
            colvarFk_Disciplina.IsPrimaryKey = False
            colvarFk_Disciplina.IsForeignKey = False
            colvarFk_Disciplina.IsReadOnly = False
            schema.Columns.Add(colvarFk_Disciplina)
            '==================================================================================================
            Dim colvarFk_Turma As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarFk_Turma.ColumnName = "FK_Turma"
            colvarFk_Turma.DataType = DbType.Int32
            colvarFk_Turma.MaxLength = 0
            colvarFk_Turma.AutoIncrement = False
            colvarFk_Turma.IsNullable = True
            colvarFk_Turma.IsPrimaryKey = False
            colvarFk_Turma.IsForeignKey = False
            colvarFk_Turma.IsReadOnly = False
            schema.Columns.Add(colvarFk_Turma)
            '==================================================================================================
            Dim colvarFk_Professor_Deleted As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' FK_Professor_Deleted is a separate nullable integer from FK_Professor; nothing in
            ' this class ties the two values together.
            colvarFk_Professor_Deleted.ColumnName = "FK_Professor_Deleted"
            colvarFk_Professor_Deleted.DataType = DbType.Int32
            colvarFk_Professor_Deleted.MaxLength = 0
            colvarFk_Professor_Deleted.AutoIncrement = False
            colvarFk_Professor_Deleted.IsNullable = True
            colvarFk_Professor_Deleted.IsPrimaryKey = False
            colvarFk_Professor_Deleted.IsForeignKey = False
            colvarFk_Professor_Deleted.IsReadOnly = False
            schema.Columns.Add(colvarFk_Professor_Deleted)
            '==================================================================================================
            Dim colvarDisponivelParaConsulta As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDisponivelParaConsulta.ColumnName = "DisponivelParaConsulta"
            ' A nullable Boolean has three stored states, True, False and NULL. The property folds
            ' NULL into False.
            colvarDisponivelParaConsulta.DataType = DbType.Boolean
            colvarDisponivelParaConsulta.MaxLength = 0
            colvarDisponivelParaConsulta.AutoIncrement = False
            colvarDisponivelParaConsulta.IsNullable = True
            colvarDisponivelParaConsulta.IsPrimaryKey = False
            colvarDisponivelParaConsulta.IsForeignKey = False
            colvarDisponivelParaConsulta.IsReadOnly = False
            schema.Columns.Add(colvarDisponivelParaConsulta)
            '==================================================================================================
            Dim colvarEmailsEnviados As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarEmailsEnviados.ColumnName = "EmailsEnviados"
            colvarEmailsEnviados.DataType = DbType.AnsiString
            ' Integer.MaxValue leaves EmailsEnviados without a practical length limit, unlike the
            ' fixed caps on Comportamento, CreatedBy and ModifiedBy.
            colvarEmailsEnviados.MaxLength = Integer.MaxValue
            colvarEmailsEnviados.AutoIncrement = False
            colvarEmailsEnviados.IsNullable = True
            colvarEmailsEnviados.IsPrimaryKey = False
            colvarEmailsEnviados.IsForeignKey = False
            colvarEmailsEnviados.IsReadOnly = False
            schema.Columns.Add(colvarEmailsEnviados)
            '==================================================================================================
            Dim colvarCreatedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' The four audit columns end the list at indexes 11 to 14. CreatedOn and ModifiedOn
            ' are nullable DateTimes handled like Data.
            colvarCreatedOn.ColumnName = "CreatedOn"
            colvarCreatedOn.DataType = DbType.DateTime
            colvarCreatedOn.MaxLength = 0
            colvarCreatedOn.AutoIncrement = False
            colvarCreatedOn.IsNullable = True
            colvarCreatedOn.IsPrimaryKey = False
            colvarCreatedOn.IsForeignKey = False
            colvarCreatedOn.IsReadOnly = False
            schema.Columns.Add(colvarCreatedOn)
            '==================================================================================================
            Dim colvarCreatedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCreatedBy.ColumnName = "CreatedBy"
            colvarCreatedBy.DataType = DbType.AnsiString
            ' CreatedBy and ModifiedBy each hold at most 100 characters.
            colvarCreatedBy.MaxLength = 100
            colvarCreatedBy.AutoIncrement = False
            colvarCreatedBy.IsNullable = True
            colvarCreatedBy.IsPrimaryKey = False
            colvarCreatedBy.IsForeignKey = False
            colvarCreatedBy.IsReadOnly = False
            schema.Columns.Add(colvarCreatedBy)
            '==================================================================================================
            Dim colvarModifiedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarModifiedOn.ColumnName = "ModifiedOn"
            colvarModifiedOn.DataType = DbType.DateTime
            colvarModifiedOn.MaxLength = 0
            colvarModifiedOn.AutoIncrement = False
            colvarModifiedOn.IsNullable = True
            colvarModifiedOn.IsPrimaryKey = False
            colvarModifiedOn.IsForeignKey = False
            colvarModifiedOn.IsReadOnly = False
            schema.Columns.Add(colvarModifiedOn)
            '==================================================================================================
            Dim colvarModifiedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarModifiedBy.ColumnName = "ModifiedBy"
            colvarModifiedBy.DataType = DbType.AnsiString
            colvarModifiedBy.MaxLength = 100
            colvarModifiedBy.AutoIncrement = False
            colvarModifiedBy.IsNullable = True
            colvarModifiedBy.IsPrimaryKey = False
            colvarModifiedBy.IsForeignKey = False
            colvarModifiedBy.IsReadOnly = False
            ' This is the last column, at index 14. After it the finished schema is kept as
            ' BaseSchema and registered with SubSonicProvider under the table name. Queries made
            ' through the provider by that name then resolve to these columns.
            schema.Columns.Add(colvarModifiedBy)
            '==================================================================================================
            BaseSchema = schema
            'add this schema to the provider
            'so we can query it later
            DataService.Providers("SubSonicProvider").AddSchema("M_MatriculaComportamentoAluno", schema)
        End If
    End Sub
#End Region
#Region "Query Accessor"
    ''' <summary>
    ''' Returns a new SubSonic Query against this table. Reading Schema first makes sure the columns
    ''' exist before the query is built.
    ''' </summary>
    Public Shared Function CreateQuery() As Query
        Return New Query(Schema)
    End Function
#End Region

#Region "Props"
    <XmlAttribute("Pk_MatriculaComportamentoAluno")> _
    Public Property Pk_MatriculaComportamentoAluno() As Integer
        Get
            ' Read as a plain Integer with no NULL check, because the key column is declared
            ' non-nullable.
            Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaComportamentoAluno)
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Pk_MatriculaComportamentoAluno, value)
        End Set
    End Property

    ''' <summary>
    ''' The getter maps NULL to 0, so a row with no FK_Matricula and a row holding 0 read the same.
    ''' Use Fk_MatriculaHasValue to tell them apart. The setter always writes a number and never
    ''' writes NULL.
    ''' </summary>
    <XmlAttribute("Fk_Matricula")> _
    Public Property Fk_Matricula() As Integer
        Get
            Dim x As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Matricula)
            If Not x.HasValue Then
                Return 0
            End If
            Return x.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_Matricula, value)
        End Set
    End Property
    ''' <summary>
    ''' Setting False stores NULL. Setting True fills in 0 only when the column is NULL and
    ''' otherwise keeps the current value. For example, with FK_Matricula at 42, setting True leaves
    ''' 42 and setting False clears it.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fk_MatriculaHasValue() As Boolean
        Get
            If GetColumnValue(Of Integer?)(Columns.Fk_Matricula).HasValue Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim x As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Matricula)
            If Not value Then
                SetColumnValue(Columns.Fk_Matricula, Nothing)
            ElseIf value And Not x.HasValue Then
                SetColumnValue(Columns.Fk_Matricula, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Comportamento has no HasValue pair. The value goes to and from the column as given, and this
    ''' property does no check against the 5000-character limit declared in the schema.
    ''' </summary>
    <XmlAttribute("Comportamento")> _
    Public Property Comportamento() As String
        Get
            Return GetColumnValue(Of String)(Columns.Comportamento)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.Comportamento, value)
        End Set
    End Property

    ''' <summary>
    ''' Same NULL-as-0 rule as Fk_Matricula. A stored Grau of 0 and an unset Grau both read 0 here.
    ''' </summary>
    <XmlAttribute("Grau")> _
    Public Property Grau() As Integer
        Get
            Dim x As Integer? = GetColumnValue(Of Integer?)(Columns.Grau)
            If Not x.HasValue Then
                Return 0
            End If
            Return x.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Grau, value)
        End Set
    End Property
    ''' <summary>
    ''' For example, with Grau NULL, setting True stores 0; with Grau 7, setting True keeps 7;
    ''' setting False stores NULL whatever the current value.
    ''' </summary>
    <XmlIgnore()> _
    Public Property GrauHasValue() As Boolean
        Get
            If GetColumnValue(Of Integer?)(Columns.Grau).HasValue Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim x As Integer? = GetColumnValue(Of Integer?)(Columns.Grau)
            If Not value Then
                SetColumnValue(Columns.Grau, Nothing)
            ElseIf value And Not x.HasValue Then
                SetColumnValue(Columns.Grau, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' NULL reads as 1 January 1900 rather than DateTime.MinValue. A stored 1 January 1900 is
    ''' therefore indistinguishable from NULL unless DataHasValue is checked.
    ''' </summary>
    <XmlAttribute("Data")> _
    Public Property Data() As DateTime
        Get
            Dim x As DateTime? = GetColumnValue(Of DateTime?)(Columns.Data)
            If Not x.HasValue Then
                Return New DateTime(1900, 1, 1)
            End If
            Return x.Value
        End Get
        Set(ByVal value As DateTime)
            SetColumnValue(Columns.Data, value)
        End Set
    End Property
    ''' <summary>
    ''' Setting True on a NULL Data seeds the same 1 January 1900 the getter already reports.
    ''' Reading Data gives the same date before and after; only DataHasValue changes.
    ''' </summary>
    <XmlIgnore()> _
    Public Property DataHasValue() As Boolean
        Get
            If GetColumnValue(Of DateTime?)(Columns.Data).HasValue Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim x As DateTime? = GetColumnValue(Of DateTime?)(Columns.Data)
            If Not value Then
                SetColumnValue(Columns.Data, Nothing)
            ElseIf value And Not x.HasValue Then
                SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ''' <summary>
    ''' NULL reads as 0. Check Fk_ProfessorHasValue before treating 0 as a stored key.
    ''' </summary>
    <XmlAttribute("Fk_Professor")> _
    Public Property Fk_Professor() As Integer
        Get
            Dim x As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Professor)
            If Not x.HasValue Then
                Return 0
            End If
            Return x.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_Professor, value)
        End Set
    End Property
    ''' <summary>
    ''' False clears FK_Professor to NULL; True seeds 0 only if it is NULL.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fk_ProfessorHasValue() As Boolean
        Get
            If GetColumnValue(Of Integer?)(Columns.Fk_Professor).HasValue Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim x As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Professor)
            If Not value Then
                SetColumnValue(Columns.Fk_Professor, Nothing)
            ElseIf value And Not x.HasValue Then
                SetColumnValue(Columns.Fk_Professor, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' NULL reads as 0, as with the other FK_ properties.
    ''' </summary>
    <XmlAttribute("Fk_Disciplina")> _
    Public Property Fk_Disciplina() As Integer
        Get
            Dim x As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Disciplina)
            If Not x.HasValue Then
                Return 0
            End If
            Return x.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_Disciplina, value)
        End Set
    End Property
    ''' <summary>
    ''' False stores NULL; True keeps any existing value and seeds 0 only on NULL.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fk_DisciplinaHasValue() As Boolean
        Get
            If GetColumnValue(Of Integer?)(Columns.Fk_Disciplina).HasValue Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim x As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Disciplina)
            If Not value Then
                SetColumnValue(Columns.Fk_Disciplina, Nothing)
            ElseIf value And Not x.HasValue Then
                SetColumnValue(Columns.Fk_Disciplina, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' NULL reads as 0; Fk_TurmaHasValue separates it from a stored 0.
    ''' </summary>
    <XmlAttribute("Fk_Turma")> _
    Public Property Fk_Turma() As Integer
        Get
            Dim x As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Turma)
            If Not x.HasValue Then
                Return 0
            End If
            Return x.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_Turma, value)
        End Set
    End Property
    ''' <summary>
    ''' False stores NULL; True seeds 0 only when FK_Turma is NULL.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fk_TurmaHasValue() As Boolean
        Get
            If GetColumnValue(Of Integer?)(Columns.Fk_Turma).HasValue Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim x As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Turma)
            If Not value Then
                SetColumnValue(Columns.Fk_Turma, Nothing)
            ElseIf value And Not x.HasValue Then
                SetColumnValue(Columns.Fk_Turma, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' NULL reads as 0. This value is independent of Fk_Professor.
    ''' </summary>
    <XmlAttribute("Fk_Professor_Deleted")> _
    Public Property Fk_Professor_Deleted() As Integer
        Get
            Dim x As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Professor_Deleted)
            If Not x.HasValue Then
                Return 0
            End If
            Return x.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_Professor_Deleted, value)
        End Set
    End Property
    ''' <summary>
    ''' False stores NULL; True seeds 0 only on NULL.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fk_Professor_DeletedHasValue() As Boolean
        Get
            If GetColumnValue(Of Integer?)(Columns.Fk_Professor_Deleted).HasValue Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim x As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Professor_Deleted)
            If Not value Then
                SetColumnValue(Columns.Fk_Professor_Deleted, Nothing)
            ElseIf value And Not x.HasValue Then
                SetColumnValue(Columns.Fk_Professor_Deleted, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' NULL reads as False, so False here can mean either a stored False or no value.
    ''' DisponivelParaConsultaHasValue tells the two apart.
    ''' </summary>
    <XmlAttribute("DisponivelParaConsulta")> _
    Public Property DisponivelParaConsulta() As Boolean
        Get
            Dim x As Boolean? = GetColumnValue(Of Boolean?)(Columns.DisponivelParaConsulta)
            If Not x.HasValue Then
                Return False
            End If
            Return x.Value
        End Get
        Set(ByVal value As Boolean)
            SetColumnValue(Columns.DisponivelParaConsulta, value)
        End Set
    End Property
    ''' <summary>
    ''' Setting True on NULL stores False, the same value the getter already reports. An existing
    ''' True or False is kept.
    ''' </summary>
    <XmlIgnore()> _
    Public Property DisponivelParaConsultaHasValue() As Boolean
        Get
            If GetColumnValue(Of Boolean?)(Columns.DisponivelParaConsulta).HasValue Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim x As Boolean? = GetColumnValue(Of Boolean?)(Columns.DisponivelParaConsulta)
            If Not value Then
                SetColumnValue(Columns.DisponivelParaConsulta, Nothing)
            ElseIf value And Not x.HasValue Then
                SetColumnValue(Columns.DisponivelParaConsulta, False)
            End If
        End Set
    End Property

    ''' <summary>
    ''' EmailsEnviados has no HasValue pair and is read and written as is.
    ''' </summary>
    <XmlAttribute("EmailsEnviados")> _
    Public Property EmailsEnviados() As String
        Get
            Return GetColumnValue(Of String)(Columns.EmailsEnviados)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.EmailsEnviados, value)
        End Set
    End Property

    ''' <summary>
    ''' NULL reads as 1 January 1900, the same placeholder used for Data.
    ''' </summary>
    <XmlAttribute("CreatedOn")> _
    Public Property CreatedOn() As DateTime
        Get
            Dim x As DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
            If Not x.HasValue Then
                Return New DateTime(1900, 1, 1)
            End If
            Return x.Value
        End Get
        Set(ByVal value As DateTime)
            SetColumnValue(Columns.CreatedOn, value)
        End Set
    End Property
    ''' <summary>
    ''' Setting True on NULL stores 1 January 1900; setting False stores NULL.
    ''' </summary>
    <XmlIgnore()> _
    Public Property CreatedOnHasValue() As Boolean
        Get
            If GetColumnValue(Of DateTime?)(Columns.CreatedOn).HasValue Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim x As DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
            If Not value Then
                SetColumnValue(Columns.CreatedOn, Nothing)
            ElseIf value And Not x.HasValue Then
                SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain string pass-through, limited to 100 characters in the schema.
    ''' </summary>
    <XmlAttribute("CreatedBy")> _
    Public Property CreatedBy() As String
        Get
            Return GetColumnValue(Of String)(Columns.CreatedBy)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.CreatedBy, value)
        End Set
    End Property

    ''' <summary>
    ''' NULL reads as 1 January 1900, as for CreatedOn.
    ''' </summary>
    <XmlAttribute("ModifiedOn")> _
    Public Property ModifiedOn() As DateTime
        Get
            Dim x As DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
            If Not x.HasValue Then
                Return New DateTime(1900, 1, 1)
            End If
            Return x.Value
        End Get
        Set(ByVal value As DateTime)
            SetColumnValue(Columns.ModifiedOn, value)
        End Set
    End Property
    ''' <summary>
    ''' False stores NULL; True seeds 1 January 1900 only on NULL.
    ''' </summary>
    <XmlIgnore()> _
    Public Property ModifiedOnHasValue() As Boolean
        Get
            If GetColumnValue(Of DateTime?)(Columns.ModifiedOn).HasValue Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim x As DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
            If Not value Then
                SetColumnValue(Columns.ModifiedOn, Nothing)
            ElseIf value And Not x.HasValue Then
                SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain string pass-through with the same 100-character limit as CreatedBy.
    ''' </summary>
    <XmlAttribute("ModifiedBy")> _
    Public Property ModifiedBy() As String
        Get
            Return GetColumnValue(Of String)(Columns.ModifiedBy)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.ModifiedBy, value)
        End Set
    End Property

#End Region


#Region "Inserts, Updates, Deletes"

    ''' <summary>
    ''' Inserts a record, can be used with the Object Data Source
    ''' </summary>
    Public Shared Sub Insert(ByVal varFk_Matricula As Integer, _
                             ByVal varComportamento As String, _
                             ByVal varGrau As Integer, _
                             ByVal varData As DateTime, _
                             ByVal varFk_Professor As Integer, _
                             ByVal varFk_Disciplina As Integer, _
                             ByVal varFk_Turma As Integer, _
                             ByVal varFk_Professor_Deleted As Integer, _
                             ByVal varDisponivelParaConsulta As Boolean, _
                             ByVal varEmailsEnviados As String, _
                             ByVal varCreatedOn As DateTime, _
                             ByVal varCreatedBy As String, _
                             ByVal varModifiedOn As DateTime, _
                             ByVal varModifiedBy As String)
        ' The parameterless constructor applies defaults and marks the item new, so Save inserts.
        ' The key is left unset because the database generates it.
        Dim item As New MatriculaComportamentoAluno()

        ' Every nullable column gets a concrete value, because these Integer, Boolean and DateTime
        ' parameters cannot carry NULL. Passing 0 stores 0, not NULL.
        item.Fk_Matricula = varFk_Matricula

        item.Comportamento = varComportamento

        item.Grau = varGrau

        ' Data, CreatedOn and ModifiedOn are stored exactly as passed; the 1900 placeholder
        ' appears only when reading NULL.
        item.Data = varData

        item.Fk_Professor = varFk_Professor

        item.Fk_Disciplina = varFk_Disciplina

        item.Fk_Turma = varFk_Turma

        item.Fk_Professor_Deleted = varFk_Professor_Deleted

        item.DisponivelParaConsulta = varDisponivelParaConsulta

        item.EmailsEnviados = varEmailsEnviados

        item.CreatedOn = varCreatedOn

        item.CreatedBy = varCreatedBy

        item.ModifiedOn = varModifiedOn

        item.ModifiedBy = varModifiedBy

        ' Inside an ASP.NET request, the signed-in web user's name is passed to Save. Outside a
        ' request HttpContext.Current is Nothing, so the current thread principal's name is used
        ' instead.
        If HttpContext.Current IsNot Nothing Then
            item.Save(HttpContext.Current.User.Identity.Name)
        Else
            item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
        End If
    End Sub

    ''' <summary>
    ''' Updates a record, can be used with the Object Data Source
    ''' </summary>
    Public Shared Sub Update(ByVal varPk_MatriculaComportamentoAluno As Integer, _
                             ByVal varFk_Matricula As Integer, _
                             ByVal varComportamento As String, _
                             ByVal varGrau As Integer, _
                             ByVal varData As DateTime, _
                             ByVal varFk_Professor As Integer, _
                             ByVal varFk_Disciplina As Integer, _
                             ByVal varFk_Turma As Integer, _
                             ByVal varFk_Professor_Deleted As Integer, _
                             ByVal varDisponivelParaConsulta As Boolean, _
                             ByVal varEmailsEnviados As String, _
                             ByVal varCreatedOn As DateTime, _
                             ByVal varCreatedBy As String, _
                             ByVal varModifiedOn As DateTime, _
                             ByVal varModifiedBy As String)
        ' The item is built from the arguments rather than loaded from the table. Every column is
        ' therefore overwritten with what the caller passes, including CreatedOn and CreatedBy. A
        ' caller that means to keep stored values must pass them back in.
        Dim item As New MatriculaComportamentoAluno()

        ' The key argument selects the row that the update writes to.
        item.Pk_MatriculaComportamentoAluno = varPk_MatriculaComportamentoAluno

        item.Fk_Matricula = varFk_Matricula

        item.Comportamento = varComportamento

        item.Grau = varGrau

        item.Data = varData

        item.Fk_Professor = varFk_Professor

        item.Fk_Disciplina = varFk_Disciplina

        item.Fk_Turma = varFk_Turma

        item.Fk_Professor_Deleted = varFk_Professor_Deleted

        item.DisponivelParaConsulta = varDisponivelParaConsulta

        item.EmailsEnviados = varEmailsEnviados

        item.CreatedOn = varCreatedOn

        item.CreatedBy = varCreatedBy

        item.ModifiedOn = varModifiedOn

        item.ModifiedBy = varModifiedBy

        ' The constructor called MarkNew. Resetting IsNew here makes Save issue an update rather
        ' than an insert; without it, this call would add a new row.
        item.IsNew = False

        ' Chooses the user name for Save in the same way as Insert.
        If HttpContext.Current IsNot Nothing Then
            item.Save(HttpContext.Current.User.Identity.Name)
        Else
            item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
        End If
    End Sub

#End Region

#Region "Typed Columns"

    Public Shared ReadOnly Property Pk_MatriculaComportamentoAlunoColumn() As TableSchema.TableColumn
        Get
            ' Each typed column property indexes Schema.Columns by the position at which
            ' GetTableSchema added the column. Index 0 is the key, so these numbers must stay in
            ' step with the order of the blocks there.
            Return Schema.Columns(0)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
        Get
            ' Index 1 is FK_Matricula, the second column added.
            Return Schema.Columns(1)
        End Get
    End Property

    Public Shared ReadOnly Property ComportamentoColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(2)
        End Get
    End Property

    Public Shared ReadOnly Property GrauColumn() As TableSchema.TableColumn
        Get
            ' Index 3 is Grau.
            Return Schema.Columns(3)
        End Get
    End Property

    Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
        Get
            ' Index 4 is Data, the fifth column added.
            Return Schema.Columns(4)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(5)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(6)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(7)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_Professor_DeletedColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(8)
        End Get
    End Property

    Public Shared ReadOnly Property DisponivelParaConsultaColumn() As TableSchema.TableColumn
        Get
            ' Index 9 is DisponivelParaConsulta.
            Return Schema.Columns(9)
        End Get
    End Property

    Public Shared ReadOnly Property EmailsEnviadosColumn() As TableSchema.TableColumn
        Get
            ' Index 10 is EmailsEnviados, which has the unbounded length.
            Return Schema.Columns(10)
        End Get
    End Property

    Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
        Get
            ' Index 11 is CreatedOn, the first of the four audit columns.
            Return Schema.Columns(11)
        End Get
    End Property

    Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(12)
        End Get
    End Property

    Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(13)
        End Get
    End Property

    Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
        Get
            ' Index 14 is ModifiedBy, the last of the fifteen columns added.
            Return Schema.Columns(14)
        End Get
    End Property
#End Region

#Region "Columns Struct"
    ''' <summary>
    ''' Holds the database column names that every property getter and setter passes to
    ''' GetColumnValue and SetColumnValue. Each string must equal the ColumnName given in
    ''' GetTableSchema.
    ''' </summary>
    Public Structure Columns
        Public x As Integer
        ''' <summary>
        ''' Field names use Pk_ and Fk_, but the strings keep the upper-case PK_ and FK_ spelling of
        ''' the schema. Pass these strings, not the field names, wherever a column name is expected.
        ''' </summary>
        Public Shared Pk_MatriculaComportamentoAluno As String = "PK_MatriculaComportamentoAluno"
        Public Shared Fk_Matricula As String = "FK_Matricula"
        Public Shared Comportamento As String = "Comportamento"
        Public Shared Grau As String = "Grau"
        Public Shared Data As String = "Data"
        Public Shared Fk_Professor As String = "FK_Professor"
        Public Shared Fk_Disciplina As String = "FK_Disciplina"
        Public Shared Fk_Turma As String = "FK_Turma"
        Public Shared Fk_Professor_Deleted As String = "FK_Professor_Deleted"
        Public Shared DisponivelParaConsulta As String = "DisponivelParaConsulta"
        Public Shared EmailsEnviados As String = "EmailsEnviados"
        Public Shared CreatedOn As String = "CreatedOn"
        Public Shared CreatedBy As String = "CreatedBy"
        Public Shared ModifiedOn As String = "ModifiedOn"
        Public Shared ModifiedBy As String = "ModifiedBy"
    End Structure


#End Region

End Class
End Namespace
