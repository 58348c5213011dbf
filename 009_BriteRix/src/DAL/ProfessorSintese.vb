' Maps one row of the dbo.P_ProfessorSinteses table onto a SubSonic active-record object, so
' callers read and write its seventeen columns through typed properties and persist them with
' Save. A shared table schema, built once by GetTableSchema and registered with the SubSonic
' provider, must exist before any constructor applies defaults or loads data. That is why every
' constructor and the Schema accessor go through SetSQLProps first. Nullable integer and date
' columns appear as plain values, with 0 or 1900-01-01 standing in for null, and paired HasValue
' properties read or force the null state. Shared Insert and Update helpers build a fresh object
' from parameters and save it under the current user's name, while the typed column accessors and
' the Columns structure expose the column definitions by position and the column names as strings.
Imports System.Xml.Serialization
Imports SubSonic

Namespace DAL

    ''' <summary>
    ''' Serializable lets the runtime formatters serialize instances; the XmlAttribute and XmlIgnore
    ''' marks on the properties shape XML serialization, where each mapped column becomes an
    ''' attribute and the HasValue helpers are left out.
    ''' </summary>
    <Serializable()> _
    Public Class ProfessorSintese
        Inherits ActiveRecord(Of ProfessorSintese)

#Region ".ctors and Default Settings"

        ''' <summary>
        ''' Default constructor for a new row: the schema is built first so SetDefaults has column
        ''' definitions to work from, then defaults are applied, and MarkNew flags the object so a
        ''' later Save inserts rather than updates.
        ''' </summary>
        Public Sub New()
            SetSQLProps()
            InitSetDefaults()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Alternative new-row constructor. With True, column defaults come from the database
        ''' through ForceDefaults. With False, InitSetDefaults is skipped, so no defaults are
        ''' applied at all. Either way the object is marked new, exactly as in the parameterless
        ''' constructor.
        ''' </summary>
        Public Sub New(ByVal useDatabaseDefaults As Boolean)
            SetSQLProps()
            If useDatabaseDefaults Then
                ForceDefaults()
            End If
            MarkNew()
        End Sub

        ''' <summary>
        ''' Thin wrapper so the constructors share one place where the base class's SetDefaults
        ''' runs.
        ''' </summary>
        Private Sub InitSetDefaults()
            SetDefaults()
        End Sub

        ''' <summary>
        ''' Loads an existing row by its primary key value (PK_ProfessorSintese). Defaults are
        ''' applied before the load, so any column the load fills replaces its default. MarkNew is
        ''' not called here, which leaves the record's new-or-loaded state to LoadByKey.
        ''' </summary>
        Public Sub New(ByVal keyID As Object)
            SetSQLProps()
            InitSetDefaults()
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row by matching one column against a value. Pass a name from the Columns
        ''' structure, e.g. New ProfessorSintese(ProfessorSintese.Columns.Fk_Turma, 12), so the
        ''' string matches a ColumnName defined in GetTableSchema.
        ''' </summary>
        Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
            SetSQLProps()
            InitSetDefaults()
            LoadByParam(columnName, columnValue)
        End Sub

        ''' <summary>
        ''' Shared entry point that every constructor and the Schema accessor call before touching
        ''' columns; GetTableSchema returns at once when the schema is already initialized, so
        ''' repeated calls cost only that check.
        ''' </summary>
        Protected Shared Sub SetSQLProps()
            GetTableSchema()
        End Sub

#End Region

#Region "Schema and Query Accessor"
        ''' <summary>
        ''' Shared table definition for this record type, built lazily on first access so that
        ''' CreateQuery and the typed column properties never see it empty, even if no instance was
        ''' ever constructed.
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
        ''' Builds the column list in a fixed order. The typed column properties further down index
        ''' Schema.Columns by position, from 0 for PK_ProfessorSintese up to 16 for ModifiedBy.
        ''' Inserting, removing or reordering an Add here therefore shifts every later index and
        ''' makes those properties return the wrong column.
        ''' </summary>
        Private Shared Sub GetTableSchema()
            ' Guard so the table is described and registered with the provider only once per type;
            ' later calls fall through with BaseSchema already set.
            If Not IsSchemaInitialized Then
                'Schema declaration
                Dim schemaTable As New TableSchema.Table("P_ProfessorSinteses", TableType.Table, DataService.GetInstance("SubSonicProvider"))
                schemaTable.Columns = New TableSchema.TableColumnCollection()
                ' Generated SQL qualifies the table with this owner, as dbo.P_ProfessorSinteses.
                schemaTable.SchemaName = "dbo"
                'columns

                Dim colvarPkProfessorSintese As New TableSchema.TableColumn(schemaTable)
                colvarPkProfessorSintese.ColumnName = "PK_ProfessorSintese"
                colvarPkProfessorSintese.DataType = DbType.Int32
                colvarPkProfessorSintese.MaxLength = 0
                ' The key is generated by the database. Insert never sets it, while Update must
                ' supply it to identify the row.
                colvarPkProfessorSintese.AutoIncrement = True
                colvarPkProfessorSintese.IsNullable = False
                ' This is the only column flagged as primary key, so it is the column that
                ' key-based loads and updates match on.
                colvarPkProfessorSintese.IsPrimaryKey = True
                colvarPkProfessorSintese.IsForeignKey = False
                colvarPkProfessorSintese.IsReadOnly = False
                schemaTable.Columns.Add(colvarPkProfessorSintese)

                Dim colvarFkProfessor As New TableSchema.TableColumn(schemaTable)
                ' The six FK_ integer columns that follow are all nullable and none is flagged as
                ' a foreign key. The schema therefore carries no relationship to other tables, and
                ' their null state is what the HasValue properties report.
                colvarFkProfessor.ColumnName = "FK_Professor"
                colvarFkProfessor.DataType = DbType.Int32
                colvarFkProfessor.MaxLength = 0
                colvarFkProfessor.AutoIncrement = False
                colvarFkProfessor.IsNullable = True
                colvarFkProfessor.IsPrimaryKey = False
                colvarFkProfessor.IsForeignKey = False
                colvarFkProfessor.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkProfessor)

                Dim colvarFkMatricula As New TableSchema.TableColumn(schemaTable)
                colvarFkMatricula.ColumnName = "FK_Matricula"
                colvarFkMatricula.DataType = DbType.Int32
                colvarFkMatricula.MaxLength = 0
                colvarFkMatricula.AutoIncrement = False
                colvarFkMatricula.IsNullable = True
                colvarFkMatricula.IsPrimaryKey = False
                colvarFkMatricula.IsForeignKey = False
                colvarFkMatricula.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkMatricula)

                Dim colvarFkLinhaMatricula As New TableSchema.TableColumn(schemaTable)
                colvarFkLinhaMatricula.ColumnName = "FK_LinhaMatricula"
                colvarFkLinhaMatricula.DataType = DbType.Int32
                colvarFkLinhaMatricula.MaxLength = 0
                colvarFkLinhaMatricula.AutoIncrement = False
                colvarFkLinhaMatricula.IsNullable = True
                colvarFkLinhaMatricula.IsPrimaryKey = False
                colvarFkLinhaMatricula.IsForeignKey = False
                colvarFkLinhaMatricula.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkLinhaMatricula)

                Dim colvarFkTurma As New TableSchema.TableColumn(schemaTable)
                colvarFkTurma.ColumnName = "FK_Turma"
                colvarFkTurma.DataType = DbType.Int32
                colvarFkTurma.MaxLength = 0
                colvarFkTurma.AutoIncrement = False
                colvarFkTurma.IsNullable = True
                colvarFkTurma.IsPrimaryKey = False
                colvarFkTurma.IsForeignKey = False
                colvarFkTurma.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkTurma)

                Dim colvarFkOfertaTurno As New TableSchema.TableColumn(schemaTable)
                colvarFkOfertaTurno.ColumnName = "FK_OfertaTurno"
                colvarFkOfertaTurno.DataType = DbType.Int32
                colvarFkOfertaTurno.MaxLength = 0
                colvarFkOfertaTurno.AutoIncrement = False
                colvarFkOfertaTurno.IsNullable = True
                colvarFkOfertaTurno.IsPrimaryKey = False
                colvarFkOfertaTurno.IsForeignKey = False
                colvarFkOfertaTurno.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkOfertaTurno)

                Dim colvarFkDisciplina As New TableSchema.TableColumn(schemaTable)
                colvarFkDisciplina.ColumnName = "FK_Disciplina"
                colvarFkDisciplina.DataType = DbType.Int32
                colvarFkDisciplina.MaxLength = 0
                colvarFkDisciplina.AutoIncrement = False
                colvarFkDisciplina.IsNullable = True
                colvarFkDisciplina.IsPrimaryKey = False
                colvarFkDisciplina.IsForeignKey = False
                colvarFkDisciplina.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkDisciplina)

                Dim colvarDificuldade1Periodo As New TableSchema.TableColumn(schemaTable)
                colvarDificuldade1Periodo.ColumnName = "Dificuldade1Periodo"
                colvarDificuldade1Periodo.DataType = DbType.AnsiString
                ' AnsiString with MaxLength Integer.MaxValue describes an unbounded non-Unicode
                ' text column; the six Dificuldade/Estrategia period columns all use this same
                ' shape.
                colvarDificuldade1Periodo.MaxLength = Integer.MaxValue
                colvarDificuldade1Periodo.AutoIncrement = False
                colvarDificuldade1Periodo.IsNullable = True
                colvarDificuldade1Periodo.IsPrimaryKey = False
                colvarDificuldade1Periodo.IsForeignKey = False
                colvarDificuldade1Periodo.IsReadOnly = False
                schemaTable.Columns.Add(colvarDificuldade1Periodo)

                Dim colvarEstrategia1Periodo As New TableSchema.TableColumn(schemaTable)
                colvarEstrategia1Periodo.ColumnName = "Estrategia1Periodo"
                colvarEstrategia1Periodo.DataType = DbType.AnsiString
                colvarEstrategia1Periodo.MaxLength = Integer.MaxValue
                colvarEstrategia1Periodo.AutoIncrement = False
                colvarEstrategia1Periodo.IsNullable = True
                colvarEstrategia1Periodo.IsPrimaryKey = False
                colvarEstrategia1Periodo.IsForeignKey = False
                colvarEstrategia1Periodo.IsReadOnly = False
                schemaTable.Columns.Add(colvarEstrategia1Periodo)

                Dim colvarDificuldade2Periodo As New TableSchema.TableColumn(schemaTable)
                colvarDificuldade2Periodo.ColumnName = "Dificuldade2Periodo"
                colvarDificuldade2Periodo.DataType = DbType.AnsiString
                colvarDificuldade2Periodo.MaxLength = Integer.MaxValue
                colvarDificuldade2Periodo.AutoIncrement = False
                colvarDificuldade2Periodo.IsNullable = True
                colvarDificuldade2Periodo.IsPrimaryKey = False
                colvarDificuldade2Periodo.IsForeignKey = False
                colvarDificuldade2Periodo.IsReadOnly = False
                schemaTable.Columns.Add(colvarDificuldade2Periodo)

                Dim colvarEstrategia2Periodo As New TableSchema.TableColumn(schemaTable)
                colvarEstrategia2Periodo.ColumnName = "Estrategia2Periodo"
                colvarEstrategia2Periodo.DataType = DbType.AnsiString
                colvarEstrategia2Periodo.MaxLength = Integer.MaxValue
                colvarEstrategia2Periodo.AutoIncrement = False
                colvarEstrategia2Periodo.IsNullable = True
                colvarEstrategia2Periodo.IsPrimaryKey = False
                colvarEstrategia2Periodo.IsForeignKey = False
                colvarEstrategia2Periodo.IsReadOnly = False
                schemaTable.Columns.Add(colvarEstrategia2Periodo)

                Dim colvarDificuldade3Periodo As New TableSchema.TableColumn(schemaTable)
                colvarDificuldade3Periodo.ColumnName = "Dificuldade3Periodo"
                colvarDificuldade3Periodo.DataType = DbType.AnsiString
                colvarDificuldade3Periodo.MaxLength = Integer.MaxValue
                colvarDificuldade3Periodo.AutoIncrement = False
                colvarDificuldade3Periodo.IsNullable = True
                colvarDificuldade3Periodo.IsPrimaryKey = False
                colvarDificuldade3Periodo.IsForeignKey = False
                colvarDificuldade3Periodo.IsReadOnly = False
                schemaTable.Columns.Add(colvarDificuldade3Periodo)

                Dim colvarEstrategia3Periodo As New TableSchema.TableColumn(schemaTable)
                colvarEstrategia3Periodo.ColumnName = "Estrategia3Periodo"
                colvarEstrategia3Periodo.DataType = DbType.AnsiString
                colvarEstrategia3Periodo.MaxLength = Integer.MaxValue
                colvarEstrategia3Periodo.AutoIncrement = False
                colvarEstrategia3Periodo.IsNullable = True
                colvarEstrategia3Periodo.IsPrimaryKey = False
                colvarEstrategia3Periodo.IsForeignKey = False
                colvarEstrategia3Periodo.IsReadOnly = False
                schemaTable.Columns.Add(colvarEstrategia3Periodo)

                Dim colvarCreatedOn As New TableSchema.TableColumn(schemaTable)
                colvarCreatedOn.ColumnName = "CreatedOn"
                ' CreatedOn and ModifiedOn are nullable DateTime columns; their properties
                ' substitute 1900-01-01 whenever the stored value is null.
                colvarCreatedOn.DataType = DbType.DateTime
                colvarCreatedOn.MaxLength = 0
                colvarCreatedOn.AutoIncrement = False
                colvarCreatedOn.IsNullable = True
                colvarCreatedOn.IsPrimaryKey = False
                colvarCreatedOn.IsForeignKey = False
                colvarCreatedOn.IsReadOnly = False
                schemaTable.Columns.Add(colvarCreatedOn)

                Dim colvarCreatedBy As New TableSchema.TableColumn(schemaTable)
                colvarCreatedBy.ColumnName = "CreatedBy"
                colvarCreatedBy.DataType = DbType.AnsiString
                ' CreatedBy and ModifiedBy are declared with a limit of 50 non-Unicode characters,
                ' unlike the unbounded period text columns.
                colvarCreatedBy.MaxLength = 50
                colvarCreatedBy.AutoIncrement = False
                colvarCreatedBy.IsNullable = True
                colvarCreatedBy.IsPrimaryKey = False
                colvarCreatedBy.IsForeignKey = False
                colvarCreatedBy.IsReadOnly = False
                schemaTable.Columns.Add(colvarCreatedBy)

                Dim colvarModifiedOn As New TableSchema.TableColumn(schemaTable)
                colvarModifiedOn.ColumnName = "ModifiedOn"
                colvarModifiedOn.DataType = DbType.DateTime
                colvarModifiedOn.MaxLength = 0
                colvarModifiedOn.AutoIncrement = False
                colvarModifiedOn.IsNullable = True
                colvarModifiedOn.IsPrimaryKey = False
                colvarModifiedOn.IsForeignKey = False
                colvarModifiedOn.IsReadOnly = False
                schemaTable.Columns.Add(colvarModifiedOn)

                Dim colvarModifiedBy As New TableSchema.TableColumn(schemaTable)
                colvarModifiedBy.ColumnName = "ModifiedBy"
                colvarModifiedBy.DataType = DbType.AnsiString
                colvarModifiedBy.MaxLength = 50
                colvarModifiedBy.AutoIncrement = False
                colvarModifiedBy.IsNullable = True
                colvarModifiedBy.IsPrimaryKey = False
                colvarModifiedBy.IsForeignKey = False
                colvarModifiedBy.IsReadOnly = False
                schemaTable.Columns.Add(colvarModifiedBy)

                ' BaseSchema is assigned before the provider registration, so the lazy Schema
                ' accessor sees the finished table. Registering it under the table name lets
                ' provider-level queries find P_ProfessorSinteses without building the definition
                ' again.
                BaseSchema = schemaTable
                'add this schema to the provider
                'so we can query it later
                DataService.Providers("SubSonicProvider").AddSchema("P_ProfessorSinteses", schemaTable)
            End If
        End Sub

        ''' <summary>
        ''' Starts a SubSonic Query against this table; reading Schema here guarantees the
        ''' definition exists even if no instance was ever constructed.
        ''' </summary>
        Public Shared Function CreateQuery() As Query
            Return New Query(Schema)
        End Function

