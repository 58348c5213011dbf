' Maps rows of the dbo.M_DistribuicaoModulo table onto a SubSonic ActiveRecord with one typed
' property per column. The table's column metadata is built once, cached in BaseSchema and
' registered with the "SubSonicProvider" provider. Every constructor and the Schema getter build
' it first, so column lookups by name work before any read or write. Nullable database columns are
' exposed as non-nullable values with HasValue companions. Navigation properties fetch linked
' records through their foreign-key values. Shared Insert and Update helpers fill a fresh instance
' and save it under the current user's identity name.
Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
'''<summary>
''' This is an ActiveRecord class which wraps the M_DistribuicaoModulo table.
'''</summary>
<Serializable()> _
Public Class DistribuicaoModulo
    Inherits ActiveRecord(Of DistribuicaoModulo)
#Region ".ctors and Default Settings"

    ''' <summary>
    ''' Creates a blank record in three steps. The schema is built first so the column-name lookups
    ''' made by the defaults step can resolve. Then the class defaults are applied. Last, the record
    ''' is marked new so that a later Save inserts a row instead of updating one.
    ''' </summary>
    Public Sub New()
        Me.SetSQLProps()
        Me.InitSetDefaults()
        MarkNew()
    End Sub

    ''' <summary>
    ''' Unlike the parameterless constructor, this one never calls SetDefaults. ForceDefaults runs
    ''' only when useDatabaseDefaults is True, so passing False leaves the columns untouched by
    ''' either defaults step. The record is still marked new.
    ''' </summary>
    Public Sub New(ByVal useDatabaseDefaults As Boolean)
        Me.SetSQLProps()
        If useDatabaseDefaults Then
            ForceDefaults()
        End If
        MarkNew()
    End Sub

    ''' <summary>
    ''' Shared by the parameterless constructor and the two loading constructors, so all three apply
    ''' defaults the same way before marking or loading.
    ''' </summary>
    Private Sub InitSetDefaults()
        SetDefaults()
    End Sub

    ''' <summary>
    ''' Loads an existing row by its primary-key value. No MarkNew call is made here, so whether the
    ''' object counts as new or existing is left to LoadByKey.
    ''' </summary>
    Public Sub New(ByVal keyID As Object)
        Me.SetSQLProps()
        Me.InitSetDefaults()
        LoadByKey(keyID)
    End Sub

    ''' <summary>
    ''' Loads by a single column/value pair. The column name is expected to be one of the strings in
    ''' the Columns structure, which are the database names.
    ''' </summary>
    Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
        Me.SetSQLProps()
        Me.InitSetDefaults()
        LoadByParam(columnName, columnValue)
    End Sub

    ''' <summary>
    ''' Can be called any number of times. After the first build, GetTableSchema returns at its
    ''' IsSchemaInitialized check, so calling this from every constructor costs only that test.
    ''' </summary>
    Protected Shared Sub SetSQLProps()
        GetTableSchema()
    End Sub
#End Region

#Region "Schema and Query Accessor"
    ''' <summary>
    ''' Builds the schema on first use when BaseSchema is still Nothing. CreateQuery and the shared
    ''' *Column accessors read through here, so they work even before any instance has been
    ''' constructed.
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
    ''' Builds the table metadata once per process. The order of the Columns.Add calls below fixes
    ''' the indexes 0 to 11 that the *Column accessors hard-code. Inserting, removing or reordering
    ''' a column here shifts every later index.
    ''' </summary>
    Private Shared Sub GetTableSchema()
        If Not IsSchemaInitialized Then
            'Schema declaration
            Dim schema As TableSchema.Table = New TableSchema.Table("M_DistribuicaoModulo", TableType.Table, DataService.GetInstance("SubSonicProvider"))
            schema.Columns = New TableSchema.TableColumnCollection
            schema.SchemaName = "dbo"
            'columns

            Dim colvarPk_DistribuicaoModulo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarPk_DistribuicaoModulo.ColumnName = "PK_DistribuicaoModulo"
            colvarPk_DistribuicaoModulo.DataType = DbType.Int32
            colvarPk_DistribuicaoModulo.MaxLength = 0
            ' Identity key: AutoIncrement together with IsPrimaryKey means the database supplies
            ' this value on insert. The Insert helper therefore never assigns it.
            colvarPk_DistribuicaoModulo.AutoIncrement = True
            colvarPk_DistribuicaoModulo.IsNullable = False
            colvarPk_DistribuicaoModulo.IsPrimaryKey = True
            colvarPk_DistribuicaoModulo.IsForeignKey = False
            colvarPk_DistribuicaoModulo.IsReadOnly = False

            schema.Columns.Add(colvarPk_DistribuicaoModulo)

            Dim colvarFk_OfertaCurricular As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarFk_OfertaCurricular.ColumnName = "FK_OfertaCurricular"
            colvarFk_OfertaCurricular.DataType = DbType.Int32
            colvarFk_OfertaCurricular.MaxLength = 0
            colvarFk_OfertaCurricular.AutoIncrement = False
            colvarFk_OfertaCurricular.IsNullable = True
            colvarFk_OfertaCurricular.IsPrimaryKey = False
            colvarFk_OfertaCurricular.IsForeignKey = True
            colvarFk_OfertaCurricular.IsReadOnly = False

            ' ForeignKeyTableName records the target table of the link. The OfertaCurricular
            ' navigation property follows this same column.
            colvarFk_OfertaCurricular.ForeignKeyTableName = "M_OfertaCurricular"
            schema.Columns.Add(colvarFk_OfertaCurricular)

            Dim colvarFk_ModuloCurricular As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarFk_ModuloCurricular.ColumnName = "FK_ModuloCurricular"
            colvarFk_ModuloCurricular.DataType = DbType.Int32
            colvarFk_ModuloCurricular.MaxLength = 0
            colvarFk_ModuloCurricular.AutoIncrement = False
            colvarFk_ModuloCurricular.IsNullable = True
            colvarFk_ModuloCurricular.IsPrimaryKey = False
            colvarFk_ModuloCurricular.IsForeignKey = True
            colvarFk_ModuloCurricular.IsReadOnly = False

            colvarFk_ModuloCurricular.ForeignKeyTableName = "C_ModuloCurricular"
            schema.Columns.Add(colvarFk_ModuloCurricular)

            Dim colvarOrdem As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarOrdem.ColumnName = "Ordem"
            colvarOrdem.DataType = DbType.Int32
            colvarOrdem.MaxLength = 0
            colvarOrdem.AutoIncrement = False
            colvarOrdem.IsNullable = True
            colvarOrdem.IsPrimaryKey = False
            colvarOrdem.IsForeignKey = False
            colvarOrdem.IsReadOnly = False

            schema.Columns.Add(colvarOrdem)

            Dim colvarPrecedencia As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarPrecedencia.ColumnName = "Precedencia"
            colvarPrecedencia.DataType = DbType.Int32
            colvarPrecedencia.MaxLength = 0
            colvarPrecedencia.AutoIncrement = False
            colvarPrecedencia.IsNullable = True
            colvarPrecedencia.IsPrimaryKey = False
            ' Precedencia is flagged as a foreign key to C_ModuloCurricular, the same table
            ' FK_ModuloCurricular points at. A row can therefore reference two modules, and
            ' ModuloCurricularToPrecedencia follows this second link.
            colvarPrecedencia.IsForeignKey = True
            colvarPrecedencia.IsReadOnly = False

            colvarPrecedencia.ForeignKeyTableName = "C_ModuloCurricular"
            schema.Columns.Add(colvarPrecedencia)

            Dim colvarNumero As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarNumero.ColumnName = "Numero"
            colvarNumero.DataType = DbType.Int32
            colvarNumero.MaxLength = 0
            colvarNumero.AutoIncrement = False
            colvarNumero.IsNullable = True
            colvarNumero.IsPrimaryKey = False
            colvarNumero.IsForeignKey = False
            colvarNumero.IsReadOnly = False

            schema.Columns.Add(colvarNumero)

            Dim colvarCargaHoraria As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCargaHoraria.ColumnName = "CargaHoraria"
            colvarCargaHoraria.DataType = DbType.Double
            colvarCargaHoraria.MaxLength = 0
            colvarCargaHoraria.AutoIncrement = False
            colvarCargaHoraria.IsNullable = True
            colvarCargaHoraria.IsPrimaryKey = False
            colvarCargaHoraria.IsForeignKey = False
            colvarCargaHoraria.IsReadOnly = False

            schema.Columns.Add(colvarCargaHoraria)

            Dim colvarCreatedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCreatedOn.ColumnName = "CreatedOn"
            colvarCreatedOn.DataType = DbType.DateTime
            colvarCreatedOn.MaxLength = 0
            colvarCreatedOn.AutoIncrement = False
            colvarCreatedOn.IsNullable = True
            colvarCreatedOn.IsPrimaryKey = False
            colvarCreatedOn.IsForeignKey = False
            colvarCreatedOn.IsReadOnly = False
            ' DefaultSetting only carries the server-side default expression as text. The
            ' CreatedOn getter does not use it and falls back to its own fixed sentinel date when
            ' the value is null.
            colvarCreatedOn.DefaultSetting = "(getdate())"
            schema.Columns.Add(colvarCreatedOn)

            Dim colvarCreatedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCreatedBy.ColumnName = "CreatedBy"
            ' AnsiString with MaxLength 50 describes a non-Unicode text column holding at most 50
            ' characters.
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

            Dim colvarCargaHorariaTempos As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCargaHorariaTempos.ColumnName = "CargaHorariaTempos"
            colvarCargaHorariaTempos.DataType = DbType.Double
            colvarCargaHorariaTempos.MaxLength = 0
            colvarCargaHorariaTempos.AutoIncrement = False
            colvarCargaHorariaTempos.IsNullable = True
            colvarCargaHorariaTempos.IsPrimaryKey = False
            colvarCargaHorariaTempos.IsForeignKey = False
            colvarCargaHorariaTempos.IsReadOnly = False

            schema.Columns.Add(colvarCargaHorariaTempos)

            ' BaseSchema is assigned before the provider registration. The Schema getter decides
            ' whether to rebuild by testing BaseSchema, not by testing the registration.
            BaseSchema = schema
            'add this schema to the provider
            'so we can query it later
            DataService.Providers("SubSonicProvider").AddSchema("M_DistribuicaoModulo", schema)
        End If
    End Sub

    ''' <summary>
    ''' Goes through the Schema property rather than BaseSchema, so asking for a query also triggers
    ''' the schema build when needed.
    ''' </summary>
    Public Shared Function CreateQuery() As Query
        Return New Query(Schema)
    End Function
#End Region

#Region "Props"

    <XmlAttribute("Pk_DistribuicaoModulo")> _
    Public Property Pk_DistribuicaoModulo() As Integer
        Get
            ' The key is read as a plain Integer, with no HasValue companion, because the column
            ' is declared non-nullable.
            Return GetColumnValue(Of Integer)(Columns.Pk_DistribuicaoModulo)
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Pk_DistribuicaoModulo, value)
        End Set
    End Property

    <XmlAttribute("Fk_OfertaCurricular")> _
    Public Property Fk_OfertaCurricular() As Integer
        Get
            ' A NULL column reads back as 0. For example, a row whose FK_OfertaCurricular is NULL
            ' returns 0, exactly like a row storing 0. Use Fk_OfertaCurricularHasValue to tell the
            ' two apart. The setter always writes a non-null Integer, so only the HasValue setter
            ' can put NULL back.
            Dim ret As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaCurricular)
            If ret.HasValue Then
                Return ret.Value
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_OfertaCurricular, value)
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps the HasValue flags out of serialized XML. A null column is therefore
    ''' serialized as its fallback value, 0, through the attribute-mapped property.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fk_OfertaCurricularHasValue() As Boolean
        Get
            Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaCurricular).HasValue
        End Get
        Set(ByVal value As Boolean)
            ' Worked cases for the setter. Setting False writes Nothing, which stores NULL.
            ' Setting True when the column is NULL writes 0. Setting True when the column already
            ' holds 42 leaves 42 unchanged.
            Dim ret As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaCurricular)
            If Not value Then
                SetColumnValue(Columns.Fk_OfertaCurricular, Nothing)
            ElseIf value And Not ret.HasValue Then
                SetColumnValue(Columns.Fk_OfertaCurricular, 0)
            End If
        End Set
    End Property
    <XmlAttribute("Fk_ModuloCurricular")> _
    Public Property Fk_ModuloCurricular() As Integer
        Get
            ' Same null-to-0 rule. Because the ModuloCurricular navigation property fetches by
            ' this value, a NULL key leads to a fetch for ID 0.
            Dim ret As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ModuloCurricular)
            If ret.HasValue Then
                Return ret.Value
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_ModuloCurricular, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property Fk_ModuloCurricularHasValue() As Boolean
        Get
            Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ModuloCurricular).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim ret As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ModuloCurricular)
            If Not value Then
                SetColumnValue(Columns.Fk_ModuloCurricular, Nothing)
            ElseIf value And Not ret.HasValue Then
                SetColumnValue(Columns.Fk_ModuloCurricular, 0)
            End If
        End Set
    End Property
    <XmlAttribute("Ordem")> _
    Public Property Ordem() As Integer
        Get
            ' Ordem follows the same rule: NULL reads as 0. Check OrdemHasValue to know whether
            ' the order was ever set.
            Dim ret As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
            If ret.HasValue Then
                Return ret.Value
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Ordem, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property OrdemHasValue() As Boolean
        Get
            Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim ret As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
            If Not value Then
                SetColumnValue(Columns.Ordem, Nothing)
            ElseIf value And Not ret.HasValue Then
                SetColumnValue(Columns.Ordem, 0)
            End If
        End Set
    End Property
    <XmlAttribute("Precedencia")> _
    Public Property Precedencia() As Integer
        Get
            ' This value also drives ModuloCurricularToPrecedencia, so a NULL Precedencia makes
            ' that property fetch module ID 0.
            Dim ret As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Precedencia)
            If ret.HasValue Then
                Return ret.Value
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Precedencia, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property PrecedenciaHasValue() As Boolean
        Get
            Return GetColumnValue(Of Nullable(Of Integer))(Columns.Precedencia).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim ret As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Precedencia)
            If Not value Then
                SetColumnValue(Columns.Precedencia, Nothing)
            ElseIf value And Not ret.HasValue Then
                SetColumnValue(Columns.Precedencia, 0)
            End If
        End Set
    End Property
    <XmlAttribute("Numero")> _
    Public Property Numero() As Integer
        Get
            ' Numero also reads NULL as 0. NumeroHasValue is the only way to tell it apart from a
            ' stored zero.
            Dim ret As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
            If ret.HasValue Then
                Return ret.Value
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Numero, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property NumeroHasValue() As Boolean
        Get
            Return GetColumnValue(Of Nullable(Of Integer))(Columns.Numero).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim ret As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
            If Not value Then
                SetColumnValue(Columns.Numero, Nothing)
            ElseIf value And Not ret.HasValue Then
                SetColumnValue(Columns.Numero, 0)
            End If
        End Set
    End Property
    <XmlAttribute("CargaHoraria")> _
    Public Property CargaHoraria() As Double
        Get
            ' Double columns follow the same pattern, so a NULL CargaHoraria reads as 0.0.
            Dim ret As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CargaHoraria)
            If ret.HasValue Then
                Return ret.Value
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Double)
            SetColumnValue(Columns.CargaHoraria, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property CargaHorariaHasValue() As Boolean
        Get
            Return GetColumnValue(Of Nullable(Of Double))(Columns.CargaHoraria).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim ret As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CargaHoraria)
            If Not value Then
                SetColumnValue(Columns.CargaHoraria, Nothing)
            ElseIf value And Not ret.HasValue Then
                SetColumnValue(Columns.CargaHoraria, 0)
            End If
        End Set
    End Property
    <XmlAttribute("CreatedOn")> _
    Public Property CreatedOn() As DateTime
        Get
            ' A NULL date reads as a fixed sentinel DateTime built by this getter, not
            ' DateTime.MinValue. Callers should compare against that sentinel or check
            ' CreatedOnHasValue.
            Dim ret As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
            If ret.HasValue Then
                Return ret.Value
            Else
                Return New DateTime(1900, 1, 1)
            End If
        End Get
        Set(ByVal value As DateTime)
            SetColumnValue(Columns.CreatedOn, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property CreatedOnHasValue() As Boolean
        Get
            Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim ret As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
            If Not value Then
                SetColumnValue(Columns.CreatedOn, Nothing)
            ElseIf value And Not ret.HasValue Then
                ' Setting True on a NULL column stores the same sentinel the getter returns.
                ' CreatedOn therefore reads the same before and after, but the column is no longer
                ' NULL.
                SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property
    <XmlAttribute("CreatedBy")> _
    Public Property CreatedBy() As String
        Get
            ' Returned as stored, which may be Nothing. There is no HasValue companion because a
            ' String can already carry null.
            Return GetColumnValue(Of String)(Columns.CreatedBy)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.CreatedBy, value)
        End Set
    End Property
    <XmlAttribute("ModifiedOn")> _
    Public Property ModifiedOn() As DateTime
        Get
            ' Same sentinel rule as CreatedOn: a NULL ModifiedOn reads as the fixed date built
            ' here.
            Dim ret As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
            If ret.HasValue Then
                Return ret.Value
            Else
                Return New DateTime(1900, 1, 1)
            End If
        End Get
        Set(ByVal value As DateTime)
            SetColumnValue(Columns.ModifiedOn, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property ModifiedOnHasValue() As Boolean
        Get
            Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim ret As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
            If Not value Then
                SetColumnValue(Columns.ModifiedOn, Nothing)
            ElseIf value And Not ret.HasValue Then
                SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property
    <XmlAttribute("ModifiedBy")> _
    Public Property ModifiedBy() As String
        Get
            ' Like CreatedBy, this may be Nothing. Both audit names are limited to 50 characters
            ' by the schema.
            Return GetColumnValue(Of String)(Columns.ModifiedBy)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.ModifiedBy, value)
        End Set
    End Property
    <XmlAttribute("CargaHorariaTempos")> _
    Public Property CargaHorariaTempos() As Double
        Get
            ' CargaHorariaTempos, the second Double column, also reads NULL as 0.0.
            ' CargaHorariaTemposHasValue distinguishes the two cases.
            Dim ret As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CargaHorariaTempos)
            If ret.HasValue Then
                Return ret.Value
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Double)
            SetColumnValue(Columns.CargaHorariaTempos, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property CargaHorariaTemposHasValue() As Boolean
        Get
            Return GetColumnValue(Of Nullable(Of Double))(Columns.CargaHorariaTempos).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim ret As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CargaHorariaTempos)
            If Not value Then
                SetColumnValue(Columns.CargaHorariaTempos, Nothing)
            ElseIf value And Not ret.HasValue Then
                SetColumnValue(Columns.CargaHorariaTempos, 0)
            End If
        End Set
    End Property

