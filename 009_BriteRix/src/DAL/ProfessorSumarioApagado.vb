Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
''' <summary>
''' Active record for one row of P_ProfessorSumarioApagado. Every column except the primary key is
''' nullable in the schema below, so each nullable value property has a matching HasValue property
''' that tells a stored NULL apart from the getter's fallback value.
''' </summary>
<System.Serializable()> _
Public Class ProfessorSumarioApagado
    Inherits ActiveRecord(Of ProfessorSumarioApagado)
#Region " Default Settings "
    
    ''' <summary>
    ''' Schema first, then defaults, then marked new, so a Save on this instance inserts a row.
    ''' </summary>
    Public Sub New()
        SetSQLProps()
        ' Defaults are set before MarkNew, so the item is flagged new only once its starting
        ' values are in place. Insert and Update both build their items through this constructor.
        InitSetDefaults()
        ' No row is read here, so until the caller assigns properties, every column holds only
        ' what SetDefaults left in it.
        MarkNew()
    End Sub
    
    ''' <summary>
    ''' When useDatabaseDefaults is False, neither SetDefaults nor ForceDefaults runs, so every
    ''' column starts unset rather than defaulted.
    ''' </summary>
    Public Sub New(ByVal useDatabaseDefaults As Boolean)
        SetSQLProps()
        ' With True, only ForceDefaults runs and SetDefaults is skipped. This path therefore
        ' differs from the parameterless constructor, which calls SetDefaults and never
        ' ForceDefaults.
        If useDatabaseDefaults Then
            ForceDefaults()
        End If
        ' MarkNew runs for both values of the flag, so either way the instance is treated as a row
        ' not yet in the table.
        MarkNew()
    End Sub
    
	''' <summary>
	''' This wrapper is the only path from the constructors to SetDefaults; the useDatabaseDefaults
	''' constructor bypasses it.
	''' </summary>
	Private Sub InitSetDefaults()
        SetDefaults()
	End Sub
	
    ''' <summary>
    ''' Loads the row whose primary key equals keyID. This constructor never calls MarkNew, unlike
    ''' the parameterless one.
    ''' </summary>
    Public Sub New(ByVal keyID As Object)
        SetSQLProps()
	    ' Defaults are set before the load, so any column that LoadByKey fills from the row
	    ' replaces its default value.
	    InitSetDefaults()
        ' keyID is passed on unchanged as Object, so a caller may give an Integer such as 42 to
        ' load the row whose PK_ProfessorSumarioApagado is 42.
        LoadByKey(keyID)
    End Sub
    
    ''' <summary>
    ''' Loads by an arbitrary column. Pass one of the Columns names so the string matches a
    ''' ColumnName registered in GetTableSchema.
    ''' </summary>
    Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
        SetSQLProps()
        ' As in the key constructor, defaults come first and the load second, and MarkNew is not
        ' called here either.
        InitSetDefaults()
        ' columnName is a plain string. Columns.Fk_Professor, for example, passes "FK_Professor",
        ' the name under which GetTableSchema registered that column.
        LoadByParam(columnName, columnValue)
    End Sub
    
    ''' <summary>
    ''' Every constructor calls this before touching column values, because GetColumnValue and
    ''' SetColumnValue look columns up in the schema built here.
    ''' </summary>
    Protected Shared Sub SetSQLProps()
        ' GetTableSchema is private, so this protected wrapper is the route by which the
        ' constructors, the Schema property and any derived class reach it.
        GetTableSchema()
    End Sub
    
#End Region
    