#End Region

#Region "Props"

        ''' <summary>
        ''' The key reads straight as Integer with no null handling because the column is not
        ''' nullable; Update relies on setting it by hand to target an existing row.
        ''' </summary>
        <XmlAttribute("Pk_ProfessorSintese")> _
        Public Property Pk_ProfessorSintese() As Integer
            Get
                Return GetColumnValue(Of Integer)(ProfessorSintese.Columns.Pk_ProfessorSintese)
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(ProfessorSintese.Columns.Pk_ProfessorSintese, value)
            End Set
        End Property

        ''' <summary>
        ''' Nullable column exposed as a plain Integer. A database null reads back as 0, so a stored
        ''' 0 and a null look the same here; check Fk_ProfessorHasValue to tell them apart.
        ''' </summary>
        <XmlAttribute("Fk_Professor")> _
        Public Property Fk_Professor() As Integer
            Get
                ' Reading the value as Nullable(Of Integer) lets the getter see a null column; the
                ' Else branch then unwraps the non-null value.
                Dim colFk_Professor As Integer? = GetColumnValue(Of Nullable(Of Integer))(ProfessorSintese.Columns.Fk_Professor)
                If colFk_Professor Is Nothing Then
                    Return 0
                Else
                    Return colFk_Professor
                End If
            End Get
            Set(ByVal value As Integer)
                ' Any Integer, including 0, is stored as a real value, so this setter never writes
                ' null; only Fk_ProfessorHasValue = False does that.
                SetColumnValue(ProfessorSintese.Columns.Fk_Professor, value)
            End Set
        End Property

        ''' <summary>
        ''' Reports and controls the null state of FK_Professor; XmlIgnore keeps it out of XML, so
        ''' only the value attribute is serialized.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_ProfessorHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(ProfessorSintese.Columns.Fk_Professor) Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                'remember if the setting as true HasValue is true only if there is a value stored but not null
                Dim t As Integer? = GetColumnValue(Of Nullable(Of Integer))(ProfessorSintese.Columns.Fk_Professor)
                ' False clears the column to null, whatever value it held before.
                If Not value Then
                    SetColumnValue(ProfessorSintese.Columns.Fk_Professor, Nothing)
                Else
                    ' True acts only when the column, read into t above, is currently null: it
                    ' then stores 0, so HasValue reads True afterwards. An existing value is kept.
                    ' Example: with Fk_Professor = 7, setting HasValue = True leaves 7; after
                    ' HasValue = False, setting HasValue = True stores 0.
                    If value And Not t.HasValue Then
                        SetColumnValue(ProfessorSintese.Columns.Fk_Professor, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same null-as-0 pattern as Fk_Professor; pair it with Fk_MatriculaHasValue to detect
        ''' null.
        ''' </summary>
        <XmlAttribute("Fk_Matricula")> _
        Public Property Fk_Matricula() As Integer
            Get
                Dim colFk_Matricula As Integer? = GetColumnValue(Of Nullable(Of Integer))(ProfessorSintese.Columns.Fk_Matricula)
                If colFk_Matricula Is Nothing Then
                    Return 0
                Else
                    Return colFk_Matricula
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(ProfessorSintese.Columns.Fk_Matricula, value)
            End Set
        End Property
        ''' <summary>
        ''' Null-state helper for FK_Matricula, working like Fk_ProfessorHasValue: False writes
        ''' null, and True writes 0 only if the column is null.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_MatriculaHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(ProfessorSintese.Columns.Fk_Matricula) Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                'remember if the setting as true HasValue is true only if there is a value stored but not null
                Dim t As Integer? = GetColumnValue(Of Nullable(Of Integer))(ProfessorSintese.Columns.Fk_Matricula)
                If Not value Then
                    SetColumnValue(ProfessorSintese.Columns.Fk_Matricula, Nothing)
                Else
                    If value And Not t.HasValue Then
                        SetColumnValue(ProfessorSintese.Columns.Fk_Matricula, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same null-as-0 pattern as the other FK_ properties; Fk_LinhaMatriculaHasValue
        ''' distinguishes a real 0 from null.
        ''' </summary>
        <XmlAttribute("Fk_LinhaMatricula")> _
        Public Property Fk_LinhaMatricula() As Integer
            Get
                Dim colFk_LinhaMatricula As Integer? = GetColumnValue(Of Nullable(Of Integer))(ProfessorSintese.Columns.Fk_LinhaMatricula)
                If colFk_LinhaMatricula Is Nothing Then
                    Return 0
                Else
                    Return colFk_LinhaMatricula
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(ProfessorSintese.Columns.Fk_LinhaMatricula, value)
            End Set
        End Property
        ''' <summary>
        ''' Null-state helper for FK_LinhaMatricula with the same False-clears, True-fills-with-0
        ''' rules.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_LinhaMatriculaHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(ProfessorSintese.Columns.Fk_LinhaMatricula) Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                'remember if the setting as true HasValue is true only if there is a value stored but not null
                Dim t As Integer? = GetColumnValue(Of Nullable(Of Integer))(ProfessorSintese.Columns.Fk_LinhaMatricula)
                If Not value Then
                    SetColumnValue(ProfessorSintese.Columns.Fk_LinhaMatricula, Nothing)
                Else
                    If value And Not t.HasValue Then
                        SetColumnValue(ProfessorSintese.Columns.Fk_LinhaMatricula, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same null-as-0 pattern; Fk_TurmaHasValue distinguishes a real 0 from null.
        ''' </summary>
        <XmlAttribute("Fk_Turma")> _
        Public Property Fk_Turma() As Integer
            Get
                Dim colFk_Turma As Integer? = GetColumnValue(Of Nullable(Of Integer))(ProfessorSintese.Columns.Fk_Turma)
                If colFk_Turma Is Nothing Then
                    Return 0
                Else
                    Return colFk_Turma
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(ProfessorSintese.Columns.Fk_Turma, value)
            End Set
        End Property
        ''' <summary>
        ''' Null-state helper for FK_Turma with the same rules as the other FK_ helpers.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_TurmaHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(ProfessorSintese.Columns.Fk_Turma) Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                'remember if the setting as true HasValue is true only if there is a value stored but not null
                Dim t As Integer? = GetColumnValue(Of Nullable(Of Integer))(ProfessorSintese.Columns.Fk_Turma)
                If Not value Then
                    SetColumnValue(ProfessorSintese.Columns.Fk_Turma, Nothing)
                Else
                    If value And Not t.HasValue Then
                        SetColumnValue(ProfessorSintese.Columns.Fk_Turma, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same null-as-0 pattern; Fk_OfertaTurnoHasValue distinguishes a real 0 from null.
        ''' </summary>
        <XmlAttribute("Fk_OfertaTurno")> _
        Public Property Fk_OfertaTurno() As Integer
            Get
                Dim colFk_OfertaTurno As Integer? = GetColumnValue(Of Nullable(Of Integer))(ProfessorSintese.Columns.Fk_OfertaTurno)
                If colFk_OfertaTurno Is Nothing Then
                    Return 0
                Else
                    Return colFk_OfertaTurno
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(ProfessorSintese.Columns.Fk_OfertaTurno, value)
            End Set
        End Property
        ''' <summary>
        ''' Null-state helper for FK_OfertaTurno with the same rules as the other FK_ helpers.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_OfertaTurnoHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(ProfessorSintese.Columns.Fk_OfertaTurno) Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                'remember if the setting as true HasValue is true only if there is a value stored but not null
                Dim t As Integer? = GetColumnValue(Of Nullable(Of Integer))(ProfessorSintese.Columns.Fk_OfertaTurno)
                If Not value Then
                    SetColumnValue(ProfessorSintese.Columns.Fk_OfertaTurno, Nothing)
                Else
                    If value And Not t.HasValue Then
                        SetColumnValue(ProfessorSintese.Columns.Fk_OfertaTurno, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Last of the six FK_ properties, with the same null-as-0 pattern; Fk_DisciplinaHasValue
        ''' distinguishes a real 0 from null.
        ''' </summary>
        <XmlAttribute("Fk_Disciplina")> _
        Public Property Fk_Disciplina() As Integer
            Get
                Dim colFk_Disciplina As Integer? = GetColumnValue(Of Nullable(Of Integer))(ProfessorSintese.Columns.Fk_Disciplina)
                If colFk_Disciplina Is Nothing Then
                    Return 0
                Else
                    Return colFk_Disciplina
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(ProfessorSintese.Columns.Fk_Disciplina, value)
            End Set
        End Property
        ''' <summary>
        ''' Null-state helper for FK_Disciplina with the same rules as the other FK_ helpers.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_DisciplinaHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(ProfessorSintese.Columns.Fk_Disciplina) Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                'remember if the setting as true HasValue is true only if there is a value stored but not null
                Dim t As Integer? = GetColumnValue(Of Nullable(Of Integer))(ProfessorSintese.Columns.Fk_Disciplina)
                If Not value Then
                    SetColumnValue(ProfessorSintese.Columns.Fk_Disciplina, Nothing)
                Else
                    If value And Not t.HasValue Then
                        SetColumnValue(ProfessorSintese.Columns.Fk_Disciplina, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Text columns have no substitute value and no HasValue pair: the getter passes through
        ''' whatever GetColumnValue returns for the column, and the setter hands the string on
        ''' unchanged.
        ''' </summary>
        <XmlAttribute("Dificuldade1Periodo")> _
        Public Property Dificuldade1Periodo() As String
            Get
                Return GetColumnValue(Of String)(ProfessorSintese.Columns.Dificuldade1Periodo)
            End Get
            Set(ByVal value As String)
                SetColumnValue(ProfessorSintese.Columns.Dificuldade1Periodo, value)
            End Set
        End Property

        ''' <summary>
        ''' Like every period text column, this one is unbounded in the schema, so no length is
        ''' enforced here.
        ''' </summary>
        <XmlAttribute("Estrategia1Periodo")> _
        Public Property Estrategia1Periodo() As String
            Get
                Return GetColumnValue(Of String)(ProfessorSintese.Columns.Estrategia1Periodo)
            End Get
            Set(ByVal value As String)
                SetColumnValue(ProfessorSintese.Columns.Estrategia1Periodo, value)
            End Set
        End Property

        <XmlAttribute("Dificuldade2Periodo")> _
        Public Property Dificuldade2Periodo() As String
            Get
                Return GetColumnValue(Of String)(ProfessorSintese.Columns.Dificuldade2Periodo)
            End Get
            Set(ByVal value As String)
                SetColumnValue(ProfessorSintese.Columns.Dificuldade2Periodo, value)
            End Set
        End Property

        <XmlAttribute("Estrategia2Periodo")> _
        Public Property Estrategia2Periodo() As String
            Get
                Return GetColumnValue(Of String)(ProfessorSintese.Columns.Estrategia2Periodo)
            End Get
            Set(ByVal value As String)
                SetColumnValue(ProfessorSintese.Columns.Estrategia2Periodo, value)
            End Set
        End Property

        <XmlAttribute("Dificuldade3Periodo")> _
        Public Property Dificuldade3Periodo() As String
            Get
                Return GetColumnValue(Of String)(ProfessorSintese.Columns.Dificuldade3Periodo)
            End Get
            Set(ByVal value As String)
                SetColumnValue(ProfessorSintese.Columns.Dificuldade3Periodo, value)
            End Set
        End Property

        <XmlAttribute("Estrategia3Periodo")> _
        Public Property Estrategia3Periodo() As String
            Get
                Return GetColumnValue(Of String)(ProfessorSintese.Columns.Estrategia3Periodo)
            End Get
            Set(ByVal value As String)
                SetColumnValue(ProfessorSintese.Columns.Estrategia3Periodo, value)
            End Set
        End Property

        ''' <summary>
        ''' Nullable date exposed as a plain DateTime. A null reads back as 1900-01-01, so that date
        ''' doubles as the no-value marker; test CreatedOnHasValue instead of comparing dates.
        ''' </summary>
        <XmlAttribute("CreatedOn")> _
        Public Property CreatedOn() As DateTime
            Get
                Dim colCreatedOn As DateTime? = GetColumnValue(Of Nullable(Of DateTime))(ProfessorSintese.Columns.CreatedOn)
                If colCreatedOn Is Nothing Then
                    ' A row actually stored with 1900-01-01 is indistinguishable from a null one
                    ' through this getter.
                    Return New DateTime(1900, 1, 1)
                Else
                    Return colCreatedOn
                End If
            End Get
            Set(ByVal value As DateTime)
                ' Any DateTime is stored as given, including 1900-01-01 itself; only
                ' CreatedOnHasValue = False writes null.
                SetColumnValue(ProfessorSintese.Columns.CreatedOn, value)
            End Set
        End Property
        ''' <summary>
        ''' Null-state helper for CreatedOn, following the same rules as the integer helpers but
        ''' with 1900-01-01 as the filler value.
        ''' </summary>
        <XmlIgnore()> _
        Public Property CreatedOnHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of DateTime))(ProfessorSintese.Columns.CreatedOn) Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                'remember if the setting as true HasValue is true only if there is a value stored but not null
                Dim t As DateTime? = GetColumnValue(Of Nullable(Of DateTime))(ProfessorSintese.Columns.CreatedOn)
                If Not value Then
                    SetColumnValue(ProfessorSintese.Columns.CreatedOn, Nothing)
                Else
                    If value And Not t.HasValue Then
                        ' Filling a null date with 1900-01-01 keeps the getter and this setter
                        ' consistent: after HasValue = True on a null column, CreatedOn reads
                        ' 1900-01-01 and HasValue reads True.
                        SetColumnValue(ProfessorSintese.Columns.CreatedOn, New DateTime(1900, 1, 1))
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Plain text column; Insert and Update fill it from their own parameter like any other
        ''' column.
        ''' </summary>
        <XmlAttribute("CreatedBy")> _
        Public Property CreatedBy() As String
            Get
                Return GetColumnValue(Of String)(ProfessorSintese.Columns.CreatedBy)
            End Get
            Set(ByVal value As String)
                SetColumnValue(ProfessorSintese.Columns.CreatedBy, value)
            End Set
        End Property

        ''' <summary>
        ''' Same null-as-1900-01-01 convention as CreatedOn; ModifiedOnHasValue tells a real date
        ''' from null.
        ''' </summary>
        <XmlAttribute("ModifiedOn")> _
        Public Property ModifiedOn() As DateTime
            Get
                Dim colModifiedOn As DateTime? = GetColumnValue(Of Nullable(Of DateTime))(ProfessorSintese.Columns.ModifiedOn)
                If colModifiedOn Is Nothing Then
                    Return New DateTime(1900, 1, 1)
                Else
                    Return colModifiedOn
                End If
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(ProfessorSintese.Columns.ModifiedOn, value)
            End Set
        End Property
        ''' <summary>
        ''' Null-state helper for ModifiedOn, matching CreatedOnHasValue in every case.
        ''' </summary>
        <XmlIgnore()> _
        Public Property ModifiedOnHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of DateTime))(ProfessorSintese.Columns.ModifiedOn) Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                'remember if the setting as true HasValue is true only if there is a value stored but not null
                Dim t As DateTime? = GetColumnValue(Of Nullable(Of DateTime))(ProfessorSintese.Columns.ModifiedOn)
                If Not value Then
                    SetColumnValue(ProfessorSintese.Columns.ModifiedOn, Nothing)
                Else
                    If value And Not t.HasValue Then
                        SetColumnValue(ProfessorSintese.Columns.ModifiedOn, New DateTime(1900, 1, 1))
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Last mapped column, at position 16 in the schema; its text passes through unchanged.
        ''' </summary>
        <XmlAttribute("ModifiedBy")> _
        Public Property ModifiedBy() As String
            Get
                Return GetColumnValue(Of String)(ProfessorSintese.Columns.ModifiedBy)
            End Get
            Set(ByVal value As String)
                SetColumnValue(ProfessorSintese.Columns.ModifiedBy, value)
            End Set
        End Property

