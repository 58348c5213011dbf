' Maps each row of the M_LinhaMatriculaModulo table to a SubSonic ActiveRecord, with a matching
' list type for sets of rows. Every constructor first calls SetSQLProps, which builds the table
' schema once, stores it in BaseSchema and registers it with the "SubSonicProvider" provider; only
' then are defaults applied or a row loaded. Each typed property reads or writes one column by
' name through GetColumnValue and SetColumnValue, using the names in the Columns structure.
' Nullable columns appear as non-nullable .NET types with a companion HasValue property, so a null
' reads as a placeholder (0, False or 1 January 1900). The DistribuicaoModulo and LinhaMatricula
' properties follow the two marked foreign keys to fetch the related record.
Imports System
Imports System.Data
Imports System.Xml.Serialization
Imports SubSonic
Imports SubSonic.Schema

Namespace DAL
''' <summary>
''' Strongly-typed collection for the LinhaMatriculaModulo class.
''' </summary>
<Serializable()> _
Partial Public Class LinhaMatriculaModuloCollection
    Inherits ActiveList(Of LinhaMatriculaModulo, LinhaMatriculaModuloCollection)
End Class


''' <summary>
''' This is an ActiveRecord class which wraps the M_LinhaMatriculaModulo table.
''' </summary>
<Serializable()> _
Partial Public Class LinhaMatriculaModulo
    Inherits ActiveRecord(Of LinhaMatriculaModulo)