#Region " Schema and Query Accessor "
    ''' <summary>
    ''' Column name constants for queries and for GetColumnValue and SetColumnValue. Each string
    ''' must equal the ColumnName given in GetTableSchema, or lookups by name find no column.
    ''' </summary>
    Public Structure Columns
        ''' <summary>
        ''' A Visual Basic Structure must declare at least one instance member, and the names above
        ''' are all Shared.
        ''' </summary>
        Dim x As Integer
        ''' <summary>
        ''' The field names use Pk_ and Fk_ while their strings use PK_ and FK_. The string value,
        ''' not the field name, has to agree with the schema.
        ''' </summary>
        Public Shared Pk_ProfessorSumarioApagado As String = "PK_ProfessorSumarioApagado"
        Public Shared Fk_Sumario As String = "FK_Sumario"
        Public Shared Fk_Professor As String = "FK_Professor"
        ''' <summary>
        ''' DataSumario, CreatedOn and ModifiedOn are the only DateTime columns. Their getters
        ''' return a fixed 1900 fallback for NULL instead of 0.
        ''' </summary>
        Public Shared DataSumario As String = "DataSumario"
        Public Shared Fk_TempoLectivo As String = "FK_TempoLectivo"
        Public Shared Fk_Turma As String = "FK_Turma"
        Public Shared Fk_OfertaTurno As String = "FK_OfertaTurno"
        Public Shared Fk_Disciplina As String = "FK_Disciplina"
        Public Shared NumeroSumario As String = "NumeroSumario"
        ''' <summary>
        ''' Descricao is one of seven text columns, together with HoraInicio, HoraFim,
        ''' TipoUtilizador, EnderecoIP, CreatedBy and ModifiedBy. All seven are registered as
        ''' AnsiString.
        ''' </summary>
        Public Shared Descricao As String = "Descricao"
        Public Shared Fk_DistribuicaoModulo As String = "FK_DistribuicaoModulo"
        Public Shared HoraInicio As String = "HoraInicio"
        Public Shared HoraFim As String = "HoraFim"
        Public Shared Fk_Utilizador As String = "FK_Utilizador"
        Public Shared TipoUtilizador As String = "TipoUtilizador"
        Public Shared EnderecoIP As String = "EnderecoIP"
        ''' <summary>
        ''' The last four names are the audit columns, registered at positions 16 to 19 in
        ''' GetTableSchema in the same order as here.
        ''' </summary>
        Public Shared CreatedOn As String = "CreatedOn"
        Public Shared CreatedBy As String = "CreatedBy"
        Public Shared ModifiedOn As String = "ModifiedOn"
        Public Shared ModifiedBy As String = "ModifiedBy"
    End Structure
    
    ''' <summary>
    ''' Builds the schema on first use, so shared callers such as CreateQuery and the typed column
    ''' properties work before any instance exists.
    ''' </summary>
    Public Shared ReadOnly Property Schema() As TableSchema.Table
        Get
            ' This tests BaseSchema, not IsSchemaInitialized, which is the flag GetTableSchema
            ' itself checks before building.
            If BaseSchema Is Nothing Then
                SetSQLProps()
            End If
            ' After the first build, every read returns the object held in BaseSchema. Query
            ' objects and the typed column properties therefore all share one table description.
            Return BaseSchema
        End Get
    End Property
    
    ''' <summary>
    ''' Builds one TableSchema.Table for P_ProfessorSumarioApagado in schema dbo on the provider
    ''' named SubSonicProvider and adds 20 columns one by one. It then keeps the table in BaseSchema
    ''' and registers it with that same provider under the table name.
    ''' </summary>
    Private Shared Sub GetTableSchema()           
        ' The schema is built and registered only once. Later calls, including the one in every
        ' constructor, do nothing.
        If Not IsSchemaInitialized Then        
            'Schema declaration
            Dim schema As TableSchema.Table = New TableSchema.Table("P_ProfessorSumarioApagado", TableType.Table, DataService.GetInstance("SubSonicProvider"))
            ' A fresh, empty collection is assigned before any Add. Each TableColumn is also given
            ' the table in its constructor, so every column refers back to this table.
            schema.Columns = New TableSchema.TableColumnCollection()
            ' dbo is recorded as the owner schema, alongside the table name passed to the Table
            ' constructor above.
            schema.SchemaName = "dbo"
            'columns
            
            Dim colvarPk_ProfessorSumarioApagado As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarPk_ProfessorSumarioApagado.ColumnName = "PK_ProfessorSumarioApagado"
            ' Every Int32 and DateTime column gets MaxLength 0; only the AnsiString columns carry
            ' a real length.
            colvarPk_ProfessorSumarioApagado.DataType = DbType.Int32
            colvarPk_ProfessorSumarioApagado.MaxLength = 0
            ' The primary key is marked auto-increment, so the database assigns it on insert.
            ' Insert never sets it; Update must supply it.
            colvarPk_ProfessorSumarioApagado.AutoIncrement = True
            colvarPk_ProfessorSumarioApagado.IsNullable = False
            colvarPk_ProfessorSumarioApagado.IsPrimaryKey = True
            ' IsForeignKey is False on every column, including those whose names begin with FK_,
            ' so this schema records no link to any other table.
            colvarPk_ProfessorSumarioApagado.IsForeignKey = False
            ' IsReadOnly is False on every column, the auto-increment key included.
            colvarPk_ProfessorSumarioApagado.IsReadOnly = False
            ' Added first, so the key sits at position 0, the index that
            ' Pk_ProfessorSumarioApagadoColumn reads.
            schema.Columns.Add(colvarPk_ProfessorSumarioApagado)
            
            Dim colvarFk_Sumario As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarFk_Sumario.ColumnName = "FK_Sumario"
            colvarFk_Sumario.DataType = DbType.Int32
            colvarFk_Sumario.MaxLength = 0
            colvarFk_Sumario.AutoIncrement = False
            ' From this column on, IsNullable is True for all nineteen remaining columns. The
            ' getter below turns a NULL FK_Sumario into 0.
            colvarFk_Sumario.IsNullable = True
            colvarFk_Sumario.IsPrimaryKey = False
            colvarFk_Sumario.IsForeignKey = False
            colvarFk_Sumario.IsReadOnly = False
            schema.Columns.Add(colvarFk_Sumario)
            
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
            
            Dim colvarDataSumario As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDataSumario.ColumnName = "DataSumario"
            ' DataSumario is typed DateTime, unlike HoraInicio and HoraFim, which are registered
            ' as text further down.
            colvarDataSumario.DataType = DbType.DateTime
            colvarDataSumario.MaxLength = 0
            colvarDataSumario.AutoIncrement = False
            colvarDataSumario.IsNullable = True
            colvarDataSumario.IsPrimaryKey = False
            colvarDataSumario.IsForeignKey = False
            colvarDataSumario.IsReadOnly = False
            schema.Columns.Add(colvarDataSumario)
            
            Dim colvarFk_TempoLectivo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarFk_TempoLectivo.ColumnName = "FK_TempoLectivo"
            colvarFk_TempoLectivo.DataType = DbType.Int32
            colvarFk_TempoLectivo.MaxLength = 0
            colvarFk_TempoLectivo.AutoIncrement = False
            colvarFk_TempoLectivo.IsNullable = True
            colvarFk_TempoLectivo.IsPrimaryKey = False
            colvarFk_TempoLectivo.IsForeignKey = False
            colvarFk_TempoLectivo.IsReadOnly = False
            schema.Columns.Add(colvarFk_TempoLectivo)
            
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
            
            Dim colvarFk_OfertaTurno As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarFk_OfertaTurno.ColumnName = "FK_OfertaTurno"
            colvarFk_OfertaTurno.DataType = DbType.Int32
            colvarFk_OfertaTurno.MaxLength = 0
            colvarFk_OfertaTurno.AutoIncrement = False
            colvarFk_OfertaTurno.IsNullable = True
            colvarFk_OfertaTurno.IsPrimaryKey = False
            colvarFk_OfertaTurno.IsForeignKey = False
            colvarFk_OfertaTurno.IsReadOnly = False
            schema.Columns.Add(colvarFk_OfertaTurno)
            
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
            
            Dim colvarNumeroSumario As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarNumeroSumario.ColumnName = "NumeroSumario"
            ' NumeroSumario is an Int32 like the FK_ columns around it, so its property also falls
            ' back to 0 on NULL.
            colvarNumeroSumario.DataType = DbType.Int32
            colvarNumeroSumario.MaxLength = 0
            colvarNumeroSumario.AutoIncrement = False
            colvarNumeroSumario.IsNullable = True
            colvarNumeroSumario.IsPrimaryKey = False
            colvarNumeroSumario.IsForeignKey = False
            colvarNumeroSumario.IsReadOnly = False
            schema.Columns.Add(colvarNumeroSumario)
            
            Dim colvarDescricao As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDescricao.ColumnName = "Descricao"
            ' AnsiString is the DbType for non-Unicode text, and every text column in this table
            ' uses it.
            colvarDescricao.DataType = DbType.AnsiString
            ' 2147483647 is Int32.MaxValue, which treats the lesson summary text as unbounded.
            colvarDescricao.MaxLength = 2147483647
            colvarDescricao.AutoIncrement = False
            colvarDescricao.IsNullable = True
            colvarDescricao.IsPrimaryKey = False
            colvarDescricao.IsForeignKey = False
            colvarDescricao.IsReadOnly = False
            schema.Columns.Add(colvarDescricao)
            
            Dim colvarFk_DistribuicaoModulo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarFk_DistribuicaoModulo.ColumnName = "FK_DistribuicaoModulo"
            colvarFk_DistribuicaoModulo.DataType = DbType.Int32
            colvarFk_DistribuicaoModulo.MaxLength = 0
            colvarFk_DistribuicaoModulo.AutoIncrement = False
            colvarFk_DistribuicaoModulo.IsNullable = True
            colvarFk_DistribuicaoModulo.IsPrimaryKey = False
            colvarFk_DistribuicaoModulo.IsForeignKey = False
            colvarFk_DistribuicaoModulo.IsReadOnly = False
            schema.Columns.Add(colvarFk_DistribuicaoModulo)
            
            Dim colvarHoraInicio As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarHoraInicio.ColumnName = "HoraInicio"
            ' Start and end times are kept as text of at most 50 characters, not as DateTime, so
            ' no time format is enforced here.
            colvarHoraInicio.DataType = DbType.AnsiString
            colvarHoraInicio.MaxLength = 50
            colvarHoraInicio.AutoIncrement = False
            colvarHoraInicio.IsNullable = True
            colvarHoraInicio.IsPrimaryKey = False
            colvarHoraInicio.IsForeignKey = False
            colvarHoraInicio.IsReadOnly = False
            schema.Columns.Add(colvarHoraInicio)
            
            Dim colvarHoraFim As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarHoraFim.ColumnName = "HoraFim"
            ' HoraFim mirrors HoraInicio exactly: AnsiString with MaxLength 50 and nullable.
            colvarHoraFim.DataType = DbType.AnsiString
            colvarHoraFim.MaxLength = 50
            colvarHoraFim.AutoIncrement = False
            colvarHoraFim.IsNullable = True
            colvarHoraFim.IsPrimaryKey = False
            colvarHoraFim.IsForeignKey = False
            colvarHoraFim.IsReadOnly = False
            schema.Columns.Add(colvarHoraFim)
            
            Dim colvarFk_Utilizador As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarFk_Utilizador.ColumnName = "FK_Utilizador"
            colvarFk_Utilizador.DataType = DbType.Int32
            colvarFk_Utilizador.MaxLength = 0
            colvarFk_Utilizador.AutoIncrement = False
            colvarFk_Utilizador.IsNullable = True
            colvarFk_Utilizador.IsPrimaryKey = False
            colvarFk_Utilizador.IsForeignKey = False
            colvarFk_Utilizador.IsReadOnly = False
            schema.Columns.Add(colvarFk_Utilizador)
            
            Dim colvarTipoUtilizador As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarTipoUtilizador.ColumnName = "TipoUtilizador"
            colvarTipoUtilizador.DataType = DbType.AnsiString
            ' The user type is free text of at most 255 characters.
            colvarTipoUtilizador.MaxLength = 255
            colvarTipoUtilizador.AutoIncrement = False
            colvarTipoUtilizador.IsNullable = True
            colvarTipoUtilizador.IsPrimaryKey = False
            colvarTipoUtilizador.IsForeignKey = False
            colvarTipoUtilizador.IsReadOnly = False
            schema.Columns.Add(colvarTipoUtilizador)
            
            Dim colvarEnderecoIP As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarEnderecoIP.ColumnName = "EnderecoIP"
            ' The address is stored as text of at most 50 characters.
            colvarEnderecoIP.DataType = DbType.AnsiString
            colvarEnderecoIP.MaxLength = 50
            colvarEnderecoIP.AutoIncrement = False
            colvarEnderecoIP.IsNullable = True
            colvarEnderecoIP.IsPrimaryKey = False
            colvarEnderecoIP.IsForeignKey = False
            colvarEnderecoIP.IsReadOnly = False
            schema.Columns.Add(colvarEnderecoIP)
            
            Dim colvarCreatedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCreatedOn.ColumnName = "CreatedOn"
            ' CreatedOn is DateTime like DataSumario and shares the same 1900 fallback in its
            ' getter.
            colvarCreatedOn.DataType = DbType.DateTime
            colvarCreatedOn.MaxLength = 0
            colvarCreatedOn.AutoIncrement = False
            colvarCreatedOn.IsNullable = True
            colvarCreatedOn.IsPrimaryKey = False
            colvarCreatedOn.IsForeignKey = False
            colvarCreatedOn.IsReadOnly = False
            schema.Columns.Add(colvarCreatedOn)
            
            Dim colvarCreatedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCreatedBy.ColumnName = "CreatedBy"
            colvarCreatedBy.DataType = DbType.AnsiString
            ' CreatedBy holds at most 50 characters, the same limit as ModifiedBy, the time
            ' columns and the address column.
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
            ' ModifiedBy is the twentieth and last column added, so its position is 19.
            schema.Columns.Add(colvarModifiedBy)
            
            ' BaseSchema is assigned before the provider registration. The Schema property treats
            ' a non-Nothing BaseSchema as fully built.
            BaseSchema = schema
            'add this schema to the provider
            DataService.Providers("SubSonicProvider").AddSchema("P_ProfessorSumarioApagado",schema)
        End If
    End Sub
    
    ''' <summary>
    ''' Each call returns a new Query over the lazily built Schema.
    ''' </summary>
    Public Shared Function CreateQuery() As Query
        Return New Query(Schema)
    End Function
    
#End Region
    
#Region "Props"

     ''' <summary>
     ''' The only non-nullable column, so its getter reads Integer directly with no null handling.
     ''' </summary>
     <XmlAttribute("Pk_ProfessorSumarioApagado")> _
    Public Property Pk_ProfessorSumarioApagado() As Integer
        Get
            ' The value is read as a plain Integer. The database assigns the key on insert, so an
            ' item that has not yet been saved holds no key from the table.
            Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorSumarioApagado)
        End Get
        Set(ByVal value As Integer)
            ' Update sets the key of its target row through this setter before it clears IsNew.
            SetColumnValue(Columns.Pk_ProfessorSumarioApagado, value)
        End Set
    End Property

     <XmlAttribute("Fk_Sumario")> _
    Public Property Fk_Sumario() As Integer
        Get
            ' A NULL column reads as 0, so a stored 0 and a NULL look the same here. Use
            ' Fk_SumarioHasValue to tell them apart.
            Dim val As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Sumario)
            If Not val.HasValue Then
                Return 0
            End If
            Return val.Value
        End Get
        Set(ByVal value As Integer)
            ' The setter takes a plain Integer, so it always writes a number. NULL can only be
            ' written by setting Fk_SumarioHasValue to False.
            SetColumnValue(Columns.Fk_Sumario, value)
        End Set
    End Property

        ''' <summary>
        ''' The HasValue properties are XmlIgnore, so XML carries only the value attribute. A NULL
        ''' therefore serialises as 0, or as 1900-01-01 for dates.
        ''' </summary>
        <XmlIgnore()> _
    Public Property Fk_SumarioHasValue() As Boolean
        Get
            ' Reads the column as Integer? rather than through Fk_Sumario, because that getter
            ' turns NULL into 0 and the difference would be lost.
            If Not GetColumnValue(Of Integer?)(Columns.Fk_Sumario) Is Nothing Then
              Return True
            Else
              Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            ' Setting False writes NULL. Setting True writes 0 only when the column is currently
            ' NULL and leaves an existing value untouched, for example 42 stays 42.
            Dim val As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Sumario)
            If Not value Then
                ' Passing Nothing is how NULL is written. Afterwards Fk_Sumario reads 0 and
                ' Fk_SumarioHasValue reads False.
                SetColumnValue(Columns.Fk_Sumario, Nothing)
            ElseIf value And (val Is Nothing) Then
                ' Reached only when value is True and the column is NULL. Afterwards Fk_Sumario
                ' still reads 0, but Fk_SumarioHasValue now reads True.
                SetColumnValue(Columns.Fk_Sumario, CType(0, Integer))
            End If
        End Set
    End Property

     <XmlAttribute("Fk_Professor")> _
    Public Property Fk_Professor() As Integer
        Get
            ' Same NULL-to-0 rule as Fk_Sumario, so a stored 0 and a NULL in FK_Professor look
            ' identical here; Fk_ProfessorHasValue separates them.
            Dim val As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Professor)
            If Not val.HasValue Then
                Return 0
            End If
            Return val.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_Professor, value)
        End Set
    End Property

        <XmlIgnore()> _
    Public Property Fk_ProfessorHasValue() As Boolean
        Get
            ' True whenever FK_Professor is not NULL, whatever number it holds, 0 included.
            If Not GetColumnValue(Of Integer?)(Columns.Fk_Professor) Is Nothing Then
              Return True
            Else
              Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim val As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Professor)
            If Not value Then
                SetColumnValue(Columns.Fk_Professor, Nothing)
            ElseIf value And (val Is Nothing) Then
                ' A NULL column becomes 0 here. A column already holding 7 keeps 7, because the
                ' ElseIf test needs the column to be NULL.
                SetColumnValue(Columns.Fk_Professor, CType(0, Integer))
            End If
        End Set
    End Property

     <XmlAttribute("DataSumario")> _
    Public Property DataSumario() As DateTime
        Get
            ' A NULL date reads as 1900-01-01 rather than DateTime.MinValue. Callers comparing
            ' against that sentinel should use DataSumarioHasValue instead.
            Dim val As DateTime? = GetColumnValue(Of DateTime?)(Columns.DataSumario)
            If Not val.HasValue Then
                Return New DateTime(1900, 1, 1)
            End If
            Return val.Value
        End Get
        Set(ByVal value As DateTime)
            ' Writing the 1900 fallback date itself stores a real value, and the getter then
            ' returns it just as it would return NULL. Only DataSumarioHasValue tells the two
            ' apart.
            SetColumnValue(Columns.DataSumario, value)
        End Set
    End Property

        <XmlIgnore()> _
    Public Property DataSumarioHasValue() As Boolean
        Get
            ' Checks the nullable form, so a stored date equal to the getter's fallback still
            ' counts as a value.
            If Not GetColumnValue(Of DateTime?)(Columns.DataSumario) Is Nothing Then
              Return True
            Else
              Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim val As DateTime? = GetColumnValue(Of DateTime?)(Columns.DataSumario)
            If Not value Then
                ' After this, DataSumario returns the 1900 fallback and DataSumarioHasValue
                ' returns False.
                SetColumnValue(Columns.DataSumario, Nothing)
            ElseIf value And (val Is Nothing) Then
                ' Setting True on a NULL date stores 1900-01-01, the same sentinel the getter
                ' returns for NULL.
                SetColumnValue(Columns.DataSumario, CType(New DateTime(1900, 1, 1), DateTime))
            End If
        End Set
    End Property

     <XmlAttribute("Fk_TempoLectivo")> _
    Public Property Fk_TempoLectivo() As Integer
        Get
            ' Like the other Integer getters, NULL comes back as 0.
            Dim val As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_TempoLectivo)
            If Not val.HasValue Then
                Return 0
            End If
            Return val.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_TempoLectivo, value)
        End Set
    End Property

        <XmlIgnore()> _
    Public Property Fk_TempoLectivoHasValue() As Boolean
        Get
            If Not GetColumnValue(Of Integer?)(Columns.Fk_TempoLectivo) Is Nothing Then
              Return True
            Else
              Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim val As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_TempoLectivo)
            If Not value Then
                SetColumnValue(Columns.Fk_TempoLectivo, Nothing)
            ElseIf value And (val Is Nothing) Then
                ' Turning HasValue on for a NULL FK_TempoLectivo stores 0. The getter's result
                ' stays the same; only the HasValue result changes from False to True.
                SetColumnValue(Columns.Fk_TempoLectivo, CType(0, Integer))
            End If
        End Set
    End Property

     <XmlAttribute("Fk_Turma")> _
    Public Property Fk_Turma() As Integer
        Get
            Dim val As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Turma)
            If Not val.HasValue Then
                Return 0
            End If
            Return val.Value
        End Get
        Set(ByVal value As Integer)
            ' Any Integer is accepted. The schema declares no foreign keys, so nothing here checks
            ' the number against another table.
            SetColumnValue(Columns.Fk_Turma, value)
        End Set
    End Property

        <XmlIgnore()> _
    Public Property Fk_TurmaHasValue() As Boolean
        Get
            If Not GetColumnValue(Of Integer?)(Columns.Fk_Turma) Is Nothing Then
              Return True
            Else
              Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim val As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Turma)
            If Not value Then
                ' Clearing to NULL works whatever the current value is; 0, 5 or NULL all end as
                ' NULL.
                SetColumnValue(Columns.Fk_Turma, Nothing)
            ElseIf value And (val Is Nothing) Then
                SetColumnValue(Columns.Fk_Turma, CType(0, Integer))
            End If
        End Set
    End Property

     <XmlAttribute("Fk_OfertaTurno")> _
    Public Property Fk_OfertaTurno() As Integer
        Get
            Dim val As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_OfertaTurno)
            If Not val.HasValue Then
                Return 0
            End If
            Return val.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_OfertaTurno, value)
        End Set
    End Property

        <XmlIgnore()> _
    Public Property Fk_OfertaTurnoHasValue() As Boolean
        Get
            ' Reads Integer? directly so that NULL and a stored 0 give different answers.
            If Not GetColumnValue(Of Integer?)(Columns.Fk_OfertaTurno) Is Nothing Then
              Return True
            Else
              Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim val As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_OfertaTurno)
            If Not value Then
                SetColumnValue(Columns.Fk_OfertaTurno, Nothing)
            ElseIf value And (val Is Nothing) Then
                SetColumnValue(Columns.Fk_OfertaTurno, CType(0, Integer))
            End If
        End Set
    End Property

     <XmlAttribute("Fk_Disciplina")> _
    Public Property Fk_Disciplina() As Integer
        Get
            ' A NULL FK_Disciplina and a stored 0 both come back as 0 from this getter.
            Dim val As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Disciplina)
            If Not val.HasValue Then
                Return 0
            End If
            Return val.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_Disciplina, value)
        End Set
    End Property

        <XmlIgnore()> _
    Public Property Fk_DisciplinaHasValue() As Boolean
        Get
            If Not GetColumnValue(Of Integer?)(Columns.Fk_Disciplina) Is Nothing Then
              Return True
            Else
              Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim val As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Disciplina)
            If Not value Then
                ' Setting False always writes NULL, even when the column was already NULL.
                SetColumnValue(Columns.Fk_Disciplina, Nothing)
            ElseIf value And (val Is Nothing) Then
                SetColumnValue(Columns.Fk_Disciplina, CType(0, Integer))
            End If
        End Set
    End Property

     <XmlAttribute("NumeroSumario")> _
    Public Property NumeroSumario() As Integer
        Get
            Dim val As Integer? = GetColumnValue(Of Integer?)(Columns.NumeroSumario)
            If Not val.HasValue Then
                Return 0
            End If
            Return val.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.NumeroSumario, value)
        End Set
    End Property

        <XmlIgnore()> _
    Public Property NumeroSumarioHasValue() As Boolean
        Get
            ' True for any stored number, including 0, and False only for NULL.
            If Not GetColumnValue(Of Integer?)(Columns.NumeroSumario) Is Nothing Then
              Return True
            Else
              Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim val As Integer? = GetColumnValue(Of Integer?)(Columns.NumeroSumario)
            If Not value Then
                SetColumnValue(Columns.NumeroSumario, Nothing)
            ElseIf value And (val Is Nothing) Then
                SetColumnValue(Columns.NumeroSumario, CType(0, Integer))
            End If
        End Set
    End Property

     ''' <summary>
     ''' String columns have no HasValue companion. A NULL reads back as Nothing, not as an empty
     ''' string.
     ''' </summary>
     <XmlAttribute("Descricao")> _
    Public Property Descricao() As String
        Get
            ' Returns the stored text as it is, with no trimming and no conversion of NULL to an
            ' empty string.
            Return GetColumnValue(Of String)(Columns.Descricao)
        End Get
        Set(ByVal value As String)
            ' Assigning Nothing is how this text column is set back to NULL.
            SetColumnValue(Columns.Descricao, value)
        End Set
    End Property

     <XmlAttribute("Fk_DistribuicaoModulo")> _
    Public Property Fk_DistribuicaoModulo() As Integer
        Get
            Dim val As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_DistribuicaoModulo)
            If Not val.HasValue Then
                Return 0
            End If
            Return val.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_DistribuicaoModulo, value)
        End Set
    End Property

        <XmlIgnore()> _
    Public Property Fk_DistribuicaoModuloHasValue() As Boolean
        Get
            ' Same NULL test as the other Integer columns, applied to FK_DistribuicaoModulo.
            If Not GetColumnValue(Of Integer?)(Columns.Fk_DistribuicaoModulo) Is Nothing Then
              Return True
            Else
              Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim val As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_DistribuicaoModulo)
            If Not value Then
                SetColumnValue(Columns.Fk_DistribuicaoModulo, Nothing)
            ElseIf value And (val Is Nothing) Then
                SetColumnValue(Columns.Fk_DistribuicaoModulo, CType(0, Integer))
            End If
        End Set
    End Property

     <XmlAttribute("HoraInicio")> _
    Public Property HoraInicio() As String
        Get
            ' HoraInicio and HoraFim are independent strings. Nothing here checks their format or
            ' that one comes before the other.
            Return GetColumnValue(Of String)(Columns.HoraInicio)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.HoraInicio, value)
        End Set
    End Property

     <XmlAttribute("HoraFim")> _
    Public Property HoraFim() As String
        Get
            Return GetColumnValue(Of String)(Columns.HoraFim)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.HoraFim, value)
        End Set
    End Property

     <XmlAttribute("Fk_Utilizador")> _
    Public Property Fk_Utilizador() As Integer
        Get
            Dim val As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Utilizador)
            If Not val.HasValue Then
                Return 0
            End If
            Return val.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_Utilizador, value)
        End Set
    End Property

        <XmlIgnore()> _
    Public Property Fk_UtilizadorHasValue() As Boolean
        Get
            ' Reads the nullable form so that a stored 0 in FK_Utilizador still reports True.
            If Not GetColumnValue(Of Integer?)(Columns.Fk_Utilizador) Is Nothing Then
              Return True
            Else
              Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim val As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Utilizador)
            If Not value Then
                SetColumnValue(Columns.Fk_Utilizador, Nothing)
            ElseIf value And (val Is Nothing) Then
                SetColumnValue(Columns.Fk_Utilizador, CType(0, Integer))
            End If
        End Set
    End Property

     <XmlAttribute("TipoUtilizador")> _
    Public Property TipoUtilizador() As String
        Get
            Return GetColumnValue(Of String)(Columns.TipoUtilizador)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.TipoUtilizador, value)
        End Set
    End Property

     <XmlAttribute("EnderecoIP")> _
    Public Property EnderecoIP() As String
        Get
            ' Any string is accepted. The 50-character length is recorded only in the schema and
            ' is not checked by this setter.
            Return GetColumnValue(Of String)(Columns.EnderecoIP)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.EnderecoIP, value)
        End Set
    End Property

     ''' <summary>
     ''' The audit columns are plain columns. Insert and Update write whatever the caller passes,
     ''' including CreatedOn on an update.
     ''' </summary>
     <XmlAttribute("CreatedOn")> _
    Public Property CreatedOn() As DateTime
        Get
            Dim val As DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
            If Not val.HasValue Then
                Return New DateTime(1900, 1, 1)
            End If
            Return val.Value
        End Get
        Set(ByVal value As DateTime)
            SetColumnValue(Columns.CreatedOn, value)
        End Set
    End Property

        <XmlIgnore()> _
    Public Property CreatedOnHasValue() As Boolean
        Get
            ' True for any stored date, including one equal to the getter's 1900 fallback.
            If Not GetColumnValue(Of DateTime?)(Columns.CreatedOn) Is Nothing Then
              Return True
            Else
              Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim val As DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
            If Not value Then
                SetColumnValue(Columns.CreatedOn, Nothing)
            ElseIf value And (val Is Nothing) Then
                ' A NULL CreatedOn becomes the 1900 fallback here, so the getter's result does not
                ' change.
                SetColumnValue(Columns.CreatedOn, CType(New DateTime(1900, 1, 1), DateTime))
            End If
        End Set
    End Property

     <XmlAttribute("CreatedBy")> _
    Public Property CreatedBy() As String
        Get
            Return GetColumnValue(Of String)(Columns.CreatedBy)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.CreatedBy, value)
        End Set
    End Property

     <XmlAttribute("ModifiedOn")> _
    Public Property ModifiedOn() As DateTime
        Get
            ' Same 1900 fallback as CreatedOn and DataSumario when ModifiedOn is NULL.
            Dim val As DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
            If Not val.HasValue Then
                Return New DateTime(1900, 1, 1)
            End If
            Return val.Value
        End Get
        Set(ByVal value As DateTime)
            SetColumnValue(Columns.ModifiedOn, value)
        End Set
    End Property

        <XmlIgnore()> _
    Public Property ModifiedOnHasValue() As Boolean
        Get
            If Not GetColumnValue(Of DateTime?)(Columns.ModifiedOn) Is Nothing Then
              Return True
            Else
              Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim val As DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
            If Not value Then
                SetColumnValue(Columns.ModifiedOn, Nothing)
            ElseIf value And (val Is Nothing) Then
                ' A ModifiedOn that already holds a date keeps it; only a NULL is replaced by the
                ' fallback.
                SetColumnValue(Columns.ModifiedOn, CType(New DateTime(1900, 1, 1), DateTime))
            End If
        End Set
    End Property

     <XmlAttribute("ModifiedBy")> _
    Public Property ModifiedBy() As String
        Get
            ' Like the other text getters, NULL comes back as Nothing.
            Return GetColumnValue(Of String)(Columns.ModifiedBy)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.ModifiedBy, value)
        End Set
    End Property