#End Region

        'no foreign key tables defined (0)

#Region "ObjectDataSource support"

        ''' <summary>
        ''' Inserts a record, can be used with the Object Data Source
        ''' </summary>
        Public Shared Sub Insert(ByVal varFk_Professor As Integer, ByVal varFk_Matricula As Integer, ByVal varFk_LinhaMatricula As Integer, ByVal varFk_Turma As Integer, ByVal varFk_OfertaTurno As Integer, ByVal varFk_Disciplina As Integer, ByVal varDificuldade1Periodo As String, ByVal varEstrategia1Periodo As String, ByVal varDificuldade2Periodo As String, ByVal varEstrategia2Periodo As String, ByVal varDificuldade3Periodo As String, ByVal varEstrategia3Periodo As String, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String)
            ' The parameterless constructor applies defaults and marks the object new, so the Save
            ' below inserts a row and the database assigns PK_ProfessorSintese.
            Dim item As New ProfessorSintese()

            ' Each integer parameter goes through the plain setters, so passing 0 stores 0 rather
            ' than null, and the same holds for the dates. Insert therefore cannot create a row
            ' with null FK_ or date columns. Example: varFk_Turma = 0 yields FK_Turma = 0 in the
            ' new row.
            item.Fk_Professor = varFk_Professor

            item.Fk_Matricula = varFk_Matricula

            item.Fk_LinhaMatricula = varFk_LinhaMatricula

            item.Fk_Turma = varFk_Turma

            item.Fk_OfertaTurno = varFk_OfertaTurno

            item.Fk_Disciplina = varFk_Disciplina

            item.Dificuldade1Periodo = varDificuldade1Periodo

            item.Estrategia1Periodo = varEstrategia1Periodo

            item.Dificuldade2Periodo = varDificuldade2Periodo

            item.Estrategia2Periodo = varEstrategia2Periodo

            item.Dificuldade3Periodo = varDificuldade3Periodo

            item.Estrategia3Periodo = varEstrategia3Periodo

            item.CreatedOn = varCreatedOn

            item.CreatedBy = varCreatedBy

            item.ModifiedOn = varModifiedOn

            item.ModifiedBy = varModifiedBy

            ' Save receives a user name. Inside a web request it comes from the request user's
            ' identity; otherwise it comes from the current thread's principal, as in code running
            ' outside a request.
            If System.Web.HttpContext.Current IsNot Nothing Then
                item.Save(System.Web.HttpContext.Current.User.Identity.Name)
            Else
                item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
            End If
        End Sub

        ''' <summary>
        ''' Updates a record, can be used with the Object Data Source
        ''' </summary>
        Public Shared Sub Update(ByVal varPk_ProfessorSintese As Integer, ByVal varFk_Professor As Integer, ByVal varFk_Matricula As Integer, ByVal varFk_LinhaMatricula As Integer, ByVal varFk_Turma As Integer, ByVal varFk_OfertaTurno As Integer, ByVal varFk_Disciplina As Integer, ByVal varDificuldade1Periodo As String, ByVal varEstrategia1Periodo As String, ByVal varDificuldade2Periodo As String, ByVal varEstrategia2Periodo As String, ByVal varDificuldade3Periodo As String, ByVal varEstrategia3Periodo As String, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String)
            ' Update builds an object without reading the row first, and every column below is set
            ' from the parameters, including CreatedOn and CreatedBy, so callers must pass the
            ' existing values for anything they do not intend to change.
            Dim item As New ProfessorSintese()

            ' The key parameter picks the row to change, so it must name an existing
            ' PK_ProfessorSintese.
            item.Pk_ProfessorSintese = varPk_ProfessorSintese

            item.Fk_Professor = varFk_Professor

            item.Fk_Matricula = varFk_Matricula

            item.Fk_LinhaMatricula = varFk_LinhaMatricula

            item.Fk_Turma = varFk_Turma

            item.Fk_OfertaTurno = varFk_OfertaTurno

            item.Fk_Disciplina = varFk_Disciplina

            item.Dificuldade1Periodo = varDificuldade1Periodo

            item.Estrategia1Periodo = varEstrategia1Periodo

            item.Dificuldade2Periodo = varDificuldade2Periodo

            item.Estrategia2Periodo = varEstrategia2Periodo

            item.Dificuldade3Periodo = varDificuldade3Periodo

            item.Estrategia3Periodo = varEstrategia3Periodo

            item.CreatedOn = varCreatedOn

            item.CreatedBy = varCreatedBy

            item.ModifiedOn = varModifiedOn

            item.ModifiedBy = varModifiedBy

            ' The constructor marked the object new. Resetting IsNew before Save makes SubSonic
            ' issue an update for the given key instead of inserting a second row; the user-name
            ' choice below matches Insert.
            item.IsNew = False
            If System.Web.HttpContext.Current IsNot Nothing Then
                item.Save(System.Web.HttpContext.Current.User.Identity.Name)
            Else
                item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
            End If
        End Sub