#Region ".ctors and Default Settings"

    ''' <summary>
    ''' Builds a new, unsaved record: the schema comes first so SetDefaults has column definitions
    ''' to work from, and MarkNew makes a later Save insert a row instead of updating one.
    ''' </summary>
    Public Sub New()
        SetSQLProps()
        InitSetDefaults()
        MarkNew()
    End Sub

    ''' <summary>
    ''' Lets the caller choose defaults: True runs ForceDefaults, while False skips default handling
    ''' entirely, unlike the parameterless constructor, which always runs SetDefaults. The record is
    ''' marked new in both cases.
    ''' </summary>
    Public Sub New(ByVal useDatabaseDefaults As Boolean)
        SetSQLProps()
        If useDatabaseDefaults Then
            ForceDefaults()
        End If
        MarkNew()
    End Sub

    ''' <summary>
    ''' Single place where the constructors that call it apply the framework's column defaults.
    ''' </summary>
    Private Sub InitSetDefaults()
        SetDefaults()
    End Sub

    ''' <summary>
    ''' Loads an existing row by its primary key value. Defaults are set first, so they stay in
    ''' place for any column the load does not fill.
    ''' </summary>
    Public Sub New(ByVal keyID As Object)
        SetSQLProps()
        InitSetDefaults()
        LoadByKey(keyID)
    End Sub

    ''' <summary>
    ''' Loads the row whose named column equals the given value; columnName should be a database
    ''' column name such as those in the Columns structure.
    ''' </summary>
    Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
        SetSQLProps()
        InitSetDefaults()
        LoadByParam(columnName, columnValue)
    End Sub

    ''' <summary>
    ''' Safe to call repeatedly, because GetTableSchema does nothing once the schema is initialised.
    ''' </summary>
    Protected Shared Sub SetSQLProps()
        GetTableSchema()
    End Sub

#End Region

#Region "Schema and Query Accessor"

    ''' <summary>
    ''' Lazily builds the schema the first time it is read while BaseSchema is still Nothing, so
    ''' static callers such as CreateQuery work before any instance exists.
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
    ''' Columns are added in a fixed order, and the positional accessors in the controller part
    ''' (Schema.Columns(0) to Schema.Columns(12)) rely on it. Inserting, removing or reordering an
    ''' Add here shifts every later index.
    ''' </summary>
    Private Shared Sub GetTableSchema()
        If Not IsSchemaInitialized Then
            'Schema declaration
            Dim schema As TableSchema.Table = New TableSchema.Table("M_LinhaMatriculaModulo", TableType.Table, DataService.GetInstance("SubSonicProvider"))
            ' The column collection must exist before any TableColumn is added. "dbo" is the owner
            ' used when SQL is built for this table.
            schema.Columns = New TableSchema.TableColumnCollection()
            schema.SchemaName = "dbo"
            'columns

            Dim colvarPk_LinhaMatriculaModulo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' Auto-increment primary key: the database assigns the value on insert, so Insert
            ' never sets it, and Update must be given it.
            colvarPk_LinhaMatriculaModulo.ColumnName = "PK_LinhaMatriculaModulo"
            colvarPk_LinhaMatriculaModulo.DataType = DbType.Int32
            colvarPk_LinhaMatriculaModulo.MaxLength = 0
            colvarPk_LinhaMatriculaModulo.AutoIncrement = True
            colvarPk_LinhaMatriculaModulo.IsNullable = False
            colvarPk_LinhaMatriculaModulo.IsPrimaryKey = True
            colvarPk_LinhaMatriculaModulo.IsForeignKey = False
            colvarPk_LinhaMatriculaModulo.IsReadOnly = False
            schema.Columns.Add(colvarPk_LinhaMatriculaModulo)

            ' Nullable link to M_LinhaMatricula; the LinhaMatricula navigation property follows
            ' it.
            Dim colvarFk_LinhaMatricula As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarFk_LinhaMatricula.ColumnName = "FK_LinhaMatricula"
            colvarFk_LinhaMatricula.DataType = DbType.Int32
            colvarFk_LinhaMatricula.MaxLength = 0
            colvarFk_LinhaMatricula.AutoIncrement = False
            colvarFk_LinhaMatricula.IsNullable = True
            colvarFk_LinhaMatricula.IsPrimaryKey = False
            colvarFk_LinhaMatricula.IsForeignKey = True
            colvarFk_LinhaMatricula.IsReadOnly = False
            colvarFk_LinhaMatricula.ForeignKeyTableName = "M_LinhaMatricula"
            schema.Columns.Add(colvarFk_LinhaMatricula)

            ' Nullable link to M_DistribuicaoModulo; the DistribuicaoModulo navigation property
            ' follows it.
            Dim colvarFk_DistribuicaoModulo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarFk_DistribuicaoModulo.ColumnName = "FK_DistribuicaoModulo"
            colvarFk_DistribuicaoModulo.DataType = DbType.Int32
            colvarFk_DistribuicaoModulo.MaxLength = 0
            colvarFk_DistribuicaoModulo.AutoIncrement = False
            colvarFk_DistribuicaoModulo.IsNullable = True
            colvarFk_DistribuicaoModulo.IsPrimaryKey = False
            colvarFk_DistribuicaoModulo.IsForeignKey = True
            colvarFk_DistribuicaoModulo.IsReadOnly = False
            colvarFk_DistribuicaoModulo.ForeignKeyTableName = "M_DistribuicaoModulo"
            schema.Columns.Add(colvarFk_DistribuicaoModulo)

            ' Nullable double; the Nota property turns a null into 0.
            Dim colvarNota As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarNota.ColumnName = "Nota"
            colvarNota.DataType = DbType.Double
            colvarNota.MaxLength = 0
            colvarNota.AutoIncrement = False
            colvarNota.IsNullable = True
            colvarNota.IsPrimaryKey = False
            colvarNota.IsForeignKey = False
            colvarNota.IsReadOnly = False
            schema.Columns.Add(colvarNota)

            Dim colvarDataNota As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDataNota.ColumnName = "DataNota"
            colvarDataNota.DataType = DbType.DateTime
            colvarDataNota.MaxLength = 0
            colvarDataNota.AutoIncrement = False
            colvarDataNota.IsNullable = True
            colvarDataNota.IsPrimaryKey = False
            colvarDataNota.IsForeignKey = False
            colvarDataNota.IsReadOnly = False
            schema.Columns.Add(colvarDataNota)

            ' DefaultSetting records the database default expression for this audit column in the
            ' schema; the CLR property still reads a null as 1 January 1900.
            Dim colvarCreatedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCreatedOn.ColumnName = "CreatedOn"
            colvarCreatedOn.DataType = DbType.DateTime
            colvarCreatedOn.MaxLength = 0
            colvarCreatedOn.AutoIncrement = False
            colvarCreatedOn.IsNullable = True
            colvarCreatedOn.IsPrimaryKey = False
            colvarCreatedOn.IsForeignKey = False
            colvarCreatedOn.IsReadOnly = False
            colvarCreatedOn.DefaultSetting = "(getdate())"
            schema.Columns.Add(colvarCreatedOn)

            ' AnsiString with MaxLength 50, so values are limited to 50 non-Unicode characters.
            Dim colvarCreatedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCreatedBy.ColumnName = "CreatedBy"
            colvarCreatedBy.DataType = DbType.AnsiString
            colvarCreatedBy.MaxLength = 50
            colvarCreatedBy.AutoIncrement = False
            colvarCreatedBy.IsNullable = True
            colvarCreatedBy.IsPrimaryKey = False
            colvarCreatedBy.IsForeignKey = False
            colvarCreatedBy.IsReadOnly = False
            schema.Columns.Add(colvarCreatedBy)

            Dim colvarModifiedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarModifiedOn.ColumnName = "ModifiedOn"
            colvarModifiedOn.DataType = DbType.DateTime
            colvarModifiedOn.MaxLength = 0
            colvarModifiedOn.AutoIncrement = False
            colvarModifiedOn.IsNullable = True
            colvarModifiedOn.IsPrimaryKey = False
            colvarModifiedOn.IsForeignKey = False
            colvarModifiedOn.IsReadOnly = False
            ' Same database default expression as CreatedOn.
            colvarModifiedOn.DefaultSetting = "(getdate())"
            schema.Columns.Add(colvarModifiedOn)

            Dim colvarModifiedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarModifiedBy.ColumnName = "ModifiedBy"
            colvarModifiedBy.DataType = DbType.AnsiString
            colvarModifiedBy.MaxLength = 50
            colvarModifiedBy.AutoIncrement = False
            colvarModifiedBy.IsNullable = True
            colvarModifiedBy.IsPrimaryKey = False
            colvarModifiedBy.IsForeignKey = False
            colvarModifiedBy.IsReadOnly = False
            schema.Columns.Add(colvarModifiedBy)

            Dim colvarProvaRecuperacao As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarProvaRecuperacao.ColumnName = "ProvaRecuperacao"
            colvarProvaRecuperacao.DataType = DbType.Boolean
            colvarProvaRecuperacao.MaxLength = 0
            colvarProvaRecuperacao.AutoIncrement = False
            colvarProvaRecuperacao.IsNullable = True
            colvarProvaRecuperacao.IsPrimaryKey = False
            colvarProvaRecuperacao.IsForeignKey = False
            colvarProvaRecuperacao.IsReadOnly = False
            schema.Columns.Add(colvarProvaRecuperacao)

            Dim colvarNotaPorEquivalencia As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarNotaPorEquivalencia.ColumnName = "NotaPorEquivalencia"
            colvarNotaPorEquivalencia.DataType = DbType.Boolean
            colvarNotaPorEquivalencia.MaxLength = 0
            colvarNotaPorEquivalencia.AutoIncrement = False
            colvarNotaPorEquivalencia.IsNullable = True
            colvarNotaPorEquivalencia.IsPrimaryKey = False
            colvarNotaPorEquivalencia.IsForeignKey = False
            colvarNotaPorEquivalencia.IsReadOnly = False
            schema.Columns.Add(colvarNotaPorEquivalencia)

            ' Although its name starts with FK_, this column is not flagged as a foreign key and
            ' has no ForeignKeyTableName, and no navigation property exists for it; it behaves as
            ' a plain nullable integer.
            Dim colvarFk_SituacaoModulo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarFk_SituacaoModulo.ColumnName = "FK_SituacaoModulo"
            colvarFk_SituacaoModulo.DataType = DbType.Int32
            colvarFk_SituacaoModulo.MaxLength = 0
            colvarFk_SituacaoModulo.AutoIncrement = False
            colvarFk_SituacaoModulo.IsNullable = True
            colvarFk_SituacaoModulo.IsPrimaryKey = False
            colvarFk_SituacaoModulo.IsForeignKey = False
            colvarFk_SituacaoModulo.IsReadOnly = False
            schema.Columns.Add(colvarFk_SituacaoModulo)

            Dim colvarDataSituacaoModulo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDataSituacaoModulo.ColumnName = "DataSituacaoModulo"
            colvarDataSituacaoModulo.DataType = DbType.DateTime
            colvarDataSituacaoModulo.MaxLength = 0
            colvarDataSituacaoModulo.AutoIncrement = False
            colvarDataSituacaoModulo.IsNullable = True
            colvarDataSituacaoModulo.IsPrimaryKey = False
            colvarDataSituacaoModulo.IsForeignKey = False
            colvarDataSituacaoModulo.IsReadOnly = False
            schema.Columns.Add(colvarDataSituacaoModulo)

            ' Once BaseSchema is set, the Schema property stops rebuilding, and registering the
            ' schema under the table name lets provider-level queries resolve this table.
            BaseSchema = schema
            'add this schema to the provider
            'so we can query it later
            DataService.Providers("SubSonicProvider").AddSchema("M_LinhaMatriculaModulo", schema)
        End If
    End Sub

    ''' <summary>
    ''' Reading Schema here builds the schema first if needed, so the query always has column
    ''' definitions.
    ''' </summary>
    Public Shared Function CreateQuery() As Query
        Return New Query(Schema)
    End Function