#End Region

#Region "Shared Factory Methods"
    
	''' <summary>
	''' Creates a new row from all non-key columns. Every Integer and DateTime parameter is
	''' non-nullable, so this method never writes NULL to those columns; passing 0 stores 0. To
	''' store NULL, use an instance and set the HasValue property to False.
	''' </summary>
	Public Shared Sub Insert(varFk_Sumario As Integer,varFk_Professor As Integer,varDataSumario As DateTime,varFk_TempoLectivo As Integer,varFk_Turma As Integer,varFk_OfertaTurno As Integer,varFk_Disciplina As Integer,varNumeroSumario As Integer,varDescricao As String,varFk_DistribuicaoModulo As Integer,varHoraInicio As String,varHoraFim As String,varFk_Utilizador As Integer,varTipoUtilizador As String,varEnderecoIP As String,varCreatedOn As DateTime,varCreatedBy As String,varModifiedOn As DateTime,varModifiedBy As String)
	    ' The parameters follow the order of the Columns fields with the key left out, 19 in all.
	    ' The parameterless constructor marks the item new, so Save inserts a row and the key is
	    ' left for the database.
	    Dim item As New ProfessorSumarioApagado()
	    
		item.Fk_Sumario = varFk_Sumario
		
		item.Fk_Professor = varFk_Professor
		
		' A DateTime argument left at its default, DateTime.MinValue, is written as given. The
		' setter does not swap it for the getter's 1900 fallback.
		item.DataSumario = varDataSumario
		
		item.Fk_TempoLectivo = varFk_TempoLectivo
		
		item.Fk_Turma = varFk_Turma
		
		item.Fk_OfertaTurno = varFk_OfertaTurno
		
		item.Fk_Disciplina = varFk_Disciplina
		
		item.NumeroSumario = varNumeroSumario
		
		' Passing Nothing for any of the seven text parameters stores NULL in that column.
		item.Descricao = varDescricao
		
		item.Fk_DistribuicaoModulo = varFk_DistribuicaoModulo
		
		item.HoraInicio = varHoraInicio
		
		item.HoraFim = varHoraFim
		
		item.Fk_Utilizador = varFk_Utilizador
		
		item.TipoUtilizador = varTipoUtilizador
		
		item.EnderecoIP = varEnderecoIP
		
		item.CreatedOn = varCreatedOn
		
		item.CreatedBy = varCreatedBy
		
		item.ModifiedOn = varModifiedOn
		
		item.ModifiedBy = varModifiedBy
		
	    ' The user name passed to Save comes from the web request when one exists. Otherwise, for
	    ' example in a background or non-web thread, it comes from the thread principal.
	    If Not System.Web.HttpContext.Current Is Nothing Then
	        ' The item is local and the Sub returns nothing, so the key assigned on insert is not
	        ' handed back to the caller.
	        item.Save(System.Web.HttpContext.Current.User.Identity.Name)
	    Else
	        ' No Try block surrounds Save, so any exception it throws reaches the caller of
	        ' Insert.
	        item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
	    End If
	End Sub
	
	''' <summary>
	''' Overwrites every column of the row whose key is varPk_ProfessorSumarioApagado with the
	''' values given. The row is never read first, so any argument left at a default, such as 0 or
	''' an empty CreatedBy, replaces the stored value.
	''' </summary>
	Public Shared Sub Update(varPk_ProfessorSumarioApagado As Integer,varFk_Sumario As Integer,varFk_Professor As Integer,varDataSumario As DateTime,varFk_TempoLectivo As Integer,varFk_Turma As Integer,varFk_OfertaTurno As Integer,varFk_Disciplina As Integer,varNumeroSumario As Integer,varDescricao As String,varFk_DistribuicaoModulo As Integer,varHoraInicio As String,varHoraFim As String,varFk_Utilizador As Integer,varTipoUtilizador As String,varEnderecoIP As String,varCreatedOn As DateTime,varCreatedBy As String,varModifiedOn As DateTime,varModifiedBy As String)
	    ' The parameterless constructor applies defaults and marks the item new. All columns are
	    ' then overwritten by the assignments below.
	    Dim item As New ProfessorSumarioApagado()
	    
		' The key is the one argument Insert does not take. It picks the row that Save writes to
		' once IsNew is cleared.
		item.Pk_ProfessorSumarioApagado = varPk_ProfessorSumarioApagado
		
		' No HasValue setter runs, so a column that is NULL in the table holds a value afterwards.
		' For example, an argument of 0 turns a NULL FK_Sumario into 0.
		item.Fk_Sumario = varFk_Sumario
		
		item.Fk_Professor = varFk_Professor
		
		' The date passed here replaces the stored one. Passing the 1900 fallback stores that
		' date, not NULL.
		item.DataSumario = varDataSumario
		
		item.Fk_TempoLectivo = varFk_TempoLectivo
		
		item.Fk_Turma = varFk_Turma
		
		item.Fk_OfertaTurno = varFk_OfertaTurno
		
		item.Fk_Disciplina = varFk_Disciplina
		
		item.NumeroSumario = varNumeroSumario
		
		' Text arguments are the only ones that can write NULL through Update, by passing Nothing.
		item.Descricao = varDescricao
		
		item.Fk_DistribuicaoModulo = varFk_DistribuicaoModulo
		
		item.HoraInicio = varHoraInicio
		
		item.HoraFim = varHoraFim
		
		item.Fk_Utilizador = varFk_Utilizador
		
		item.TipoUtilizador = varTipoUtilizador
		
		item.EnderecoIP = varEnderecoIP
		
		item.CreatedOn = varCreatedOn
		
		item.CreatedBy = varCreatedBy
		
		item.ModifiedOn = varModifiedOn
		
		item.ModifiedBy = varModifiedBy
		
	    ' Without this, the item built above is still marked new and Save would insert a second
	    ' row instead of updating the keyed one.
	    item.IsNew = False
	    ' Same choice of user name as in Insert: the web request user when present, else the
	    ' thread principal.
	    If Not System.Web.HttpContext.Current Is Nothing Then
	        ' No Try block surrounds Save, so any exception it throws passes to the caller of
	        ' Update.
	        item.Save(System.Web.HttpContext.Current.User.Identity.Name)
	    Else
	        item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
	    End If
	End Sub
	