#End Region

#Region "Typed Columns"
        ''' <summary>
        ''' Typed column accessors return schema entries by position, so each index must match the
        ''' order in which GetTableSchema adds columns; the key is at 0 because it is added first.
        ''' </summary>
        Public Shared ReadOnly Property Pk_ProfessorSinteseColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(0)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(1)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(2)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_LinhaMatriculaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(3)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(4)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_OfertaTurnoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(5)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(6)
            End Get
        End Property

        ''' <summary>
        ''' Position 7 is the first text column, after the key and the six FK_ columns (1 + 6 = 7).
        ''' </summary>
        Public Shared ReadOnly Property Dificuldade1PeriodoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(7)
            End Get
        End Property

        Public Shared ReadOnly Property Estrategia1PeriodoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(8)
            End Get
        End Property

        Public Shared ReadOnly Property Dificuldade2PeriodoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(9)
            End Get
        End Property

        Public Shared ReadOnly Property Estrategia2PeriodoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(10)
            End Get
        End Property

        Public Shared ReadOnly Property Dificuldade3PeriodoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(11)
            End Get
        End Property

        Public Shared ReadOnly Property Estrategia3PeriodoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(12)
            End Get
        End Property

        Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(13)
            End Get
        End Property

        Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(14)
            End Get
        End Property

        Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(15)
            End Get
        End Property

        ''' <summary>
        ''' Index 16 is the last of the 17 columns. Reading Schema first builds the table if needed,
        ''' so these accessors also work before any instance exists.
        ''' </summary>
        Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(16)
            End Get
        End Property

#End Region

#Region "Columns Struct"
        ''' <summary>
        ''' Holds the database column names that the properties use with GetColumnValue and
        ''' SetColumnValue and that callers can pass to LoadByParam. Property names can differ in
        ''' case from the stored names: property Pk_ProfessorSintese maps to column
        ''' PK_ProfessorSintese.
        ''' </summary>
        Public Structure Columns

            ''' <summary>
            ''' Visual Basic requires a Structure to declare at least one instance member, and every
            ''' other member here is Shared, so this instance field satisfies that rule.
            ''' </summary>
            Dim x As Integer

            ''' <summary>
            ''' These are Shared fields rather than constants, so assigning a new value at run time
            ''' would change which column every property reads and writes; each string must match a
            ''' ColumnName set in GetTableSchema.
            ''' </summary>
            Public Shared Pk_ProfessorSintese As String = "PK_ProfessorSintese"
            Public Shared Fk_Professor As String = "FK_Professor"
            Public Shared Fk_Matricula As String = "FK_Matricula"
            Public Shared Fk_LinhaMatricula As String = "FK_LinhaMatricula"
            Public Shared Fk_Turma As String = "FK_Turma"
            Public Shared Fk_OfertaTurno As String = "FK_OfertaTurno"
            Public Shared Fk_Disciplina As String = "FK_Disciplina"
            Public Shared Dificuldade1Periodo As String = "Dificuldade1Periodo"
            Public Shared Estrategia1Periodo As String = "Estrategia1Periodo"
            Public Shared Dificuldade2Periodo As String = "Dificuldade2Periodo"
            Public Shared Estrategia2Periodo As String = "Estrategia2Periodo"
            Public Shared Dificuldade3Periodo As String = "Dificuldade3Periodo"
            Public Shared Estrategia3Periodo As String = "Estrategia3Periodo"
            Public Shared CreatedOn As String = "CreatedOn"
            Public Shared CreatedBy As String = "CreatedBy"
            Public Shared ModifiedOn As String = "ModifiedOn"
            Public Shared ModifiedBy As String = "ModifiedBy"

        End Structure

#End Region
    End Class

End Namespace
