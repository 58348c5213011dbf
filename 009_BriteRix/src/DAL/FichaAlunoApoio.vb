' Maps one row of the dbo.A_FichaAlunoApoio table to a SubSonic ActiveRecord object and back. A
' shared schema, built once by GetTableSchema and read through Schema, lists nineteen columns in a
' fixed order; the typed properties read and write row values through GetColumnValue and
' SetColumnValue, keyed by the names in the Columns structure. Nullable integer, date and boolean
' columns each get a property that returns a fixed fallback when the column is null, plus a
' matching HasValue property for reading or clearing the null. The shared Insert and Update
' methods fill every column from their arguments and then call Save with the current user name.
' The XxxColumn accessors at the end return schema columns by position, so they depend on the
' order in which GetTableSchema adds the columns.
Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
''' <summary>
''' ActiveRecord class which wraps the A_FichaAlunoApoio table.
''' </summary>
<Serializable()> _
Public Class FichaAlunoApoio
    Inherits ActiveRecord(Of FichaAlunoApoio)
#Region ".ctors and Default Settings"

    ''' <summary>
    ''' Creates an unsaved record. The schema is built first so that SetDefaults has a column list
    ''' to work on. MarkNew then flags the object so that a later Save inserts a row instead of
    ''' updating one.
    ''' </summary>
    Public Sub New()
        SetSQLProps()
        InitSetDefaults()
        MarkNew()
    End Sub

    ''' <summary>
    ''' Creates an unsaved record but lets the caller choose between database defaults and no
    ''' defaults at all. The code-side defaults from SetDefaults are not applied on either path.
    ''' </summary>
    Public Sub New(ByVal useDatabaseDefaults As Boolean)
        SetSQLProps()
        ' When the flag is False, neither ForceDefaults nor SetDefaults runs, so every column
        ' keeps whatever value the base class starts with.
        If useDatabaseDefaults Then
            ForceDefaults()
        End If
        MarkNew()
    End Sub

    ''' <summary>
    ''' Keeps the default-setting step behind one private call, which the parameterless, key and
    ''' column constructors all use.
    ''' </summary>
    Private Sub InitSetDefaults()
        SetDefaults()
    End Sub

    ''' <summary>
    ''' Loads an existing row by primary key. Defaults are set before the load, so any column the
    ''' load does not fill keeps its default value. MarkNew is not called here, which leaves the new
    ''' or existing state to LoadByKey.
    ''' </summary>
    Public Sub New(ByVal keyID As Object)
        SetSQLProps()
        InitSetDefaults()
        LoadByKey(keyID)
    End Sub

    ''' <summary>
    ''' Loads a row whose named column equals the given value. The column name should be one of the
    ''' strings in the Columns structure, for example Columns.Grupo, so that it matches a column the
    ''' schema knows.
    ''' </summary>
    Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
        SetSQLProps()
        InitSetDefaults()
        LoadByParam(columnName, columnValue)
    End Sub

    ''' <summary>
    ''' Shared so that both the constructors and the lazy Schema getter can make sure the table
    ''' schema exists before it is used.
    ''' </summary>
    Protected Shared Sub SetSQLProps()
        GetTableSchema()
    End Sub

#End Region