#End Region
	
#Region "Typed Columns"
    
    
    ''' <summary>
    ''' The typed column properties index Schema.Columns by position. The positions follow the order
    ''' of schema.Columns.Add in GetTableSchema, so adding, removing or reordering a column there
    ''' shifts these indexes.
    ''' </summary>
    Public Shared ReadOnly Property Pk_ProfessorSumarioApagadoColumn() As TableSchema.TableColumn
        Get
            ' Position 0 is the key because it is the first column GetTableSchema adds.
            Return Schema.Columns(0)
        End Get
    End Property
    
    
    Public Shared ReadOnly Property Fk_SumarioColumn() As TableSchema.TableColumn
        Get
            ' Position 1 is FK_Sumario, the second column added.
            Return Schema.Columns(1)
        End Get
    End Property
    
    
    Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
        Get
            ' Position 2 is FK_Professor, the third column added.
            Return Schema.Columns(2)
        End Get
    End Property
    
    
    Public Shared ReadOnly Property DataSumarioColumn() As TableSchema.TableColumn
        Get
            ' Position 3 holds DataSumario, the first of the three DateTime columns.
            Return Schema.Columns(3)
        End Get
    End Property
    
    
    Public Shared ReadOnly Property Fk_TempoLectivoColumn() As TableSchema.TableColumn
        Get
            ' Position 4 is FK_TempoLectivo, the fifth column added.
            Return Schema.Columns(4)
        End Get
    End Property
    
    
    Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
        Get
            ' Position 5 is FK_Turma, the sixth column added.
            Return Schema.Columns(5)
        End Get
    End Property
    
    
    Public Shared ReadOnly Property Fk_OfertaTurnoColumn() As TableSchema.TableColumn
        Get
            ' Position 6 is FK_OfertaTurno, the seventh column added.
            Return Schema.Columns(6)
        End Get
    End Property
    
    
    Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
        Get
            ' Position 7 is FK_Disciplina, the eighth column added.
            Return Schema.Columns(7)
        End Get
    End Property
    
    
    Public Shared ReadOnly Property NumeroSumarioColumn() As TableSchema.TableColumn
        Get
            ' Position 8 is NumeroSumario, the last Int32 before the first text column.
            Return Schema.Columns(8)
        End Get
    End Property
    
    
    Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
        Get
            ' Position 9 is Descricao, the text column registered with Int32.MaxValue as its
            ' length.
            Return Schema.Columns(9)
        End Get
    End Property
    
    
    Public Shared ReadOnly Property Fk_DistribuicaoModuloColumn() As TableSchema.TableColumn
        Get
            ' Position 10, FK_DistribuicaoModulo, sits between text columns at 9 and 11, so
            ' positions do not group columns by type.
            Return Schema.Columns(10)
        End Get
    End Property
    
    
    Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
        Get
            ' HoraInicio is at 11 and HoraFim at 12, matching the order of their Adds.
            Return Schema.Columns(11)
        End Get
    End Property
    
    
    Public Shared ReadOnly Property HoraFimColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(12)
        End Get
    End Property
    
    
    Public Shared ReadOnly Property Fk_UtilizadorColumn() As TableSchema.TableColumn
        Get
            ' Position 13, FK_Utilizador, is the last Int32 column in the table.
            Return Schema.Columns(13)
        End Get
    End Property
    
    
    Public Shared ReadOnly Property TipoUtilizadorColumn() As TableSchema.TableColumn
        Get
            ' Position 14 is TipoUtilizador, the only text column with a 255-character limit.
            Return Schema.Columns(14)
        End Get
    End Property
    
    
    Public Shared ReadOnly Property EnderecoIPColumn() As TableSchema.TableColumn
        Get
            ' Position 15 is EnderecoIP, just before the four audit columns.
            Return Schema.Columns(15)
        End Get
    End Property
    
    
    Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
        Get
            ' Positions 16 to 19 are the audit columns, starting with CreatedOn here.
            Return Schema.Columns(16)
        End Get
    End Property
    
    
    Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
        Get
            ' Position 17 is CreatedBy, between the two audit dates.
            Return Schema.Columns(17)
        End Get
    End Property
    
    
    Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
        Get
            ' Position 18 is ModifiedOn, the third DateTime column.
            Return Schema.Columns(18)
        End Get
    End Property
    
    
    ''' <summary>
    ''' Index 19 is the last of the 20 columns added in GetTableSchema.
    ''' </summary>
    Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(19)
        End Get
    End Property
    
	
	
#End Region	
End Class
End Namespace
