' Maps one row of the I_PreInscricaoAluno table to an object through the SubSonic ActiveRecord
' base class, with typed properties for its twenty-two columns. Every constructor first builds the
' shared table schema, which is described once and registered with the
' "SubSonicProviderIdentificacao" provider. Only after that does the record apply defaults or load
' data. The properties read and write column values by the name strings held in the Columns
' structure. The shared Insert and Update methods copy flat argument lists onto a new instance and
' save it under the current user's name.
Imports System.Web
Imports System.Xml.Serialization
Imports SubSonic

Namespace DALIDENT
''' <summary>
''' This is an ActiveRecord class which wraps the I_PreInscricaoAluno table.
''' </summary>
<Serializable()> _
Public Class PreInscricaoAluno
    Inherits ActiveRecord(Of PreInscricaoAluno)

#Region " Default Settings "
    ''' <summary>
    ''' Builds a blank record for insertion. The schema has to exist before SetDefaults runs,
    ''' because defaults are applied per schema column. MarkNew then flags the record so that a
    ''' later Save inserts a row instead of updating one.
    ''' </summary>
    Public Sub New()
        SetSQLProps()
        InitSetDefaults()
        MarkNew()
    End Sub

    ''' <summary>
    ''' When useDatabaseDefaults is False, neither ForceDefaults nor SetDefaults runs, so the
    ''' columns start with whatever values the base class gives them. When it is True, ForceDefaults
    ''' is used in place of SetDefaults. The record is marked new in both cases.
    ''' </summary>
    Public Sub New(ByVal useDatabaseDefaults As Boolean)
        SetSQLProps()
        If useDatabaseDefaults Then
            ForceDefaults()
        End If
        MarkNew()
    End Sub

    ''' <summary>
    ''' Private wrapper, so that every constructor that wants ordinary defaults calls one place that
    ''' runs after SetSQLProps.
    ''' </summary>
    Private Sub InitSetDefaults()
        SetDefaults()
    End Sub

    ''' <summary>
    ''' Loads an existing row by primary key through the base LoadByKey. Defaults are set first and
    ''' are then overwritten by the loaded values. Unlike the other constructors, this one does not
    ''' call MarkNew.
    ''' </summary>
    Public Sub New(ByVal keyID As Object)
        SetSQLProps()
        InitSetDefaults()
        LoadByKey(keyID)
    End Sub

    ''' <summary>
    ''' Loads a record through the base LoadByParam by matching one column against a value. The
    ''' columnName should be one of the strings in the Columns structure, such as "Nome" or "BI", so
    ''' that it agrees with the schema's ColumnName values.
    ''' </summary>
    Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
        SetSQLProps()
        InitSetDefaults()
        LoadByParam(columnName, columnValue)
    End Sub

    ''' <summary>
    ''' Shared entry point that every constructor and the Schema property call to make sure the
    ''' table description exists. It is cheap after the first call, because GetTableSchema checks
    ''' IsSchemaInitialized.
    ''' </summary>
    Protected Shared Sub SetSQLProps()
        GetTableSchema()
    End Sub
#End Region