#End Region

#Region "ForeignKey Properties"

    ''' <summary>
    ''' Returns a LinhaMatriculaModuloCollection collection from the LinhaMatriculaModulo table by the Fk_DistribuicaoModulo
    ''' </summary>
    Public Function LinhaMatriculaModuloRecords() As LinhaMatriculaModuloCollection
        ' Builds a new collection filtered where its Fk_DistribuicaoModulo equals this record's
        ' key, then loads it immediately. A fresh collection is built and loaded on every call,
        ' and nothing is cached on this object.
        Return (New LinhaMatriculaModuloCollection).Where(LinhaMatriculaModulo.Columns.Fk_DistribuicaoModulo, Pk_DistribuicaoModulo).Load
    End Function

    ''' <summary>
    ''' Returns a ModuloCurricular ActiveRecord object related to this DistribuicaoModulo
    ''' 
    ''' </summary>
    Public Property ModuloCurricular() As ModuloCurricular
        Get
            ' Fetches the module by Fk_ModuloCurricular each time the property is read. Since a
            ' NULL key reads as 0, an unset link results in a fetch for ID 0.
            Return ModuloCurricular.FetchByID(Fk_ModuloCurricular)
        End Get
        Set(ByVal value As ModuloCurricular)
            ' Only the passed module's key is copied into FK_ModuloCurricular, and the module
            ' object itself is not saved. Passing Nothing raises a NullReferenceException because
            ' Pk_ModuloCurricular is read from it. The literal column name must stay equal to
            ' Columns.Fk_ModuloCurricular.
            SetColumnValue("FK_ModuloCurricular", value.Pk_ModuloCurricular)
        End Set
    End Property
    ''' <summary>
    ''' Returns a ModuloCurricular ActiveRecord object related to this DistribuicaoModulo
    ''' 
    ''' </summary>
    Public Property ModuloCurricularToPrecedencia() As ModuloCurricular
        Get
            ' Reads the module named by the Precedencia column, not FK_ModuloCurricular. This
            ' gives the second, independent link into the same table.
            Return ModuloCurricular.FetchByID(Precedencia)
        End Get
        Set(ByVal value As ModuloCurricular)
            ' Writes the given module's key into Precedencia. As with the other navigation
            ' setters, Nothing throws and no save happens.
            SetColumnValue("Precedencia", value.Pk_ModuloCurricular)
        End Set
    End Property   'Precedencia
    ''' <summary>
    ''' Returns a OfertaCurricular ActiveRecord object related to this DistribuicaoModulo
    ''' 
    ''' </summary>
    Public Property OfertaCurricular() As OfertaCurricular
        Get
            ' Fetches the offering by Fk_OfertaCurricular. A NULL key reads as 0 and leads to a
            ' fetch for ID 0.
            Return OfertaCurricular.FetchByID(Fk_OfertaCurricular)
        End Get
        Set(ByVal value As OfertaCurricular)
            ' Stores only Pk_OfertaCurricular into FK_OfertaCurricular, using the literal database
            ' column name.
            SetColumnValue("FK_OfertaCurricular", value.Pk_OfertaCurricular)
        End Set
    End Property

#End Region

#Region "Helpers"
    '''<summary>
    ''' Inserts a record, can be used with the Object Data Source
    '''</summary>
    Public Overloads Shared Sub Insert(ByVal varFk_OfertaCurricular As Integer, ByVal varFk_ModuloCurricular As Integer, ByVal varOrdem As Integer, ByVal varPrecedencia As Integer, ByVal varNumero As Integer, ByVal varCargaHoraria As Double, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String, ByVal varCargaHorariaTempos As Double)
        ' Every column is assigned through its non-null setter, so an argument of 0 stores 0, not
        ' NULL. The primary key is left unset for the database identity to fill in. The audit
        ' columns take the caller's values as given.
        Dim item As New DistribuicaoModulo()
        item.Fk_OfertaCurricular = varFk_OfertaCurricular
        item.Fk_ModuloCurricular = varFk_ModuloCurricular
        item.Ordem = varOrdem
        item.Precedencia = varPrecedencia
        item.Numero = varNumero
        item.CargaHoraria = varCargaHoraria
        item.CreatedOn = varCreatedOn
        item.CreatedBy = varCreatedBy
        item.ModifiedOn = varModifiedOn
        item.ModifiedBy = varModifiedBy
        item.CargaHorariaTempos = varCargaHorariaTempos
        ' The user name given to Save comes from the web request's user when an HTTP context
        ' exists. Otherwise it comes from the current thread's principal, for example in a batch
        ' process.
        If Web.HttpContext.Current IsNot Nothing Then
            item.Save(Web.HttpContext.Current.User.Identity.Name)
        Else
            item.Save(Threading.Thread.CurrentPrincipal.Identity.Name)
        End If

    End Sub

    '''<summary>
    ''' Updates a record, can be used with the Object Data Source
    '''</summary>
    Public Overloads Shared Sub Update(ByVal varPk_DistribuicaoModulo As Integer, ByVal varFk_OfertaCurricular As Integer, ByVal varFk_ModuloCurricular As Integer, ByVal varOrdem As Integer, ByVal varPrecedencia As Integer, ByVal varNumero As Integer, ByVal varCargaHoraria As Double, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String, ByVal varCargaHorariaTempos As Double)
        ' Writes the row without reading it first, so every column is overwritten with the
        ' arguments. That includes CreatedOn and CreatedBy, so callers must pass the existing
        ' values to keep them.
        Dim item As New DistribuicaoModulo()
        item.Pk_DistribuicaoModulo = varPk_DistribuicaoModulo
        item.Fk_OfertaCurricular = varFk_OfertaCurricular
        item.Fk_ModuloCurricular = varFk_ModuloCurricular
        item.Ordem = varOrdem
        item.Precedencia = varPrecedencia
        item.Numero = varNumero
        item.CargaHoraria = varCargaHoraria
        item.CreatedOn = varCreatedOn
        item.CreatedBy = varCreatedBy
        item.ModifiedOn = varModifiedOn
        item.ModifiedBy = varModifiedBy
        item.CargaHorariaTempos = varCargaHorariaTempos
        ' The constructor marked the item new. Clearing IsNew after the assignments makes Save
        ' update the row keyed by varPk_DistribuicaoModulo instead of inserting a new one.
        item.IsNew = False
        If Web.HttpContext.Current IsNot Nothing Then
            item.Save(Web.HttpContext.Current.User.Identity.Name)
        Else
            item.Save(Threading.Thread.CurrentPrincipal.Identity.Name)
        End If
    End Sub

#End Region

#Region "Columns Struct"
    Public Shared ReadOnly Property Pk_DistribuicaoModuloColumn() As TableSchema.TableColumn
        Get
            ' Index 0 corresponds to the first column added in GetTableSchema. Each accessor below
            ' pairs a fixed index with that Add order.
            Return Schema.Columns(0)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_OfertaCurricularColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(1)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_ModuloCurricularColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(2)
        End Get
    End Property

    Public Shared ReadOnly Property OrdemColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(3)
        End Get
    End Property

    Public Shared ReadOnly Property PrecedenciaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(4)
        End Get
    End Property

    Public Shared ReadOnly Property NumeroColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(5)
        End Get
    End Property

    Public Shared ReadOnly Property CargaHorariaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(6)
        End Get
    End Property

    Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
        Get
            ' Index 7 is CreatedOn, the first of the four audit columns added in GetTableSchema.
            Return Schema.Columns(7)
        End Get
    End Property

    Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(8)
        End Get
    End Property

    Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(9)
        End Get
    End Property

    Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(10)
        End Get
    End Property

    Public Shared ReadOnly Property CargaHorariaTemposColumn() As TableSchema.TableColumn
        Get
            ' Index 11 is the last column added, CargaHorariaTempos. The collection holds exactly
            ' twelve entries.
            Return Schema.Columns(11)
        End Get
    End Property

#End Region

#Region "Columns Struct"
    ''' <summary>
    ''' Holds the database column names used by every property accessor. Each string must equal a
    ''' ColumnName set in GetTableSchema; for example, the member Fk_OfertaCurricular maps to
    ''' "FK_OfertaCurricular", with uppercase FK.
    ''' </summary>
    Public Structure Columns
        ''' <summary>
        ''' A Visual Basic Structure must declare at least one instance member, and shared fields
        ''' don't count toward that. This field satisfies that rule.
        ''' </summary>
        Dim x As Integer
        ''' <summary>
        ''' These are shared fields, not constants, so assigning one at runtime changes the column
        ''' name that every accessor and query uses.
        ''' </summary>
        Public Shared Pk_DistribuicaoModulo As String = "PK_DistribuicaoModulo"
        Public Shared Fk_OfertaCurricular As String = "FK_OfertaCurricular"
        Public Shared Fk_ModuloCurricular As String = "FK_ModuloCurricular"
        Public Shared Ordem As String = "Ordem"
        Public Shared Precedencia As String = "Precedencia"
        Public Shared Numero As String = "Numero"
        Public Shared CargaHoraria As String = "CargaHoraria"
        Public Shared CreatedOn As String = "CreatedOn"
        Public Shared CreatedBy As String = "CreatedBy"
        Public Shared ModifiedOn As String = "ModifiedOn"
        Public Shared ModifiedBy As String = "ModifiedBy"
        Public Shared CargaHorariaTempos As String = "CargaHorariaTempos"
    End Structure
#End Region


#Region "ideal"
    ''' <summary>
    ''' The body is empty, so calling this changes nothing on the record.
    ''' </summary>
    Public Sub SetPKValues()
    End Sub

    ''' <summary>
    ''' Only the plain Save of this record runs. Related rows, such as those returned by
    ''' LinhaMatriculaModuloRecords, are not saved here.
    ''' </summary>
    Public Sub DeepSave()
        Save()
    End Sub
#End Region
End Class
End Namespace
