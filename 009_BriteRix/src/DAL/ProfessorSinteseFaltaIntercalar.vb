Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProfessorSinteseFaltaIntercalar table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorSinteseFaltaIntercalar
		Inherits ActiveRecord(Of ProfessorSinteseFaltaIntercalar)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record for insertion. The schema is made ready first, so that
		''' SetDefaults and MarkNew have the column list to work on. MarkNew flags the record as
		''' new, so a later save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one skips SetDefaults. With True it calls
		''' ForceDefaults instead; with False the columns are left untouched. In both cases the
		''' record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Forwards to the base class's SetDefaults. The parameterless, key and column-value
		''' constructors call it; the Boolean constructor does not.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row whose PK_ProfessorSinteseFaltaIntercalar equals keyID. Defaults
		''' are applied before LoadByKey, so the loaded values overwrite them and not the reverse.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column against a value instead of the key. Pass a name from the
		''' Columns structure, such as Columns.Fk_TipoFalta with an Integer value, so that it
		''' matches a ColumnName set in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, and so does Schema, so the table definition exists
		''' before any column is read, written or loaded.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access. This lets CreateQuery and the typed column properties
		''' work before any instance has been constructed.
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
		''' The build runs only while the base class reports the schema as not initialized. It fills
		''' a local table and assigns BaseSchema only at the end.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table is bound to the provider registered as SubSonicProvider. The same
				' provider name is used again when the finished schema is registered below.
				Dim schema As New TableSchema.Table("P_ProfessorSinteseFaltaIntercalar", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and that order is the index each typed
				' column property reads. The primary key is 0, FK_ProfessorSinteseIntercalar is 1,
				' FK_TipoFalta is 2, and so on up to DeletedBy at 10. Inserting or moving an Add
				' call here shifts those indexes.
				Dim colvarPk_ProfessorSinteseFaltaIntercalar As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorSinteseFaltaIntercalar.ColumnName = "PK_ProfessorSinteseFaltaIntercalar"
				colvarPk_ProfessorSinteseFaltaIntercalar.DataType = DbType.Int32
				colvarPk_ProfessorSinteseFaltaIntercalar.MaxLength = 0
				' Identity key, marked AutoIncrement and not nullable, so the database is expected
				' to supply its value on insert.
				colvarPk_ProfessorSinteseFaltaIntercalar.AutoIncrement = True
				colvarPk_ProfessorSinteseFaltaIntercalar.IsNullable = False
				colvarPk_ProfessorSinteseFaltaIntercalar.IsPrimaryKey = True
				colvarPk_ProfessorSinteseFaltaIntercalar.IsForeignKey = False
				colvarPk_ProfessorSinteseFaltaIntercalar.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorSinteseFaltaIntercalar)

				' Named after the key of P_ProfessorSinteseIntercalar but not flagged as a foreign
				' key in this schema. It is nullable, and the Fk_ProfessorSinteseIntercalar
				' property reports that through its HasValue companion.
				Dim colvarFk_ProfessorSinteseIntercalar As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorSinteseIntercalar.ColumnName = "FK_ProfessorSinteseIntercalar"
				colvarFk_ProfessorSinteseIntercalar.DataType = DbType.Int32
				colvarFk_ProfessorSinteseIntercalar.MaxLength = 0
				colvarFk_ProfessorSinteseIntercalar.AutoIncrement = False
				colvarFk_ProfessorSinteseIntercalar.IsNullable = True
				colvarFk_ProfessorSinteseIntercalar.IsPrimaryKey = False
				colvarFk_ProfessorSinteseIntercalar.IsForeignKey = False
				colvarFk_ProfessorSinteseIntercalar.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorSinteseIntercalar)

				Dim colvarFk_TipoFalta As New TableSchema.TableColumn(schema)
				colvarFk_TipoFalta.ColumnName = "FK_TipoFalta"
				colvarFk_TipoFalta.DataType = DbType.Int32
				colvarFk_TipoFalta.MaxLength = 0
				colvarFk_TipoFalta.AutoIncrement = False
				colvarFk_TipoFalta.IsNullable = True
				colvarFk_TipoFalta.IsPrimaryKey = False
				colvarFk_TipoFalta.IsForeignKey = False
				colvarFk_TipoFalta.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoFalta)

				' TotalDias and TotalHoras are Double, so fractional amounts such as 0.5 days or
				' 1.5 hours can be stored.
				Dim colvarTotalDias As New TableSchema.TableColumn(schema)
				colvarTotalDias.ColumnName = "TotalDias"
				colvarTotalDias.DataType = DbType.Double
				colvarTotalDias.MaxLength = 0
				colvarTotalDias.AutoIncrement = False
				colvarTotalDias.IsNullable = True
				colvarTotalDias.IsPrimaryKey = False
				colvarTotalDias.IsForeignKey = False
				colvarTotalDias.IsReadOnly = False
				schema.Columns.Add(colvarTotalDias)

				Dim colvarTotalHoras As New TableSchema.TableColumn(schema)
				colvarTotalHoras.ColumnName = "TotalHoras"
				colvarTotalHoras.DataType = DbType.Double
				colvarTotalHoras.MaxLength = 0
				colvarTotalHoras.AutoIncrement = False
				colvarTotalHoras.IsNullable = True
				colvarTotalHoras.IsPrimaryKey = False
				colvarTotalHoras.IsForeignKey = False
				colvarTotalHoras.IsReadOnly = False
				schema.Columns.Add(colvarTotalHoras)

				' The six audit columns that follow are all nullable: created, modified and
				' deleted, each as a date plus a user name. Each name column allows up to 250
				' characters.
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
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 250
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
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 250
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 250
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				' BaseSchema is assigned only after all eleven columns are added, so this build
				' never publishes a partial column list.
				BaseSchema = schema
				' Registers the finished table with the provider under its table name, so
				' provider-level lookups of P_ProfessorSinteseFaltaIntercalar find this
				' definition.
				DataService.Providers("SubSonicProvider").AddSchema("P_ProfessorSinteseFaltaIntercalar", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema, so the table definition is built first when no instance exists yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key column is not nullable, so it is read directly as an Integer with no null
		''' handling.
		''' </summary>
		<XmlAttribute("Pk_ProfessorSinteseFaltaIntercalar")> _
		Public Property Pk_ProfessorSinteseFaltaIntercalar() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorSinteseFaltaIntercalar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorSinteseFaltaIntercalar, value)
			End Set
		End Property

		''' <summary>
		''' A nullable column exposed as a plain Integer. A null reads as 0, so the getter cannot
		''' tell a null from a stored 0; use Fk_ProfessorSinteseIntercalarHasValue for that. Setting
		''' any Integer, including 0, stores a non-null value.
		''' </summary>
		<XmlAttribute("Fk_ProfessorSinteseIntercalar")> _
		Public Property Fk_ProfessorSinteseIntercalar() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSinteseIntercalar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorSinteseIntercalar, value)
			End Set
		End Property

		''' <summary>
		''' Companion flag, excluded from XML. Reading it reports whether the column is non-null.
		''' Writing False stores null. Writing True stores 0 only when the column is null and
		''' otherwise keeps the current value, so a stored 7 stays 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorSinteseIntercalarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSinteseIntercalar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSinteseIntercalar)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorSinteseIntercalar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorSinteseIntercalar, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same null-to-0 mapping. Because XmlSerializer reads this getter, a null
		''' FK_TipoFalta is written as the attribute value 0 and comes back as a stored, non-null 0.
		''' </summary>
		<XmlAttribute("Fk_TipoFalta")> _
		Public Property Fk_TipoFalta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoFalta, value)
			End Set
		End Property

		''' <summary>
		''' The Integer setter cannot express null, so set this to False before saving to store null
		''' in FK_TipoFalta.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TipoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoFalta, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null total reads as 0. TotalDiasHasValue tells whether 0 was stored or the column is
		''' null.
		''' </summary>
		<XmlAttribute("TotalDias")> _
		Public Property TotalDias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalDias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalDias, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TotalDiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalDias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalDias)
				If Not value Then
					SetColumnValue(Columns.TotalDias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalDias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same pattern as TotalDias: a null reads as 0, and TotalHorasHasValue separates a null
		''' from a stored 0.
		''' </summary>
		<XmlAttribute("TotalHoras")> _
		Public Property TotalHoras() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalHoras)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalHoras, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TotalHorasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalHoras) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalHoras)
				If Not value Then
					SetColumnValue(Columns.TotalHoras, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalHoras, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null CreatedOn reads as 1 January 1900. That is the same date CreatedOnHasValue = True
		''' writes into a null column, so the getter returns the same value before and after.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		''' <summary>
		''' Writing True into a null CreatedOn stores 1 January 1900. CreatedOn then reads
		''' unchanged, but the column is no longer null.
		''' </summary>
		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' String columns have no HasValue companion and no fallback value. Whatever GetColumnValue
		''' returns is passed straight through; the schema allows up to 250 characters.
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

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		''' <summary>
		''' Nothing in this class sets DeletedOn or DeletedBy or filters rows by them; they are
		''' ordinary nullable columns here.
		''' </summary>
		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column accessors index Schema.Columns by position. Each index must match the
		''' order of the Add calls in GetTableSchema, starting with
		''' PK_ProfessorSinteseFaltaIntercalar at 0.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorSinteseFaltaIntercalarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorSinteseIntercalarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property TotalDiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property TotalHorasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10 is the eleventh and last column added, DeletedBy. A column appended after it
		''' would sit at 11 and have no accessor here.
		''' </summary>
		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names as shared strings, used by every property and by callers
		''' of LoadByParam. Each value must equal a ColumnName set in GetTableSchema. The strings
		''' keep the schema's PK_ and FK_ spelling, while the property names use Pk_ and Fk_.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member. Every other
			''' member here is Shared, so this field is what lets the structure compile.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ProfessorSinteseFaltaIntercalar As String = "PK_ProfessorSinteseFaltaIntercalar"
			Public Shared Fk_ProfessorSinteseIntercalar As String = "FK_ProfessorSinteseIntercalar"
			Public Shared Fk_TipoFalta As String = "FK_TipoFalta"
			Public Shared TotalDias As String = "TotalDias"
			Public Shared TotalHoras As String = "TotalHoras"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared DeletedBy As String = "DeletedBy"
		End Structure
#End Region
	End Class
End Namespace