#Region " Schema and Query Accessor  "
    ''' <summary>
    ''' Lazily builds the schema the first time it is read from a shared context, such as
    ''' CreateQuery or the xxxColumn accessors, where no constructor has yet run. After that it
    ''' returns the cached BaseSchema.
    ''' </summary>
    Public Shared ReadOnly Property [Schema]() As TableSchema.Table
        Get
            ' BaseSchema is shared state kept by the generic base. A null value means
            ' GetTableSchema has not yet assigned it, so the schema is built here on demand.
            If BaseSchema Is Nothing Then
                SetSQLProps()
            End If
            Return BaseSchema
        End Get
    End Property

    ''' <summary>
    ''' Describes every column of the table in code: its database name, DbType, length, nullability
    ''' and key flags. SubSonic uses this description to build SQL and to map values. The columns
    ''' are added in a fixed order, so their positions 0 to 21 are the indexes that the accessors in
    ''' the Columns Struct region use.
    ''' </summary>
    Private Shared Sub GetTableSchema()

        ' The guard keeps the schema from being built and registered twice. Without it, each new
        ' instance would add a new column collection and register the table with the provider
        ' again.
        If Not IsSchemaInitialized Then
            'Schema declaration
            Dim schema As TableSchema.Table = New TableSchema.Table("I_PreInscricaoAluno", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
            ' Starts with an empty collection. Each column below is created with this schema as
            ' its owning table, and is then added in turn.
            schema.Columns = New TableSchema.TableColumnCollection()
            ' The schema name is set explicitly, so generated SQL can qualify the table as
            ' dbo.I_PreInscricaoAluno instead of relying on the connection's default schema.
            schema.SchemaName = "dbo"
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column Pk_PreInscricaoAluno
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col0 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' The database name is spelled "PK_PreInscricaoAluno" here, while the property and the
            ' Columns field are named Pk_PreInscricaoAluno. The string in
            ' Columns.Pk_PreInscricaoAluno carries the uppercase spelling, so both resolve to the
            ' same column.
            col0.ColumnName = "PK_PreInscricaoAluno"
            col0.DataType = DbType.Int32
            col0.MaxLength = 0
            ' AutoIncrement marks this as an identity column, so its value comes from the database
            ' on insert. This is why Insert never assigns Pk_PreInscricaoAluno and Update must.
            col0.AutoIncrement = True
            col0.IsNullable = False
            ' This is the only column flagged as primary key. LoadByKey and updates locate the row
            ' through it.
            col0.IsPrimaryKey = True
            col0.IsForeignKey = False
            col0.IsReadOnly = False
            schema.Columns.Add(col0)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column Fk_Escola
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col1 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' Although the name starts with FK_, IsForeignKey is False, so SubSonic treats it as a
            ' plain integer column with no relation metadata. The same holds for FK_CodigoPostal
            ' and FK_Curso.
            col1.ColumnName = "FK_Escola"
            col1.DataType = DbType.Int32
            col1.MaxLength = 0
            col1.AutoIncrement = False
            ' A nullable Int32 column. Its property returns 0 for NULL, and Fk_EscolaHasValue
            ' tells a real 0 apart from a missing value.
            col1.IsNullable = True
            col1.IsPrimaryKey = False
            col1.IsForeignKey = False
            col1.IsReadOnly = False
            schema.Columns.Add(col1)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column AnoLectivo
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col2 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            col2.ColumnName = "AnoLectivo"
            ' AnoLectivo is stored as a plain integer with no range set in the schema, so any
            ' Int32 the caller supplies is accepted at this layer.
            col2.DataType = DbType.Int32
            col2.MaxLength = 0
            col2.AutoIncrement = False
            col2.IsNullable = True
            col2.IsPrimaryKey = False
            col2.IsForeignKey = False
            col2.IsReadOnly = False
            schema.Columns.Add(col2)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column Nome
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col3 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            col3.ColumnName = "Nome"
            ' AnsiString maps to a non-Unicode database string type, and MaxLength 255 is the
            ' declared width. Text longer than that is not cut short by this class.
            col3.DataType = DbType.AnsiString
            col3.MaxLength = 255
            col3.AutoIncrement = False
            col3.IsNullable = True
            col3.IsPrimaryKey = False
            col3.IsForeignKey = False
            col3.IsReadOnly = False
            schema.Columns.Add(col3)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column Bi
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col4 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' The database column is "BI" and holds an Int32, so the Bi property can only carry
            ' numeric values, and leading zeros are not kept.
            col4.ColumnName = "BI"
            col4.DataType = DbType.Int32
            col4.MaxLength = 0
            col4.AutoIncrement = False
            col4.IsNullable = True
            col4.IsPrimaryKey = False
            col4.IsForeignKey = False
            col4.IsReadOnly = False
            schema.Columns.Add(col4)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column DataNascimento
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col5 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            col5.ColumnName = "DataNascimento"
            ' A nullable DateTime. The DataNascimento property reports NULL as 1 January 1900, not
            ' as Nothing.
            col5.DataType = DbType.DateTime
            col5.MaxLength = 0
            col5.AutoIncrement = False
            col5.IsNullable = True
            col5.IsPrimaryKey = False
            col5.IsForeignKey = False
            col5.IsReadOnly = False
            schema.Columns.Add(col5)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column Residencia
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col6 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            col6.ColumnName = "Residencia"
            ' Residencia, Habilitacao, Pai, Mae and Email share this 255-length non-Unicode string
            ' shape. Their properties pass strings through unchanged, including Nothing.
            col6.DataType = DbType.AnsiString
            col6.MaxLength = 255
            col6.AutoIncrement = False
            col6.IsNullable = True
            col6.IsPrimaryKey = False
            col6.IsForeignKey = False
            col6.IsReadOnly = False
            schema.Columns.Add(col6)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column Fk_CodigoPostal
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col7 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            col7.ColumnName = "FK_CodigoPostal"
            col7.DataType = DbType.Int32
            col7.MaxLength = 0
            col7.AutoIncrement = False
            col7.IsNullable = True
            col7.IsPrimaryKey = False
            col7.IsForeignKey = False
            col7.IsReadOnly = False
            schema.Columns.Add(col7)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column Telefone
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col8 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            col8.ColumnName = "Telefone"
            col8.DataType = DbType.AnsiString
            ' The phone columns (Telefone, Telemovel, TelefonePai, TelefoneMae) are declared as
            ' 50-length strings, not numbers, so formatting characters survive a round trip.
            col8.MaxLength = 50
            col8.AutoIncrement = False
            col8.IsNullable = True
            col8.IsPrimaryKey = False
            col8.IsForeignKey = False
            col8.IsReadOnly = False
            schema.Columns.Add(col8)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column Telemovel
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col9 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            col9.ColumnName = "Telemovel"
            col9.DataType = DbType.AnsiString
            col9.MaxLength = 50
            col9.AutoIncrement = False
            col9.IsNullable = True
            col9.IsPrimaryKey = False
            col9.IsForeignKey = False
            col9.IsReadOnly = False
            schema.Columns.Add(col9)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column Email
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col10 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            col10.ColumnName = "Email"
            col10.DataType = DbType.AnsiString
            col10.MaxLength = 255
            col10.AutoIncrement = False
            col10.IsNullable = True
            col10.IsPrimaryKey = False
            col10.IsForeignKey = False
            col10.IsReadOnly = False
            schema.Columns.Add(col10)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column Habilitacao
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col11 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            col11.ColumnName = "Habilitacao"
            col11.DataType = DbType.AnsiString
            col11.MaxLength = 255
            col11.AutoIncrement = False
            col11.IsNullable = True
            col11.IsPrimaryKey = False
            col11.IsForeignKey = False
            col11.IsReadOnly = False
            schema.Columns.Add(col11)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column Pai
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col12 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            col12.ColumnName = "Pai"
            col12.DataType = DbType.AnsiString
            col12.MaxLength = 255
            col12.AutoIncrement = False
            col12.IsNullable = True
            col12.IsPrimaryKey = False
            col12.IsForeignKey = False
            col12.IsReadOnly = False
            schema.Columns.Add(col12)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column TelefonePai
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col13 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            col13.ColumnName = "TelefonePai"
            col13.DataType = DbType.AnsiString
            col13.MaxLength = 50
            col13.AutoIncrement = False
            col13.IsNullable = True
            col13.IsPrimaryKey = False
            col13.IsForeignKey = False
            col13.IsReadOnly = False
            schema.Columns.Add(col13)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column Mae
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col14 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            col14.ColumnName = "Mae"
            col14.DataType = DbType.AnsiString
            col14.MaxLength = 255
            col14.AutoIncrement = False
            col14.IsNullable = True
            col14.IsPrimaryKey = False
            col14.IsForeignKey = False
            col14.IsReadOnly = False
            schema.Columns.Add(col14)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column TelefoneMae
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col15 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            col15.ColumnName = "TelefoneMae"
            col15.DataType = DbType.AnsiString
            col15.MaxLength = 50
            col15.AutoIncrement = False
            col15.IsNullable = True
            col15.IsPrimaryKey = False
            col15.IsForeignKey = False
            col15.IsReadOnly = False
            schema.Columns.Add(col15)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column Fk_Curso
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col16 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            col16.ColumnName = "FK_Curso"
            col16.DataType = DbType.Int32
            col16.MaxLength = 0
            col16.AutoIncrement = False
            col16.IsNullable = True
            col16.IsPrimaryKey = False
            col16.IsForeignKey = False
            col16.IsReadOnly = False
            schema.Columns.Add(col16)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column Inscrito
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col17 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            col17.ColumnName = "Inscrito"
            ' DbType.Boolean on a nullable column gives three states: True, False and NULL. The
            ' Inscrito property folds NULL into False, and InscritoHasValue reports which case
            ' applies.
            col17.DataType = DbType.Boolean
            col17.MaxLength = 0
            col17.AutoIncrement = False
            col17.IsNullable = True
            col17.IsPrimaryKey = False
            col17.IsForeignKey = False
            col17.IsReadOnly = False
            schema.Columns.Add(col17)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column CreatedOn
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col18 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' CreatedOn, CreatedBy, ModifiedOn and ModifiedBy are described here as ordinary
            ' nullable columns with no special flags. Insert and Update write whatever values
            ' their callers pass for them.
            col18.ColumnName = "CreatedOn"
            col18.DataType = DbType.DateTime
            col18.MaxLength = 0
            col18.AutoIncrement = False
            col18.IsNullable = True
            col18.IsPrimaryKey = False
            col18.IsForeignKey = False
            col18.IsReadOnly = False
            schema.Columns.Add(col18)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column CreatedBy
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col19 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            col19.ColumnName = "CreatedBy"
            col19.DataType = DbType.AnsiString
            col19.MaxLength = 50
            col19.AutoIncrement = False
            col19.IsNullable = True
            col19.IsPrimaryKey = False
            col19.IsForeignKey = False
            col19.IsReadOnly = False
            schema.Columns.Add(col19)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column ModifiedOn
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col20 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            col20.ColumnName = "ModifiedOn"
            col20.DataType = DbType.DateTime
            col20.MaxLength = 0
            col20.AutoIncrement = False
            col20.IsNullable = True
            col20.IsPrimaryKey = False
            col20.IsForeignKey = False
            col20.IsReadOnly = False
            schema.Columns.Add(col20)

            '------------------------------------------------------------------------------------------------------------------------------------------------------
            ' Column ModifiedBy
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim col21 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            col21.ColumnName = "ModifiedBy"
            col21.DataType = DbType.AnsiString
            col21.MaxLength = 50
            col21.AutoIncrement = False
            col21.IsNullable = True
            col21.IsPrimaryKey = False
            col21.IsForeignKey = False
            col21.IsReadOnly = False
            schema.Columns.Add(col21)

            ' BaseSchema is assigned before the provider registration, so the shared Schema
            ' property returns the finished table from this point on.
            BaseSchema = schema
            'Add this TableSchema to the Static Schema collection
            DataService.Providers("SubSonicProviderIdentificacao").AddSchema("I_PreInscricaoAluno", schema)
        End If
    End Sub

    ''' <summary>
    ''' Gives a SubSonic Query bound to this table's schema. Reading Schema here guarantees the
    ''' table description exists even if no instance was ever constructed.
    ''' </summary>
    Public Shared Function CreateQuery() As Query
        Return New Query(Schema)
    End Function
#End Region

#Region " Props "
    ' <summary>
    ' Gets Or Sets The Pk_PreInscricaoAluno.
    ' </summary>
    <XmlAttribute("Pk_PreInscricaoAluno")> _
    Public Property [Pk_PreInscricaoAluno]() As Integer
        Get
            ' The primary key is not nullable, so it is read directly as Integer. On a new record
            ' that has not been saved, the value is whatever the base holds for an unset column.
            Return GetColumnValue(Of Integer)(Columns.Pk_PreInscricaoAluno)
        End Get
        Set(ByVal value As Integer)
            ' Setting the key by hand matters mainly for Update, which builds a fresh object and
            ' relies on this value to target the existing row.
            SetColumnValue(Columns.Pk_PreInscricaoAluno, value)
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The Fk_Escola.
    ' </summary>
    <XmlAttribute("Fk_Escola")> _
    Public Property [Fk_Escola]() As Integer
        Get
            ' A NULL FK_Escola comes back as 0. For example, a loaded row with no school returns 0
            ' here, and Fk_EscolaHasValue returns False. A caller that needs to tell NULL from a
            ' stored 0 has to check the HasValue property.
            Dim prop As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
            If Not prop.HasValue Then
                Return 0
            End If
            Return prop.Value
        End Get
        Set(ByVal value As Integer)
            ' The setter takes a plain Integer, so this property can never write NULL. Clearing
            ' the column goes through Fk_EscolaHasValue = False.
            SetColumnValue(Columns.Fk_Escola, value)
        End Set
    End Property
    ''' <summary>
    ''' XmlIgnore keeps this helper flag out of XML serialization, so only the real column
    ''' attributes are written.
    ''' </summary>
    <XmlIgnore()> _
    Public Property [Fk_EscolaHasValue]() As [Boolean]
        Get
            ' Reads the raw nullable value again instead of relying on Fk_Escola, because that
            ' getter has already turned NULL into 0.
            If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola).HasValue Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As [Boolean])
            ' The current value is read first so that setting True on a column that already holds
            ' a value leaves it unchanged.
            Dim prop As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
            If Not value Then
                ' Setting False stores Nothing, which becomes NULL on the next Save, whatever the
                ' column held before.
                SetColumnValue(Columns.Fk_Escola, Nothing)
            ElseIf value And Not prop.HasValue Then
                ' Setting True on a NULL column stores 0. For example, NULL becomes 0 when the
                ' flag is set to True, while an existing 7 stays 7.
                SetColumnValue(Columns.Fk_Escola, 0)
            End If
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The AnoLectivo.
    ' </summary>
    <XmlAttribute("AnoLectivo")> _
    Public Property [AnoLectivo]() As Integer
        Get
            ' AnoLectivo follows the same null-to-0 rule as Fk_Escola, so a missing year and a
            ' year of 0 look the same through this getter.
            Dim prop As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
            If Not prop.HasValue Then
                Return 0
            End If
            Return prop.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.AnoLectivo, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property [AnoLectivoHasValue]() As [Boolean]
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo).HasValue Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As [Boolean])
            ' As with the other HasValue setters: False clears the column to NULL, and True fills
            ' it with 0 only when it is currently NULL.
            Dim prop As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
            If Not value Then
                SetColumnValue(Columns.AnoLectivo, Nothing)
            ElseIf value And Not prop.HasValue Then
                SetColumnValue(Columns.AnoLectivo, 0)
            End If
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The Nome.
    ' </summary>
    <XmlAttribute("Nome")> _
    Public Property [Nome]() As String
        Get
            ' String columns need no HasValue companion, because a String can carry Nothing
            ' directly. A NULL Nome comes back as Nothing rather than an empty string.
            Return GetColumnValue(Of String)(Columns.Nome)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.Nome, value)
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The Bi.
    ' </summary>
    <XmlAttribute("Bi")> _
    Public Property [Bi]() As Integer
        Get
            ' A NULL BI returns 0. Callers that treat 0 as a missing document number should still
            ' check BiHasValue, because 0 can also be a stored value.
            Dim prop As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Bi)
            If Not prop.HasValue Then
                Return 0
            End If
            Return prop.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Bi, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property [BiHasValue]() As [Boolean]
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.Bi).HasValue Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As [Boolean])
            ' Clears or fills BI in the same way as the other nullable integers. True on NULL
            ' writes 0.
            Dim prop As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Bi)
            If Not value Then
                SetColumnValue(Columns.Bi, Nothing)
            ElseIf value And Not prop.HasValue Then
                SetColumnValue(Columns.Bi, 0)
            End If
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The DataNascimento.
    ' </summary>
    <XmlAttribute("DataNascimento")> _
    Public Property [DataNascimento]() As DateTime
        Get
            ' A NULL birth date is reported as 1 January 1900. A caller comparing dates will see
            ' that placeholder year unless it checks DataNascimentoHasValue first.
            Dim prop As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento)
            If Not prop.HasValue Then
                Return New DateTime(1900, 1, 1)
            End If
            Return prop.Value
        End Get
        Set(ByVal value As DateTime)
            ' Assigning any DateTime, including 1 January 1900, stores a real value. Only
            ' DataNascimentoHasValue = False puts NULL back.
            SetColumnValue(Columns.DataNascimento, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property [DataNascimentoHasValue]() As [Boolean]
        Get
            If GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento).HasValue Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As [Boolean])
            ' For DateTime columns, the fill value used when the flag is set to True on a NULL
            ' column is 1 January 1900, the same value the getter reports for NULL.
            Dim prop As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento)
            If Not value Then
                SetColumnValue(Columns.DataNascimento, Nothing)
            ElseIf value And Not prop.HasValue Then
                ' After this line, DataNascimentoHasValue reads True, but DataNascimento returns
                ' the same 1900 date it showed while the column was NULL.
                SetColumnValue(Columns.DataNascimento, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The Residencia.
    ' </summary>
    <XmlAttribute("Residencia")> _
    Public Property [Residencia]() As String
        Get
            Return GetColumnValue(Of String)(Columns.Residencia)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.Residencia, value)
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The Fk_CodigoPostal.
    ' </summary>
    <XmlAttribute("Fk_CodigoPostal")> _
    Public Property [Fk_CodigoPostal]() As Integer
        Get
            ' FK_CodigoPostal follows the nullable integer pattern: NULL reads as 0, and
            ' Fk_CodigoPostalHasValue separates the two cases.
            Dim prop As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CodigoPostal)
            If Not prop.HasValue Then
                Return 0
            End If
            Return prop.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_CodigoPostal, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property [Fk_CodigoPostalHasValue]() As [Boolean]
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CodigoPostal).HasValue Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As [Boolean])
            ' False writes NULL. True writes 0 only when the column is NULL, so an existing code
            ' is preserved.
            Dim prop As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CodigoPostal)
            If Not value Then
                SetColumnValue(Columns.Fk_CodigoPostal, Nothing)
            ElseIf value And Not prop.HasValue Then
                SetColumnValue(Columns.Fk_CodigoPostal, 0)
            End If
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The Telefone.
    ' </summary>
    <XmlAttribute("Telefone")> _
    Public Property [Telefone]() As String
        Get
            ' Telefone passes the string through unchanged. The 50-character width declared in the
            ' schema is not enforced in this property.
            Return GetColumnValue(Of String)(Columns.Telefone)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.Telefone, value)
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The Telemovel.
    ' </summary>
    <XmlAttribute("Telemovel")> _
    Public Property [Telemovel]() As String
        Get
            Return GetColumnValue(Of String)(Columns.Telemovel)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.Telemovel, value)
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The Email.
    ' </summary>
    <XmlAttribute("Email")> _
    Public Property [Email]() As String
        Get
            Return GetColumnValue(Of String)(Columns.Email)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.Email, value)
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The Habilitacao.
    ' </summary>
    <XmlAttribute("Habilitacao")> _
    Public Property [Habilitacao]() As String
        Get
            Return GetColumnValue(Of String)(Columns.Habilitacao)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.Habilitacao, value)
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The Pai.
    ' </summary>
    <XmlAttribute("Pai")> _
    Public Property [Pai]() As String
        Get
            ' Pai, like the other free-text columns, returns Nothing for NULL. Callers
            ' concatenating or trimming it should allow for that.
            Return GetColumnValue(Of String)(Columns.Pai)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.Pai, value)
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The TelefonePai.
    ' </summary>
    <XmlAttribute("TelefonePai")> _
    Public Property [TelefonePai]() As String
        Get
            Return GetColumnValue(Of String)(Columns.TelefonePai)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.TelefonePai, value)
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The Mae.
    ' </summary>
    <XmlAttribute("Mae")> _
    Public Property [Mae]() As String
        Get
            Return GetColumnValue(Of String)(Columns.Mae)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.Mae, value)
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The TelefoneMae.
    ' </summary>
    <XmlAttribute("TelefoneMae")> _
    Public Property [TelefoneMae]() As String
        Get
            Return GetColumnValue(Of String)(Columns.TelefoneMae)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.TelefoneMae, value)
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The Fk_Curso.
    ' </summary>
    <XmlAttribute("Fk_Curso")> _
    Public Property [Fk_Curso]() As Integer
        Get
            ' FK_Curso reads NULL as 0, like the other FK_ integer columns, and has its own
            ' Fk_CursoHasValue flag.
            Dim prop As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
            If Not prop.HasValue Then
                Return 0
            End If
            Return prop.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_Curso, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property [Fk_CursoHasValue]() As [Boolean]
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso).HasValue Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As [Boolean])
            Dim prop As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
            If Not value Then
                SetColumnValue(Columns.Fk_Curso, Nothing)
            ElseIf value And Not prop.HasValue Then
                SetColumnValue(Columns.Fk_Curso, 0)
            End If
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The Inscrito.
    ' </summary>
    <XmlAttribute("Inscrito")> _
    Public Property [Inscrito]() As Boolean
        Get
            ' Inscrito folds NULL into False. For example, a row never marked either way reads
            ' False here, while InscritoHasValue reads False as well.
            Dim prop As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Inscrito)
            If Not prop.HasValue Then
                Return False
            End If
            Return prop.Value
        End Get
        Set(ByVal value As Boolean)
            SetColumnValue(Columns.Inscrito, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property [InscritoHasValue]() As [Boolean]
        Get
            If GetColumnValue(Of Nullable(Of Boolean))(Columns.Inscrito).HasValue Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As [Boolean])
            ' Setting InscritoHasValue to True on a NULL column stores False, not True. It only
            ' turns the third state into an explicit value.
            Dim prop As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Inscrito)
            If Not value Then
                SetColumnValue(Columns.Inscrito, Nothing)
            ElseIf value And Not prop.HasValue Then
                SetColumnValue(Columns.Inscrito, False)
            End If
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The CreatedOn.
    ' </summary>
    <XmlAttribute("CreatedOn")> _
    Public Property [CreatedOn]() As DateTime
        Get
            ' CreatedOn reports NULL as 1 January 1900, like the other DateTime columns.
            Dim prop As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
            If Not prop.HasValue Then
                Return New DateTime(1900, 1, 1)
            End If
            Return prop.Value
        End Get
        Set(ByVal value As DateTime)
            SetColumnValue(Columns.CreatedOn, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property [CreatedOnHasValue]() As [Boolean]
        Get
            If GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn).HasValue Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As [Boolean])
            ' The audit date columns have the same HasValue contract as DataNascimento: False
            ' clears, and True fills NULL with 1 January 1900.
            Dim prop As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
            If Not value Then
                SetColumnValue(Columns.CreatedOn, Nothing)
            ElseIf value And Not prop.HasValue Then
                SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The CreatedBy.
    ' </summary>
    <XmlAttribute("CreatedBy")> _
    Public Property [CreatedBy]() As String
        Get
            ' CreatedBy is a plain pass-through string. It is only filled if some caller assigns
            ' it, for example through Insert's varCreatedBy argument.
            Return GetColumnValue(Of String)(Columns.CreatedBy)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.CreatedBy, value)
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The ModifiedOn.
    ' </summary>
    <XmlAttribute("ModifiedOn")> _
    Public Property [ModifiedOn]() As DateTime
        Get
            ' ModifiedOn uses the same 1900 placeholder for NULL as CreatedOn, so the two
            ' placeholders compare as equal.
            Dim prop As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
            If Not prop.HasValue Then
                Return New DateTime(1900, 1, 1)
            End If
            Return prop.Value
        End Get
        Set(ByVal value As DateTime)
            SetColumnValue(Columns.ModifiedOn, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property [ModifiedOnHasValue]() As [Boolean]
        Get
            If GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn).HasValue Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As [Boolean])
            Dim prop As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
            If Not value Then
                SetColumnValue(Columns.ModifiedOn, Nothing)
            ElseIf value And Not prop.HasValue Then
                SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ' <summary>
    ' Gets Or Sets The ModifiedBy.
    ' </summary>
    <XmlAttribute("ModifiedBy")> _
    Public Property [ModifiedBy]() As String
        Get
            ' ModifiedBy passes the string through unchanged, like CreatedBy, including Nothing.
            Return GetColumnValue(Of String)(Columns.ModifiedBy)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.ModifiedBy, value)
        End Set
    End Property
#End Region


#Region " ObjectDataSource support "

    ''' <summary>
    ''' Inserts a record, can be used with the Object Data Source
    ''' </summary>
    Public Shared Sub Insert(ByVal varFk_Escola As Integer, ByVal varAnoLectivo As Integer, ByVal varNome As String, ByVal varBi As Integer, ByVal varDataNascimento As DateTime, ByVal varResidencia As String, ByVal varFk_CodigoPostal As Integer, ByVal varTelefone As String, ByVal varTelemovel As String, ByVal varEmail As String, ByVal varHabilitacao As String, ByVal varPai As String, ByVal varTelefonePai As String, ByVal varMae As String, ByVal varTelefoneMae As String, ByVal varFk_Curso As Integer, ByVal varInscrito As Boolean, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String)
        ' The parameterless constructor builds the schema, applies defaults and marks the record
        ' new, so the Save below inserts a row. The primary key is not assigned, because the
        ' database generates it.
        Dim item As New PreInscricaoAluno()

        ' Every argument is a non-nullable type, and each is written through the typed setters. A
        ' row inserted this way therefore has no NULL in its integer, date or Boolean columns;
        ' those hold 0, a date or False instead.
        item.Fk_Escola = varFk_Escola
        item.AnoLectivo = varAnoLectivo
        item.Nome = varNome
        item.Bi = varBi
        item.DataNascimento = varDataNascimento
        item.Residencia = varResidencia
        item.Fk_CodigoPostal = varFk_CodigoPostal
        item.Telefone = varTelefone
        item.Telemovel = varTelemovel
        item.Email = varEmail
        item.Habilitacao = varHabilitacao
        item.Pai = varPai
        item.TelefonePai = varTelefonePai
        item.Mae = varMae
        item.TelefoneMae = varTelefoneMae
        item.Fk_Curso = varFk_Curso
        item.Inscrito = varInscrito
        item.CreatedOn = varCreatedOn
        item.CreatedBy = varCreatedBy
        item.ModifiedOn = varModifiedOn
        item.ModifiedBy = varModifiedBy

        ' Picks the user name passed to Save. Under ASP.NET, the request's user is used; outside a
        ' web request, the thread's current principal is used instead.
        If HttpContext.Current IsNot Nothing Then
            item.Save(HttpContext.Current.User.Identity.Name)
        Else
            item.Save(Threading.Thread.CurrentPrincipal.Identity.Name)
        End If
    End Sub

    ''' <summary>
    ''' Updates a record, can be used with the Object Data Source
    ''' </summary>
    Public Shared Sub Update(ByVal varPk_PreInscricaoAluno As Integer, ByVal varFk_Escola As Integer, ByVal varAnoLectivo As Integer, ByVal varNome As String, ByVal varBi As Integer, ByVal varDataNascimento As DateTime, ByVal varResidencia As String, ByVal varFk_CodigoPostal As Integer, ByVal varTelefone As String, ByVal varTelemovel As String, ByVal varEmail As String, ByVal varHabilitacao As String, ByVal varPai As String, ByVal varTelefonePai As String, ByVal varMae As String, ByVal varTelefoneMae As String, ByVal varFk_Curso As Integer, ByVal varInscrito As Boolean, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String)
        ' Builds a fresh object instead of loading the row, so no read happens before the write.
        ' Every column listed below is overwritten with the supplied values.
        Dim item As New PreInscricaoAluno()

        ' The key must match an existing row, because it is the only thing that identifies which
        ' row the update targets.
        item.Pk_PreInscricaoAluno = varPk_PreInscricaoAluno
        item.Fk_Escola = varFk_Escola
        item.AnoLectivo = varAnoLectivo
        item.Nome = varNome
        item.Bi = varBi
        item.DataNascimento = varDataNascimento
        item.Residencia = varResidencia
        item.Fk_CodigoPostal = varFk_CodigoPostal
        item.Telefone = varTelefone
        item.Telemovel = varTelemovel
        item.Email = varEmail
        item.Habilitacao = varHabilitacao
        item.Pai = varPai
        item.TelefonePai = varTelefonePai
        item.Mae = varMae
        item.TelefoneMae = varTelefoneMae
        item.Fk_Curso = varFk_Curso
        item.Inscrito = varInscrito
        item.CreatedOn = varCreatedOn
        item.CreatedBy = varCreatedBy
        item.ModifiedOn = varModifiedOn
        item.ModifiedBy = varModifiedBy
        ' The default constructor marked the record new. Clearing IsNew makes Save issue an UPDATE
        ' instead of an INSERT; without this line, the call would try to insert a second row.
        item.IsNew = False

        ' The same identity choice as in Insert: the web request's user when there is an
        ' HttpContext, otherwise the thread principal.
        If HttpContext.Current IsNot Nothing Then
            item.Save(HttpContext.Current.User.Identity.Name)
        Else
            item.Save(Threading.Thread.CurrentPrincipal.Identity.Name)
        End If
    End Sub
#End Region




#Region " Columns Struct "
    ''' <summary>
    ''' Each of these accessors returns a schema column by position, so it depends on the order in
    ''' which GetTableSchema adds the columns. Index 0 is the primary key and 21 is ModifiedBy.
    ''' </summary>
    Public Shared ReadOnly Property Pk_PreInscricaoAlunoColumn() As TableSchema.TableColumn
        Get
            ' Reading Schema rather than BaseSchema builds the table on first use, so these shared
            ' accessors work before any instance exists.
            Return [Schema].Columns(0)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(1)
        End Get
    End Property

    Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(2)
        End Get
    End Property

    Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(3)
        End Get
    End Property

    ''' <summary>
    ''' Index 4 is the BI column. Adding or removing a column before it in GetTableSchema would
    ''' shift this index and every later one.
    ''' </summary>
    Public Shared ReadOnly Property BiColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(4)
        End Get
    End Property

    Public Shared ReadOnly Property DataNascimentoColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(5)
        End Get
    End Property

    Public Shared ReadOnly Property ResidenciaColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(6)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_CodigoPostalColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(7)
        End Get
    End Property

    Public Shared ReadOnly Property TelefoneColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(8)
        End Get
    End Property

    Public Shared ReadOnly Property TelemovelColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(9)
        End Get
    End Property

    Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(10)
        End Get
    End Property

    Public Shared ReadOnly Property HabilitacaoColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(11)
        End Get
    End Property

    Public Shared ReadOnly Property PaiColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(12)
        End Get
    End Property

    Public Shared ReadOnly Property TelefonePaiColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(13)
        End Get
    End Property

    Public Shared ReadOnly Property MaeColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(14)
        End Get
    End Property

    Public Shared ReadOnly Property TelefoneMaeColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(15)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_CursoColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(16)
        End Get
    End Property

    ''' <summary>
    ''' Index 17 resolves to the Boolean Inscrito column, following the add order in GetTableSchema.
    ''' </summary>
    Public Shared ReadOnly Property InscritoColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(17)
        End Get
    End Property

    Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(18)
        End Get
    End Property

    Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(19)
        End Get
    End Property

    Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
        Get
            Return [Schema].Columns(20)
        End Get
    End Property

    Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
        Get
            ' Index 21 is the last column added, so the collection holds exactly twenty-two
            ' entries.
            Return [Schema].Columns(21)
        End Get
    End Property

    ''' <summary>
    ''' Holds the database column names as shared strings, so properties and callers refer to
    ''' columns by a name instead of a literal. Each value must match the ColumnName given in
    ''' GetTableSchema; a mismatch would break the lookups made by GetColumnValue and
    ''' SetColumnValue.
    ''' </summary>
    Public Structure Columns

        ''' <summary>
        ''' A Visual Basic Structure must declare at least one instance member, and every other
        ''' member here is Shared. This field satisfies that rule.
        ''' </summary>
        Dim x As Integer
        ''' <summary>
        ''' The value uses the database spelling "PK_", which differs in case from the field name.
        ''' The same goes for "FK_Escola", "BI", "FK_CodigoPostal" and "FK_Curso" below.
        ''' </summary>
        Public Shared Pk_PreInscricaoAluno As String = "PK_PreInscricaoAluno"
        Public Shared Fk_Escola As String = "FK_Escola"
        Public Shared AnoLectivo As String = "AnoLectivo"
        Public Shared Nome As String = "Nome"
        ''' <summary>
        ''' "BI" is written in uppercase to match the ColumnName in the schema, even though the
        ''' property is named Bi.
        ''' </summary>
        Public Shared Bi As String = "BI"
        Public Shared DataNascimento As String = "DataNascimento"
        Public Shared Residencia As String = "Residencia"
        Public Shared Fk_CodigoPostal As String = "FK_CodigoPostal"
        Public Shared Telefone As String = "Telefone"
        Public Shared Telemovel As String = "Telemovel"
        Public Shared Email As String = "Email"
        Public Shared Habilitacao As String = "Habilitacao"
        Public Shared Pai As String = "Pai"
        Public Shared TelefonePai As String = "TelefonePai"
        Public Shared Mae As String = "Mae"
        Public Shared TelefoneMae As String = "TelefoneMae"
        Public Shared Fk_Curso As String = "FK_Curso"
        ''' <summary>
        ''' These names are also the values to pass to the (columnName, columnValue) constructor
        ''' when loading a record by a column other than the key.
        ''' </summary>
        Public Shared Inscrito As String = "Inscrito"
        Public Shared CreatedOn As String = "CreatedOn"
        Public Shared CreatedBy As String = "CreatedBy"
        Public Shared ModifiedOn As String = "ModifiedOn"
        Public Shared ModifiedBy As String = "ModifiedBy"
    End Structure

#End Region
End Class
End Namespace