#Region "Schema and Query Accessor"

    ''' <summary>
    ''' Gives the table schema to callers that have no instance, such as CreateQuery and the
    ''' XxxColumn accessors. The first read builds the schema if no constructor has done so yet.
    ''' </summary>
    Public Shared ReadOnly Property Schema() As TableSchema.Table
        Get
            ' Checks BaseSchema rather than IsSchemaInitialized, so the build runs only while
            ' nothing has been assigned to BaseSchema.
            If BaseSchema Is Nothing Then
                SetSQLProps()
            End If
            Return BaseSchema
        End Get
    End Property

    ''' <summary>
    ''' Describes the table once for the whole type. Each column is configured with its name,
    ''' DbType, length, nullability and key flags, then added in a set order. That order fixes the
    ''' indexes used by the XxxColumn accessors, so a new column must go at the end, or every index
    ''' after it must be shifted.
    ''' </summary>
    Private Shared Sub GetTableSchema()
        ' Guards against building and registering the schema a second time. When the schema is
        ' already initialized, this method does nothing.
        If (Not IsSchemaInitialized) Then
            'Schema declaration
            Dim schema As TableSchema.Table = New TableSchema.Table("A_FichaAlunoApoio", TableType.Table, DataService.GetInstance("SubSonicProvider"))
            ' A fresh collection is needed because the columns below are appended to it one by
            ' one.
            schema.Columns = New TableSchema.TableColumnCollection()
            ' Qualifies the table as dbo.A_FichaAlunoApoio when the provider generates SQL.
            schema.SchemaName = "dbo"
            'columns

            Dim colvarPk_FichaAlunoApoio As New TableSchema.TableColumn(schema)
            ' Position 0. The only primary key and the only non-nullable column. It is marked as
            ' auto-increment, so the database supplies the value on insert, and Insert never
            ' assigns it.
            colvarPk_FichaAlunoApoio.ColumnName = "PK_FichaAlunoApoio"
            colvarPk_FichaAlunoApoio.DataType = DbType.Int32
            colvarPk_FichaAlunoApoio.MaxLength = 0
            colvarPk_FichaAlunoApoio.AutoIncrement = True
            colvarPk_FichaAlunoApoio.IsNullable = False
            colvarPk_FichaAlunoApoio.IsPrimaryKey = True
            colvarPk_FichaAlunoApoio.IsForeignKey = False
            colvarPk_FichaAlunoApoio.IsReadOnly = False
            schema.Columns.Add(colvarPk_FichaAlunoApoio)

            ' Position 1. A nullable Int32. It is not flagged as a foreign key in this schema, so
            ' the schema carries no relation for it.
            Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
            colvarFk_Aluno.ColumnName = "FK_Aluno"
            colvarFk_Aluno.DataType = DbType.Int32
            colvarFk_Aluno.MaxLength = 0
            colvarFk_Aluno.AutoIncrement = False
            colvarFk_Aluno.IsNullable = True
            colvarFk_Aluno.IsPrimaryKey = False
            colvarFk_Aluno.IsForeignKey = False
            colvarFk_Aluno.IsReadOnly = False
            schema.Columns.Add(colvarFk_Aluno)

            ' Position 2. A nullable Int32 with the same flags as the column before it.
            Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
            colvarFk_Disciplina.ColumnName = "FK_Disciplina"
            colvarFk_Disciplina.DataType = DbType.Int32
            colvarFk_Disciplina.MaxLength = 0
            colvarFk_Disciplina.AutoIncrement = False
            colvarFk_Disciplina.IsNullable = True
            colvarFk_Disciplina.IsPrimaryKey = False
            colvarFk_Disciplina.IsForeignKey = False
            colvarFk_Disciplina.IsReadOnly = False
            schema.Columns.Add(colvarFk_Disciplina)

            ' Position 3. A nullable Int32, the last of the three integer columns whose names
            ' start with FK_.
            Dim colvarFk_ProfessorApoio As New TableSchema.TableColumn(schema)
            colvarFk_ProfessorApoio.ColumnName = "FK_ProfessorApoio"
            colvarFk_ProfessorApoio.DataType = DbType.Int32
            colvarFk_ProfessorApoio.MaxLength = 0
            colvarFk_ProfessorApoio.AutoIncrement = False
            colvarFk_ProfessorApoio.IsNullable = True
            colvarFk_ProfessorApoio.IsPrimaryKey = False
            colvarFk_ProfessorApoio.IsForeignKey = False
            colvarFk_ProfessorApoio.IsReadOnly = False
            schema.Columns.Add(colvarFk_ProfessorApoio)

            ' Position 4. A nullable AnsiString with MaxLength 150, which is the limit SubSonic
            ' uses for this column's parameter and validation.
            Dim colvarGrupo As New TableSchema.TableColumn(schema)
            colvarGrupo.ColumnName = "Grupo"
            colvarGrupo.DataType = DbType.AnsiString
            colvarGrupo.MaxLength = 150
            colvarGrupo.AutoIncrement = False
            colvarGrupo.IsNullable = True
            colvarGrupo.IsPrimaryKey = False
            colvarGrupo.IsForeignKey = False
            colvarGrupo.IsReadOnly = False
            schema.Columns.Add(colvarGrupo)

            ' Position 5. A nullable Int32 that the AnoLectivo property maps to 0 when it is null.
            Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
            colvarAnoLectivo.ColumnName = "AnoLectivo"
            colvarAnoLectivo.DataType = DbType.Int32
            colvarAnoLectivo.MaxLength = 0
            colvarAnoLectivo.AutoIncrement = False
            colvarAnoLectivo.IsNullable = True
            colvarAnoLectivo.IsPrimaryKey = False
            colvarAnoLectivo.IsForeignKey = False
            colvarAnoLectivo.IsReadOnly = False
            schema.Columns.Add(colvarAnoLectivo)

            ' Position 6. A nullable AnsiString limited to 100 characters.
            Dim colvarEstadoFicha As New TableSchema.TableColumn(schema)
            colvarEstadoFicha.ColumnName = "EstadoFicha"
            colvarEstadoFicha.DataType = DbType.AnsiString
            colvarEstadoFicha.MaxLength = 100
            colvarEstadoFicha.AutoIncrement = False
            colvarEstadoFicha.IsNullable = True
            colvarEstadoFicha.IsPrimaryKey = False
            colvarEstadoFicha.IsForeignKey = False
            colvarEstadoFicha.IsReadOnly = False
            schema.Columns.Add(colvarEstadoFicha)

            ' Positions 7, 8, 9 and 13 are nullable DateTime columns. Their properties return
            ' 1900-01-01 when the column is null.
            Dim colvarPropostoEm As New TableSchema.TableColumn(schema)
            colvarPropostoEm.ColumnName = "PropostoEm"
            colvarPropostoEm.DataType = DbType.DateTime
            colvarPropostoEm.MaxLength = 0
            colvarPropostoEm.AutoIncrement = False
            colvarPropostoEm.IsNullable = True
            colvarPropostoEm.IsPrimaryKey = False
            colvarPropostoEm.IsForeignKey = False
            colvarPropostoEm.IsReadOnly = False
            schema.Columns.Add(colvarPropostoEm)

            Dim colvarAvaliadoEm As New TableSchema.TableColumn(schema)
            colvarAvaliadoEm.ColumnName = "AvaliadoEm"
            colvarAvaliadoEm.DataType = DbType.DateTime
            colvarAvaliadoEm.MaxLength = 0
            colvarAvaliadoEm.AutoIncrement = False
            colvarAvaliadoEm.IsNullable = True
            colvarAvaliadoEm.IsPrimaryKey = False
            colvarAvaliadoEm.IsForeignKey = False
            colvarAvaliadoEm.IsReadOnly = False
            schema.Columns.Add(colvarAvaliadoEm)

            Dim colvarAceiteEm As New TableSchema.TableColumn(schema)
            colvarAceiteEm.ColumnName = "AceiteEm"
            colvarAceiteEm.DataType = DbType.DateTime
            colvarAceiteEm.MaxLength = 0
            colvarAceiteEm.AutoIncrement = False
            colvarAceiteEm.IsNullable = True
            colvarAceiteEm.IsPrimaryKey = False
            colvarAceiteEm.IsForeignKey = False
            colvarAceiteEm.IsReadOnly = False
            schema.Columns.Add(colvarAceiteEm)

            ' Positions 10, 11 and 12 are nullable AnsiString columns, each limited to 255
            ' characters.
            Dim colvarJustifcacaoProfessor As New TableSchema.TableColumn(schema)
            colvarJustifcacaoProfessor.ColumnName = "JustifcacaoProfessor"
            colvarJustifcacaoProfessor.DataType = DbType.AnsiString
            colvarJustifcacaoProfessor.MaxLength = 255
            colvarJustifcacaoProfessor.AutoIncrement = False
            colvarJustifcacaoProfessor.IsNullable = True
            colvarJustifcacaoProfessor.IsPrimaryKey = False
            colvarJustifcacaoProfessor.IsForeignKey = False
            colvarJustifcacaoProfessor.IsReadOnly = False
            schema.Columns.Add(colvarJustifcacaoProfessor)

            Dim colvarJustifcacaoDirectorTurma As New TableSchema.TableColumn(schema)
            colvarJustifcacaoDirectorTurma.ColumnName = "JustifcacaoDirectorTurma"
            colvarJustifcacaoDirectorTurma.DataType = DbType.AnsiString
            colvarJustifcacaoDirectorTurma.MaxLength = 255
            colvarJustifcacaoDirectorTurma.AutoIncrement = False
            colvarJustifcacaoDirectorTurma.IsNullable = True
            colvarJustifcacaoDirectorTurma.IsPrimaryKey = False
            colvarJustifcacaoDirectorTurma.IsForeignKey = False
            colvarJustifcacaoDirectorTurma.IsReadOnly = False
            schema.Columns.Add(colvarJustifcacaoDirectorTurma)

            Dim colvarJustifcacaoExecutivo As New TableSchema.TableColumn(schema)
            colvarJustifcacaoExecutivo.ColumnName = "JustifcacaoExecutivo"
            colvarJustifcacaoExecutivo.DataType = DbType.AnsiString
            colvarJustifcacaoExecutivo.MaxLength = 255
            colvarJustifcacaoExecutivo.AutoIncrement = False
            colvarJustifcacaoExecutivo.IsNullable = True
            colvarJustifcacaoExecutivo.IsPrimaryKey = False
            colvarJustifcacaoExecutivo.IsForeignKey = False
            colvarJustifcacaoExecutivo.IsReadOnly = False
            schema.Columns.Add(colvarJustifcacaoExecutivo)

            Dim colvarTerminadoEm As New TableSchema.TableColumn(schema)
            colvarTerminadoEm.ColumnName = "TerminadoEm"
            colvarTerminadoEm.DataType = DbType.DateTime
            colvarTerminadoEm.MaxLength = 0
            colvarTerminadoEm.AutoIncrement = False
            colvarTerminadoEm.IsNullable = True
            colvarTerminadoEm.IsPrimaryKey = False
            colvarTerminadoEm.IsForeignKey = False
            colvarTerminadoEm.IsReadOnly = False
            schema.Columns.Add(colvarTerminadoEm)

            ' Position 14. A nullable Boolean, so it holds three states: True, False or null. The
            ' property reports null as False.
            Dim colvarAprovadoExecutivo As New TableSchema.TableColumn(schema)
            colvarAprovadoExecutivo.ColumnName = "AprovadoExecutivo"
            colvarAprovadoExecutivo.DataType = DbType.Boolean
            colvarAprovadoExecutivo.MaxLength = 0
            colvarAprovadoExecutivo.AutoIncrement = False
            colvarAprovadoExecutivo.IsNullable = True
            colvarAprovadoExecutivo.IsPrimaryKey = False
            colvarAprovadoExecutivo.IsForeignKey = False
            colvarAprovadoExecutivo.IsReadOnly = False
            schema.Columns.Add(colvarAprovadoExecutivo)

            ' Positions 15 to 18 hold creation and modification stamps: two DateTime columns and
            ' two AnsiString columns of 50 characters. All four are nullable.
            Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
            colvarCreatedOn.ColumnName = "CreatedOn"
            colvarCreatedOn.DataType = DbType.DateTime
            colvarCreatedOn.MaxLength = 0
            colvarCreatedOn.AutoIncrement = False
            colvarCreatedOn.IsNullable = True
            colvarCreatedOn.IsPrimaryKey = False
            colvarCreatedOn.IsForeignKey = False
            colvarCreatedOn.IsReadOnly = False
            schema.Columns.Add(colvarCreatedOn)

            Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
            colvarCreatedBy.ColumnName = "CreatedBy"
            colvarCreatedBy.DataType = DbType.AnsiString
            colvarCreatedBy.MaxLength = 50
            colvarCreatedBy.AutoIncrement = False
            colvarCreatedBy.IsNullable = True
            colvarCreatedBy.IsPrimaryKey = False
            colvarCreatedBy.IsForeignKey = False
            colvarCreatedBy.IsReadOnly = False
            schema.Columns.Add(colvarCreatedBy)

            Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
            colvarModifiedOn.ColumnName = "ModifiedOn"
            colvarModifiedOn.DataType = DbType.DateTime
            colvarModifiedOn.MaxLength = 0
            colvarModifiedOn.AutoIncrement = False
            colvarModifiedOn.IsNullable = True
            colvarModifiedOn.IsPrimaryKey = False
            colvarModifiedOn.IsForeignKey = False
            colvarModifiedOn.IsReadOnly = False
            schema.Columns.Add(colvarModifiedOn)

            Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
            colvarModifiedBy.ColumnName = "ModifiedBy"
            colvarModifiedBy.DataType = DbType.AnsiString
            colvarModifiedBy.MaxLength = 50
            colvarModifiedBy.AutoIncrement = False
            colvarModifiedBy.IsNullable = True
            colvarModifiedBy.IsPrimaryKey = False
            colvarModifiedBy.IsForeignKey = False
            colvarModifiedBy.IsReadOnly = False
            schema.Columns.Add(colvarModifiedBy)

            ' BaseSchema is assigned before the schema is registered, so the Schema getter sees a
            ' built schema from this point on.
            BaseSchema = schema
            'add this schema to the provider
            'so we can query it later
            DataService.Providers("SubSonicProvider").AddSchema("A_FichaAlunoApoio", schema)
        End If
    End Sub