#End Region

#Region "Props"

    ''' <summary>
    ''' The key column is not nullable, so it has no HasValue companion and reads straight as an
    ''' Integer.
    ''' </summary>
    <XmlAttribute("Pk_LinhaMatriculaModulo")> _
    Public Property Pk_LinhaMatriculaModulo() As Integer
        Get
            Return GetColumnValue(Of Integer)(Columns.Pk_LinhaMatriculaModulo)
        End Get
        Set(value As Integer)
            SetColumnValue(Columns.Pk_LinhaMatriculaModulo, value)
        End Set
    End Property

    ''' <summary>
    ''' Returning Nothing from an Integer property yields 0, so a null column and a stored 0 read
    ''' the same; for example, a row with FK_LinhaMatricula null returns 0. Use
    ''' Fk_LinhaMatriculaHasValue to tell them apart.
    ''' </summary>
    <XmlAttribute("Fk_LinhaMatricula")> _
    Public Property Fk_LinhaMatricula() As Integer
        Get
            If Not GetColumnValue(Of Integer?)(Columns.Fk_LinhaMatricula) Is Nothing Then
                Return GetColumnValue(Of Integer?)(Columns.Fk_LinhaMatricula)
            Else
                Return Nothing
            End If
        End Get
        Set(value As Integer)
            ' Always stores a non-null integer; the only way to write null is to set
            ' Fk_LinhaMatriculaHasValue to False.
            SetColumnValue(Columns.Fk_LinhaMatricula, value)
        End Set
    End Property

    ''' <summary>
    ''' Setting False writes null. Setting True writes 0 only if the column is null and otherwise
    ''' keeps the current value, so a stored 7 stays 7, while a null becomes 0.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fk_LinhaMatriculaHasValue() As Boolean
        Get
            Return Not GetColumnValue(Of Integer?)(Columns.Fk_LinhaMatricula) Is Nothing
        End Get
        Set(value As Boolean)
            Dim temp = GetColumnValue(Of Integer?)(Columns.Fk_LinhaMatricula)
            If Not value Then
                SetColumnValue(Columns.Fk_LinhaMatricula, Nothing)
            ElseIf value And (temp Is Nothing) Then
                SetColumnValue(Columns.Fk_LinhaMatricula, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same null handling as Fk_LinhaMatricula: a null reads as 0, and the DistribuicaoModulo
    ''' getter then searches with that 0.
    ''' </summary>
    <XmlAttribute("Fk_DistribuicaoModulo")> _
    Public Property Fk_DistribuicaoModulo() As Integer
        Get
            If Not GetColumnValue(Of Integer?)(Columns.Fk_DistribuicaoModulo) Is Nothing Then
                Return GetColumnValue(Of Integer?)(Columns.Fk_DistribuicaoModulo)
            Else
                Return Nothing
            End If
        End Get
        Set(value As Integer)
            SetColumnValue(Columns.Fk_DistribuicaoModulo, value)
        End Set
    End Property

    ''' <summary>
    ''' False clears the column; True fills in 0 only when the column is currently null.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fk_DistribuicaoModuloHasValue() As Boolean
        Get
            Return Not GetColumnValue(Of Integer?)(Columns.Fk_DistribuicaoModulo) Is Nothing
        End Get
        Set(value As Boolean)
            Dim temp = GetColumnValue(Of Integer?)(Columns.Fk_DistribuicaoModulo)
            If Not value Then
                SetColumnValue(Columns.Fk_DistribuicaoModulo, Nothing)
            ElseIf value And (temp Is Nothing) Then
                SetColumnValue(Columns.Fk_DistribuicaoModulo, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' A null mark reads as 0.0, indistinguishable from a real zero unless NotaHasValue is checked.
    ''' </summary>
    <XmlAttribute("Nota")> _
    Public Property Nota() As Double
        Get
            If Not GetColumnValue(Of Double?)(Columns.Nota) Is Nothing Then
                Return GetColumnValue(Of Double?)(Columns.Nota)
            Else
                Return Nothing
            End If
        End Get
        Set(value As Double)
            SetColumnValue(Columns.Nota, value)
        End Set
    End Property

    ''' <summary>
    ''' True turns a null mark into 0 and keeps an existing mark unchanged.
    ''' </summary>
    <XmlIgnore()> _
    Public Property NotaHasValue() As Boolean
        Get
            Return Not GetColumnValue(Of Double?)(Columns.Nota) Is Nothing
        End Get
        Set(value As Boolean)
            Dim temp = GetColumnValue(Of Double?)(Columns.Nota)
            If Not value Then
                SetColumnValue(Columns.Nota, Nothing)
            ElseIf value And (temp Is Nothing) Then
                SetColumnValue(Columns.Nota, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' A null date reads as 1 January 1900, not DateTime.MinValue; callers that compare dates
    ''' should check DataNotaHasValue first.
    ''' </summary>
    <XmlAttribute("DataNota")> _
    Public Property DataNota() As DateTime
        Get
            If Not GetColumnValue(Of DateTime?)(Columns.DataNota) Is Nothing Then
                Return GetColumnValue(Of DateTime?)(Columns.DataNota)
            Else
                Return New DateTime(1900, 1, 1)
            End If
        End Get
        Set(value As DateTime)
            SetColumnValue(Columns.DataNota, value)
        End Set
    End Property

    ''' <summary>
    ''' True puts the 1 January 1900 placeholder in a null column, the same value the getter reports
    ''' for null.
    ''' </summary>
    <XmlIgnore()> _
    Public Property DataNotaHasValue() As Boolean
        Get
            Return Not GetColumnValue(Of DateTime?)(Columns.DataNota) Is Nothing
        End Get
        Set(value As Boolean)
            Dim temp = GetColumnValue(Of DateTime?)(Columns.DataNota)
            If Not value Then
                SetColumnValue(Columns.DataNota, Nothing)
            ElseIf value And (temp Is Nothing) Then
                SetColumnValue(Columns.DataNota, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ''' <summary>
    ''' A null creation date reads as 1 January 1900.
    ''' </summary>
    <XmlAttribute("CreatedOn")> _
    Public Property CreatedOn() As DateTime
        Get
            If Not GetColumnValue(Of DateTime?)(Columns.CreatedOn) Is Nothing Then
                Return GetColumnValue(Of DateTime?)(Columns.CreatedOn)
            Else
                Return New DateTime(1900, 1, 1)
            End If
        End Get
        Set(value As DateTime)
            SetColumnValue(Columns.CreatedOn, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property CreatedOnHasValue() As Boolean
        Get
            Return Not GetColumnValue(Of DateTime?)(Columns.CreatedOn) Is Nothing
        End Get
        Set(value As Boolean)
            Dim temp = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
            If Not value Then
                SetColumnValue(Columns.CreatedOn, Nothing)
            ElseIf value And (temp Is Nothing) Then
                SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ''' <summary>
    ''' String columns need no HasValue companion, because Nothing passes through in both
    ''' directions.
    ''' </summary>
    <XmlAttribute("CreatedBy")> _
    Public Property CreatedBy() As String
        Get
            Return GetColumnValue(Of String)(Columns.CreatedBy)
        End Get
        Set(value As String)
            SetColumnValue(Columns.CreatedBy, value)
        End Set
    End Property

    ''' <summary>
    ''' A null modification date reads as 1 January 1900.
    ''' </summary>
    <XmlAttribute("ModifiedOn")> _
    Public Property ModifiedOn() As DateTime
        Get
            If Not GetColumnValue(Of DateTime?)(Columns.ModifiedOn) Is Nothing Then
                Return GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
            Else
                Return New DateTime(1900, 1, 1)
            End If
        End Get
        Set(value As DateTime)
            SetColumnValue(Columns.ModifiedOn, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property ModifiedOnHasValue() As Boolean
        Get
            Return Not GetColumnValue(Of DateTime?)(Columns.ModifiedOn) Is Nothing
        End Get
        Set(value As Boolean)
            Dim temp = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
            If Not value Then
                SetColumnValue(Columns.ModifiedOn, Nothing)
            ElseIf value And (temp Is Nothing) Then
                SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    <XmlAttribute("ModifiedBy")> _
    Public Property ModifiedBy() As String
        Get
            Return GetColumnValue(Of String)(Columns.ModifiedBy)
        End Get
        Set(value As String)
            SetColumnValue(Columns.ModifiedBy, value)
        End Set
    End Property

    ''' <summary>
    ''' A null flag reads as False, the same as a stored False.
    ''' </summary>
    <XmlAttribute("ProvaRecuperacao")> _
    Public Property ProvaRecuperacao() As Boolean
        Get
            If Not GetColumnValue(Of Boolean?)(Columns.ProvaRecuperacao) Is Nothing Then
                Return GetColumnValue(Of Boolean?)(Columns.ProvaRecuperacao)
            Else
                Return Nothing
            End If
        End Get
        Set(value As Boolean)
            SetColumnValue(Columns.ProvaRecuperacao, value)
        End Set
    End Property

    ''' <summary>
    ''' True stores False in a null column, so the flag becomes explicitly False rather than
    ''' unknown.
    ''' </summary>
    <XmlIgnore()> _
    Public Property ProvaRecuperacaoHasValue() As Boolean
        Get
            Return Not GetColumnValue(Of Boolean?)(Columns.ProvaRecuperacao) Is Nothing
        End Get
        Set(value As Boolean)
            Dim temp = GetColumnValue(Of Boolean?)(Columns.ProvaRecuperacao)
            If Not value Then
                SetColumnValue(Columns.ProvaRecuperacao, Nothing)
            ElseIf value And (temp Is Nothing) Then
                SetColumnValue(Columns.ProvaRecuperacao, False)
            End If
        End Set
    End Property

    ''' <summary>
    ''' A null flag reads as False; NotaPorEquivalenciaHasValue tells a null apart from a stored
    ''' False.
    ''' </summary>
    <XmlAttribute("NotaPorEquivalencia")> _
    Public Property NotaPorEquivalencia() As Boolean
        Get
            If Not GetColumnValue(Of Boolean?)(Columns.NotaPorEquivalencia) Is Nothing Then
                Return GetColumnValue(Of Boolean?)(Columns.NotaPorEquivalencia)
            Else
                Return Nothing
            End If
        End Get
        Set(value As Boolean)
            SetColumnValue(Columns.NotaPorEquivalencia, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property NotaPorEquivalenciaHasValue() As Boolean
        Get
            Return Not GetColumnValue(Of Boolean?)(Columns.NotaPorEquivalencia) Is Nothing
        End Get
        Set(value As Boolean)
            Dim temp = GetColumnValue(Of Boolean?)(Columns.NotaPorEquivalencia)
            If Not value Then
                SetColumnValue(Columns.NotaPorEquivalencia, Nothing)
            ElseIf value And (temp Is Nothing) Then
                SetColumnValue(Columns.NotaPorEquivalencia, False)
            End If
        End Set
    End Property

    ''' <summary>
    ''' A null value reads as 0.
    ''' </summary>
    <XmlAttribute("Fk_SituacaoModulo")> _
    Public Property Fk_SituacaoModulo() As Integer
        Get
            If Not GetColumnValue(Of Integer?)(Columns.Fk_SituacaoModulo) Is Nothing Then
                Return GetColumnValue(Of Integer?)(Columns.Fk_SituacaoModulo)
            Else
                Return Nothing
            End If
        End Get
        Set(value As Integer)
            SetColumnValue(Columns.Fk_SituacaoModulo, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property Fk_SituacaoModuloHasValue() As Boolean
        Get
            Return Not GetColumnValue(Of Integer?)(Columns.Fk_SituacaoModulo) Is Nothing
        End Get
        Set(value As Boolean)
            Dim temp = GetColumnValue(Of Integer?)(Columns.Fk_SituacaoModulo)
            If Not value Then
                SetColumnValue(Columns.Fk_SituacaoModulo, Nothing)
            ElseIf value And (temp Is Nothing) Then
                SetColumnValue(Columns.Fk_SituacaoModulo, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' A null date reads as the 1 January 1900 placeholder.
    ''' </summary>
    <XmlAttribute("DataSituacaoModulo")> _
    Public Property DataSituacaoModulo() As DateTime
        Get
            If Not GetColumnValue(Of DateTime?)(Columns.DataSituacaoModulo) Is Nothing Then
                Return GetColumnValue(Of DateTime?)(Columns.DataSituacaoModulo)
            Else
                Return New DateTime(1900, 1, 1)
            End If
        End Get
        Set(value As DateTime)
            SetColumnValue(Columns.DataSituacaoModulo, value)
        End Set
    End Property

    ''' <summary>
    ''' True fills a null column with 1 January 1900 and keeps any existing date.
    ''' </summary>
    <XmlIgnore()> _
    Public Property DataSituacaoModuloHasValue() As Boolean
        Get
            Return Not GetColumnValue(Of DateTime?)(Columns.DataSituacaoModulo) Is Nothing
        End Get
        Set(value As Boolean)
            Dim temp = GetColumnValue(Of DateTime?)(Columns.DataSituacaoModulo)
            If Not value Then
                SetColumnValue(Columns.DataSituacaoModulo, Nothing)
            ElseIf value And (temp Is Nothing) Then
                SetColumnValue(Columns.DataSituacaoModulo, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each read runs a new fetch by Fk_DistribuicaoModulo, which is 0 when the column is null. The
    ''' setter reads value.Pk_DistribuicaoModulo, so value must not be Nothing, and it writes
    ''' through the literal column name "FK_DistribuicaoModulo".
    ''' </summary>
    Public Property DistribuicaoModulo() As DistribuicaoModulo
        Get
            Return ReadOnlyRecord(Of DistribuicaoModulo).FetchByID(Fk_DistribuicaoModulo)
        End Get
        Set(value As DistribuicaoModulo)
            SetColumnValue("FK_DistribuicaoModulo", value.Pk_DistribuicaoModulo)
        End Set
    End Property

    ''' <summary>
    ''' Each read runs a new fetch by Fk_LinhaMatricula, which is 0 when the column is null. The
    ''' setter needs a non-Nothing value whose Pk_LinhaMatricula becomes the stored key.
    ''' </summary>
    Public Property LinhaMatricula() As LinhaMatricula
        Get
            Return ReadOnlyRecord(Of LinhaMatricula).FetchByID(Fk_LinhaMatricula)
        End Get
        Set(value As LinhaMatricula)
            SetColumnValue("FK_LinhaMatricula", value.Pk_LinhaMatricula)
        End Set
    End Property

#End Region

End Class

End Namespace