#End Region

#Region "Query Accessor"
    ''' <summary>
    ''' Starts a SubSonic Query against this table. It goes through Schema, so it also works before
    ''' any instance has been created.
    ''' </summary>
    Public Shared Function CreateQuery() As Query
        Return New Query(Schema)
    End Function
#End Region

#Region "Props"

    ''' <summary>
    ''' Exposed as an XML attribute for serialization. The getter reads the value with no null
    ''' handling because the schema makes this column non-nullable.
    ''' </summary>
    <XmlAttribute("Pk_FichaAlunoApoio")> _
    Public Property Pk_FichaAlunoApoio() As Integer
        Get
            Return GetColumnValue(Of Integer)(Columns.Pk_FichaAlunoApoio)
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Pk_FichaAlunoApoio, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 when the column is null, so a stored 0 and a null look the same here. Use
    ''' Fk_AlunoHasValue to tell them apart. Setting this property always stores a non-null value.
    ''' </summary>
    <XmlAttribute("Fk_Aluno")> _
    Public Property Fk_Aluno() As Integer
        Get
            Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
            If Not result.HasValue Then
                Return 0
            End If
            Return result.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_Aluno, value)
        End Set
    End Property

    ''' <summary>
    ''' Left out of XML serialization. Reading it tells whether Fk_Aluno is non-null in the record.
    ''' Writing False clears the column to null.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fk_AlunoHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno).HasValue Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Writing True fills a null column with 0 but leaves an existing value alone. For
            ' example, if the column holds 7, setting True keeps 7. If it is null, setting True
            ' stores 0. Setting False always stores Nothing.
            Dim current As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
            If Not value Then
                SetColumnValue(Columns.Fk_Aluno, Nothing)
            ElseIf value And Not current.HasValue Then
                SetColumnValue(Columns.Fk_Aluno, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the same rules as Fk_Aluno: a null column reads as 0, and any assignment stores a
    ''' non-null integer.
    ''' </summary>
    <XmlAttribute("Fk_Disciplina")> _
    Public Property Fk_Disciplina() As Integer
        Get
            Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
            If Not result.HasValue Then
                Return 0
            End If
            Return result.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_Disciplina, value)
        End Set
    End Property

    ''' <summary>
    ''' Tells whether the column is non-null, and can clear it. Writing True stores 0 only if the
    ''' column is currently null.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fk_DisciplinaHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina).HasValue Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            Dim current As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
            If Not value Then
                SetColumnValue(Columns.Fk_Disciplina, Nothing)
            ElseIf value And Not current.HasValue Then
                SetColumnValue(Columns.Fk_Disciplina, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' A null column reads as 0. Check Fk_ProfessorApoioHasValue when 0 could also be a real stored
    ''' value.
    ''' </summary>
    <XmlAttribute("Fk_ProfessorApoio")> _
    Public Property Fk_ProfessorApoio() As Integer
        Get
            Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorApoio)
            If Not result.HasValue Then
                Return 0
            End If
            Return result.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_ProfessorApoio, value)
        End Set
    End Property

    ''' <summary>
    ''' Companion null flag. Setting False stores Nothing. Setting True on a null column stores 0,
    ''' and on a column that already holds a value it does nothing.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fk_ProfessorApoioHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorApoio).HasValue Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            Dim current As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorApoio)
            If Not value Then
                SetColumnValue(Columns.Fk_ProfessorApoio, Nothing)
            ElseIf value And Not current.HasValue Then
                SetColumnValue(Columns.Fk_ProfessorApoio, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' A string property has no HasValue companion because the String type can already carry
    ''' Nothing. Values longer than the schema's 150 characters go beyond the column's declared
    ''' size.
    ''' </summary>
    <XmlAttribute("Grupo")> _
    Public Property Grupo() As String
        Get
            Return GetColumnValue(Of String)(Columns.Grupo)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.Grupo, value)
        End Set
    End Property

    ''' <summary>
    ''' A null column reads as 0. For example, a row saved without this value reads 0, and
    ''' AnoLectivoHasValue reads False.
    ''' </summary>
    <XmlAttribute("AnoLectivo")> _
    Public Property AnoLectivo() As Integer
        Get
            Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
            If Not result.HasValue Then
                Return 0
            End If
            Return result.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.AnoLectivo, value)
        End Set
    End Property

    ''' <summary>
    ''' Setting True on a null AnoLectivo makes it 0. Setting False makes it null again.
    ''' </summary>
    <XmlIgnore()> _
    Public Property AnoLectivoHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo).HasValue Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            Dim current As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
            If Not value Then
                SetColumnValue(Columns.AnoLectivo, Nothing)
            ElseIf value And Not current.HasValue Then
                SetColumnValue(Columns.AnoLectivo, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' A plain string passthrough. The schema caps this column at 100 characters.
    ''' </summary>
    <XmlAttribute("EstadoFicha")> _
    Public Property EstadoFicha() As String
        Get
            Return GetColumnValue(Of String)(Columns.EstadoFicha)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.EstadoFicha, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns 1900-01-01 in place of a null, so callers that need to know whether a date was
    ''' really stored should check PropostoEmHasValue rather than compare against that date.
    ''' </summary>
    <XmlAttribute("PropostoEm")> _
    Public Property PropostoEm() As Date
        Get
            Dim result As Nullable(Of Date) = GetColumnValue(Of Nullable(Of Date))(Columns.PropostoEm)
            If Not result.HasValue Then
                Return New DateTime(1900, 1, 1)
            End If
            Return result.Value
        End Get
        Set(ByVal value As Date)
            SetColumnValue(Columns.PropostoEm, value)
        End Set
    End Property

    ''' <summary>
    ''' Setting True on a null PropostoEm stores 1900-01-01, the same value the getter uses as its
    ''' fallback. Afterwards the getter cannot tell that stored date from a null, but HasValue can.
    ''' </summary>
    <XmlIgnore()> _
    Public Property PropostoEmHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Date))(Columns.PropostoEm).HasValue Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            Dim current As Nullable(Of Date) = GetColumnValue(Of Nullable(Of Date))(Columns.PropostoEm)
            If Not value Then
                SetColumnValue(Columns.PropostoEm, Nothing)
            ElseIf value And Not current.HasValue Then
                SetColumnValue(Columns.PropostoEm, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Uses the same 1900-01-01 fallback as PropostoEm when the column is null.
    ''' </summary>
    <XmlAttribute("AvaliadoEm")> _
    Public Property AvaliadoEm() As Date
        Get
            Dim result As Nullable(Of Date) = GetColumnValue(Of Nullable(Of Date))(Columns.AvaliadoEm)
            If Not result.HasValue Then
                Return New DateTime(1900, 1, 1)
            End If
            Return result.Value
        End Get
        Set(ByVal value As Date)
            SetColumnValue(Columns.AvaliadoEm, value)
        End Set
    End Property

    ''' <summary>
    ''' Setting False nulls AvaliadoEm. Setting True stores 1900-01-01 only if it is currently null.
    ''' </summary>
    <XmlIgnore()> _
    Public Property AvaliadoEmHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Date))(Columns.AvaliadoEm).HasValue Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            Dim current As Nullable(Of Date) = GetColumnValue(Of Nullable(Of Date))(Columns.AvaliadoEm)
            If Not value Then
                SetColumnValue(Columns.AvaliadoEm, Nothing)
            ElseIf value And Not current.HasValue Then
                SetColumnValue(Columns.AvaliadoEm, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ''' <summary>
    ''' A null column reads as 1900-01-01. Any assigned date is stored as is, with no range check
    ''' here.
    ''' </summary>
    <XmlAttribute("AceiteEm")> _
    Public Property AceiteEm() As Date
        Get
            Dim result As Nullable(Of Date) = GetColumnValue(Of Nullable(Of Date))(Columns.AceiteEm)
            If Not result.HasValue Then
                Return New DateTime(1900, 1, 1)
            End If
            Return result.Value
        End Get
        Set(ByVal value As Date)
            SetColumnValue(Columns.AceiteEm, value)
        End Set
    End Property

    ''' <summary>
    ''' The companion null flag for AceiteEm. It follows the same fill and clear rules as the other
    ''' date flags.
    ''' </summary>
    <XmlIgnore()> _
    Public Property AceiteEmHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Date))(Columns.AceiteEm).HasValue Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            Dim current As Nullable(Of Date) = GetColumnValue(Of Nullable(Of Date))(Columns.AceiteEm)
            If Not value Then
                SetColumnValue(Columns.AceiteEm, Nothing)
            ElseIf value And Not current.HasValue Then
                SetColumnValue(Columns.AceiteEm, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ''' <summary>
    ''' A string passthrough limited by the schema to 255 characters. The column name is used
    ''' exactly as spelled in the table.
    ''' </summary>
    <XmlAttribute("JustifcacaoProfessor")> _
    Public Property JustifcacaoProfessor() As String
        Get
            Return GetColumnValue(Of String)(Columns.JustifcacaoProfessor)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.JustifcacaoProfessor, value)
        End Set
    End Property

    ''' <summary>
    ''' A string passthrough with the same 255-character schema limit as the other two justification
    ''' columns.
    ''' </summary>
    <XmlAttribute("JustifcacaoDirectorTurma")> _
    Public Property JustifcacaoDirectorTurma() As String
        Get
            Return GetColumnValue(Of String)(Columns.JustifcacaoDirectorTurma)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.JustifcacaoDirectorTurma, value)
        End Set
    End Property

    ''' <summary>
    ''' A string passthrough. It has no HasValue companion because Nothing already stands for null.
    ''' </summary>
    <XmlAttribute("JustifcacaoExecutivo")> _
    Public Property JustifcacaoExecutivo() As String
        Get
            Return GetColumnValue(Of String)(Columns.JustifcacaoExecutivo)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.JustifcacaoExecutivo, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns 1900-01-01 when the column is null. Check TerminadoEmHasValue before treating that
    ''' date as real.
    ''' </summary>
    <XmlAttribute("TerminadoEm")> _
    Public Property TerminadoEm() As Date
        Get
            Dim result As Nullable(Of Date) = GetColumnValue(Of Nullable(Of Date))(Columns.TerminadoEm)
            If Not result.HasValue Then
                Return New DateTime(1900, 1, 1)
            End If
            Return result.Value
        End Get
        Set(ByVal value As Date)
            SetColumnValue(Columns.TerminadoEm, value)
        End Set
    End Property

    ''' <summary>
    ''' Setting True on a null TerminadoEm stores 1900-01-01. Setting False always clears it.
    ''' </summary>
    <XmlIgnore()> _
    Public Property TerminadoEmHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Date))(Columns.TerminadoEm).HasValue Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            Dim current As Nullable(Of Date) = GetColumnValue(Of Nullable(Of Date))(Columns.TerminadoEm)
            If Not value Then
                SetColumnValue(Columns.TerminadoEm, Nothing)
            ElseIf value And Not current.HasValue Then
                SetColumnValue(Columns.TerminadoEm, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Null reads as False, so an unset approval and an explicit False look the same. Only
    ''' AprovadoExecutivoHasValue separates the two.
    ''' </summary>
    <XmlAttribute("AprovadoExecutivo")> _
    Public Property AprovadoExecutivo() As Boolean
        Get
            Dim result As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AprovadoExecutivo)
            If Not result.HasValue Then
                Return False
            End If
            Return result.Value
        End Get
        Set(ByVal value As Boolean)
            SetColumnValue(Columns.AprovadoExecutivo, value)
        End Set
    End Property

    ''' <summary>
    ''' Setting True on a null column stores False, not True. It only marks the column as having a
    ''' value. To record an approval, assign AprovadoExecutivo itself.
    ''' </summary>
    <XmlIgnore()> _
    Public Property AprovadoExecutivoHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Boolean))(Columns.AprovadoExecutivo).HasValue Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            Dim current As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AprovadoExecutivo)
            If Not value Then
                SetColumnValue(Columns.AprovadoExecutivo, Nothing)
            ElseIf value And Not current.HasValue Then
                SetColumnValue(Columns.AprovadoExecutivo, False)
            End If
        End Set
    End Property

    ''' <summary>
    ''' A null column reads as 1900-01-01. Insert and Update overwrite this column with whatever
    ''' date the caller passes in.
    ''' </summary>
    <XmlAttribute("CreatedOn")> _
    Public Property CreatedOn() As Date
        Get
            Dim result As Nullable(Of Date) = GetColumnValue(Of Nullable(Of Date))(Columns.CreatedOn)
            If Not result.HasValue Then
                Return New DateTime(1900, 1, 1)
            End If
            Return result.Value
        End Get
        Set(ByVal value As Date)
            SetColumnValue(Columns.CreatedOn, value)
        End Set
    End Property

    ''' <summary>
    ''' The companion null flag for CreatedOn. Setting True on a null column stores 1900-01-01.
    ''' </summary>
    <XmlIgnore()> _
    Public Property CreatedOnHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Date))(Columns.CreatedOn).HasValue Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            Dim current As Nullable(Of Date) = GetColumnValue(Of Nullable(Of Date))(Columns.CreatedOn)
            If Not value Then
                SetColumnValue(Columns.CreatedOn, Nothing)
            ElseIf value And Not current.HasValue Then
                SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ''' <summary>
    ''' A string passthrough. The schema limits it to 50 characters.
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
    ''' A null column reads as 1900-01-01, the same fallback used by the other date properties in
    ''' this class.
    ''' </summary>
    <XmlAttribute("ModifiedOn")> _
    Public Property ModifiedOn() As Date
        Get
            Dim result As Nullable(Of Date) = GetColumnValue(Of Nullable(Of Date))(Columns.ModifiedOn)
            If Not result.HasValue Then
                Return New DateTime(1900, 1, 1)
            End If
            Return result.Value
        End Get
        Set(ByVal value As Date)
            SetColumnValue(Columns.ModifiedOn, value)
        End Set
    End Property

    ''' <summary>
    ''' Setting False clears ModifiedOn. Setting True fills it with 1900-01-01 only if it is
    ''' currently null.
    ''' </summary>
    <XmlIgnore()> _
    Public Property ModifiedOnHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Date))(Columns.ModifiedOn).HasValue Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            Dim current As Nullable(Of Date) = GetColumnValue(Of Nullable(Of Date))(Columns.ModifiedOn)
            If Not value Then
                SetColumnValue(Columns.ModifiedOn, Nothing)
            ElseIf value And Not current.HasValue Then
                SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ''' <summary>
    ''' A string passthrough limited to 50 characters by the schema. It is written explicitly by
    ''' both Insert and Update.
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


#Region "Inserts and Updates"
#End Region

#Region "Shared Methods"

#Region "1 Property Selects"
#End Region

#End Region

#Region "Update PK Collections"

#End Region

#Region "Delete PK Collections"

#End Region

#Region "Columns Struct"
    ''' <summary>
    ''' Holds the database column names used as keys by GetColumnValue, SetColumnValue and
    ''' LoadByParam. The names must match the ColumnName values set in GetTableSchema exactly, for
    ''' example PK_FichaAlunoApoio with an upper-case PK.
    ''' </summary>
    Public Structure Columns
        ''' <summary>
        ''' A Visual Basic structure must declare at least one instance member, and all the other
        ''' members here are Shared.
        ''' </summary>
        Dim x As Integer
        Public Shared Pk_FichaAlunoApoio As String = "PK_FichaAlunoApoio"
        Public Shared Fk_Aluno As String = "FK_Aluno"
        Public Shared Fk_Disciplina As String = "FK_Disciplina"
        Public Shared Fk_ProfessorApoio As String = "FK_ProfessorApoio"
        Public Shared Grupo As String = "Grupo"
        Public Shared AnoLectivo As String = "AnoLectivo"
        Public Shared EstadoFicha As String = "EstadoFicha"
        Public Shared PropostoEm As String = "PropostoEm"
        Public Shared AvaliadoEm As String = "AvaliadoEm"
        Public Shared AceiteEm As String = "AceiteEm"
        Public Shared JustifcacaoProfessor As String = "JustifcacaoProfessor"
        Public Shared JustifcacaoDirectorTurma As String = "JustifcacaoDirectorTurma"
        Public Shared JustifcacaoExecutivo As String = "JustifcacaoExecutivo"
        Public Shared TerminadoEm As String = "TerminadoEm"
        Public Shared AprovadoExecutivo As String = "AprovadoExecutivo"
        Public Shared CreatedOn As String = "CreatedOn"
        Public Shared CreatedBy As String = "CreatedBy"
        Public Shared ModifiedOn As String = "ModifiedOn"
        Public Shared ModifiedBy As String = "ModifiedBy"
    End Structure

#End Region

#Region "Shared Methods"
    ''' <summary>
    ''' Builds a new record, assigns every column except the auto-increment key, and saves it as an
    ''' insert. Because the typed setters are used, every nullable column ends up non-null. For
    ''' example, passing 0 for varFk_Aluno stores 0, not null.
    ''' </summary>
    Public Shared Sub Insert(ByVal varFk_Aluno As Integer, varFk_Disciplina As Integer, varFk_ProfessorApoio As Integer, varGrupo As String, ByVal varAnoLectivo As Integer, ByVal varEstadoFicha As String, ByVal varPropostoEm As Date, ByVal varAvaliadoEm As Date, ByVal varAceiteEm As Date, ByVal varJustifcacaoProfessor As String, ByVal varJustifcacaoDirectorTurma As String, ByVal varJustifcacaoExecutivo As String, ByVal varTerminadoEm As Date, ByVal varAprovadoExecutivo As Boolean, ByVal varCreatedOn As Date, ByVal varCreatedBy As String, ByVal varModifiedOn As Date, ByVal varModifiedBy As String)
        ' The parameterless constructor runs SetDefaults and MarkNew, so the Save below inserts a
        ' row.
        Dim item As New FichaAlunoApoio()

        item.Fk_Aluno = varFk_Aluno
        item.Fk_Disciplina = varFk_Disciplina
        item.Fk_ProfessorApoio = varFk_ProfessorApoio
        item.Grupo = varGrupo
        item.AnoLectivo = varAnoLectivo
        item.EstadoFicha = varEstadoFicha
        item.PropostoEm = varPropostoEm
        item.AvaliadoEm = varAvaliadoEm
        item.AceiteEm = varAceiteEm
        item.JustifcacaoProfessor = varJustifcacaoProfessor
        item.JustifcacaoDirectorTurma = varJustifcacaoDirectorTurma
        item.JustifcacaoExecutivo = varJustifcacaoExecutivo
        item.TerminadoEm = varTerminadoEm
        item.AprovadoExecutivo = varAprovadoExecutivo
        item.CreatedOn = varCreatedOn
        item.CreatedBy = varCreatedBy
        item.ModifiedOn = varModifiedOn
        item.ModifiedBy = varModifiedBy

        ' Passes a user name to Save: inside an ASP.NET request it uses the request's user,
        ' otherwise the current thread's principal. Save receives it as the user performing the
        ' change.
        If System.Web.HttpContext.Current IsNot Nothing Then
            item.Save(System.Web.HttpContext.Current.User.Identity.Name)
        Else
            ' Outside a web request, this relies on Thread.CurrentPrincipal returning a principal
            ' with an identity.
            item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
        End If
    End Sub

    ''' <summary>
    ''' Overwrites an existing row, chosen by varPk_FichaAlunoApoio, with the values passed in.
    ''' Every column is written, so a caller that wants to keep an existing value must pass it back
    ''' in. No row is loaded first.
    ''' </summary>
    Public Shared Sub Update(ByVal varPk_FichaAlunoApoio As Integer, varFk_Aluno As Integer, varFk_Disciplina As Integer, varFk_ProfessorApoio As Integer, varGrupo As String, ByVal varAnoLectivo As Integer, ByVal varEstadoFicha As String, ByVal varPropostoEm As Date, ByVal varAvaliadoEm As Date, ByVal varAceiteEm As Date, ByVal varJustifcacaoProfessor As String, ByVal varJustifcacaoDirectorTurma As String, ByVal varJustifcacaoExecutivo As String, ByVal varTerminadoEm As Date, ByVal varAprovadoExecutivo As Boolean, ByVal varCreatedOn As Date, ByVal varCreatedBy As String, ByVal varModifiedOn As Date, ByVal varModifiedBy As String)
        ' Starts from a fresh object, so values are not read from the database. The record becomes
        ' an update only once IsNew is cleared below.
        Dim item As New FichaAlunoApoio()

        ' The key must be assigned so that the update targets the intended row. A key that matches
        ' no row gives an update that changes nothing.
        item.Pk_FichaAlunoApoio = varPk_FichaAlunoApoio
        item.Fk_Aluno = varFk_Aluno
        item.Fk_Disciplina = varFk_Disciplina
        item.Fk_ProfessorApoio = varFk_ProfessorApoio
        item.Grupo = varGrupo
        item.AnoLectivo = varAnoLectivo
        item.EstadoFicha = varEstadoFicha
        item.PropostoEm = varPropostoEm
        item.AvaliadoEm = varAvaliadoEm
        item.AceiteEm = varAceiteEm
        item.JustifcacaoProfessor = varJustifcacaoProfessor
        item.JustifcacaoDirectorTurma = varJustifcacaoDirectorTurma
        item.JustifcacaoExecutivo = varJustifcacaoExecutivo
        item.TerminadoEm = varTerminadoEm
        item.AprovadoExecutivo = varAprovadoExecutivo
        item.CreatedOn = varCreatedOn
        item.CreatedBy = varCreatedBy
        item.ModifiedOn = varModifiedOn
        item.ModifiedBy = varModifiedBy

        ' Without this step, the MarkNew call in the constructor would make Save run an insert
        ' instead of an update.
        item.IsNew = False

        ' Uses the same choice of user name as Insert: the web request user when there is one,
        ' otherwise the thread principal.
        If System.Web.HttpContext.Current IsNot Nothing Then
            item.Save(System.Web.HttpContext.Current.User.Identity.Name)
        Else
            item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
        End If
    End Sub

#End Region

#Region "Columns Struct"

    ''' <summary>
    ''' Table Column Schema for [Pk_FichaAlunoApoio]
    ''' </summary>
    Public Shared ReadOnly Property Pk_FichaAlunoApoioColumn() As TableSchema.TableColumn
        Get
            ' Index 0 holds PK_FichaAlunoApoio because it is the first column added in
            ' GetTableSchema. Each index below matches its column's position in that method.
            Return Schema.Columns(0)
        End Get
    End Property

    ''' <summary>
    ''' Table Column Schema for [Fk_Aluno]
    ''' </summary>
    Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
        Get
            ' Index 1 is FK_Aluno, the second column added.
            Return Schema.Columns(1)
        End Get
    End Property

    ''' <summary>
    ''' Table Column Schema for [Fk_Disciplina]
    ''' </summary>
    Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(2)
        End Get
    End Property

    ''' <summary>
    ''' Table Column Schema for [Fk_ProfessorApoio]
    ''' </summary>
    Public Shared ReadOnly Property Fk_ProfessorApoioColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(3)
        End Get
    End Property

    ''' <summary>
    ''' Table Column Schema for [Grupo]
    ''' </summary>
    Public Shared ReadOnly Property GrupoColumn() As TableSchema.TableColumn
        Get
            ' Index 4 is Grupo, the fifth column added after the key and the three integer columns
            ' whose names start with FK_.
            Return Schema.Columns(4)
        End Get
    End Property

    ''' <summary>
    ''' Table Column Schema for [AnoLectivo]
    ''' </summary>
    Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(5)
        End Get
    End Property

    ''' <summary>
    ''' Table Column Schema for [EstadoFicha]
    ''' </summary>
    Public Shared ReadOnly Property EstadoFichaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(6)
        End Get
    End Property

    ''' <summary>
    ''' Table Column Schema for [PropostoEm]
    ''' </summary>
    Public Shared ReadOnly Property PropostoEmColumn() As TableSchema.TableColumn
        Get
            ' Index 7 is PropostoEm, the first of the date columns, added after EstadoFicha at
            ' index 6.
            Return Schema.Columns(7)
        End Get
    End Property

    ''' <summary>
    ''' Table Column Schema for [AvaliadoEm]
    ''' </summary>
    Public Shared ReadOnly Property AvaliadoEmColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(8)
        End Get
    End Property

    ''' <summary>
    ''' Table Column Schema for [AceiteEm]
    ''' </summary>
    Public Shared ReadOnly Property AceiteEmColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(9)
        End Get
    End Property

    ''' <summary>
    ''' Table Column Schema for [JustifcacaoProfessor]
    ''' </summary>
    Public Shared ReadOnly Property JustifcacaoProfessorColumn() As TableSchema.TableColumn
        Get
            ' Index 10 is JustifcacaoProfessor. The three justification columns take indexes 10,
            ' 11 and 12.
            Return Schema.Columns(10)
        End Get
    End Property

    ''' <summary>
    ''' Table Column Schema for [JustifcacaoDirectorTurma]
    ''' </summary>
    Public Shared ReadOnly Property JustifcacaoDirectorTurmaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(11)
        End Get
    End Property

    ''' <summary>
    ''' Table Column Schema for [JustifcacaoExecutivo]
    ''' </summary>
    Public Shared ReadOnly Property JustifcacaoExecutivoColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(12)
        End Get
    End Property

    ''' <summary>
    ''' Table Column Schema for [TerminadoEm]
    ''' </summary>
    Public Shared ReadOnly Property TerminadoEmColumn() As TableSchema.TableColumn
        Get
            ' Index 13 is TerminadoEm, added after the three justification columns.
            Return Schema.Columns(13)
        End Get
    End Property

    ''' <summary>
    ''' Table Column Schema for [AprovadoExecutivo]
    ''' </summary>
    Public Shared ReadOnly Property AprovadoExecutivoColumn() As TableSchema.TableColumn
        Get
            ' Index 14 is AprovadoExecutivo, the only Boolean column.
            Return Schema.Columns(14)
        End Get
    End Property

    ''' <summary>
    ''' Table Column Schema for [CreatedOn]
    ''' </summary>
    Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
        Get
            ' Index 15 is CreatedOn, the first of the four stamp columns that close the schema.
            Return Schema.Columns(15)
        End Get
    End Property

    ''' <summary>
    ''' Table Column Schema for [CreatedBy]
    ''' </summary>
    Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(16)
        End Get
    End Property

    ''' <summary>
    ''' Table Column Schema for [ModifiedOn]
    ''' </summary>
    Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(17)
        End Get
    End Property

    ''' <summary>
    ''' Table Column Schema for [ModifiedBy]
    ''' </summary>
    Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
        Get
            ' Index 18 is ModifiedBy, the last of the nineteen columns. An added column would take
            ' index 19.
            Return Schema.Columns(18)
        End Get
    End Property

#End Region

End Class
End Namespace
