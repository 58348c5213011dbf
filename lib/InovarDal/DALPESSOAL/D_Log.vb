Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_LOG table.
	''' </summary>
	<Serializable()> _
	Public Partial Class D_Log
		Inherits ActiveRecord(Of D_Log)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record. The schema is built first so the default and mark-new steps work
		''' against the D_LOG columns. MarkNew then flags the instance as new, so saving it inserts
		''' a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is True, ForceDefaults runs in place of InitSetDefaults. When
		''' it is False, neither default step runs and the record is only marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps SetDefaults so the three constructors that apply defaults share one call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row through LoadByKey. The only primary key defined in GetTableSchema
		''' is PK_Log, so keyID is matched against that column. Defaults are applied before the
		''' load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row through LoadByParam using a column name and value. Passing a name from the
		''' Columns structure keeps columnName matching a column defined in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' All four constructors call this before touching any column value, because the column
		''' accessors depend on the schema that GetTableSchema builds and registers.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the shared schema lazily on first access. Static callers such as CreateQuery and
		''' the typed column properties therefore work before any D_Log instance exists.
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
		''' Builds the D_LOG table description, guarded by IsSchemaInitialized. The order of the
		''' Columns.Add calls below fixes the positional indexes read by the typed column
		''' properties, so moving or inserting a block shifts every later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name passed here must match the one used with AddSchema at the end
				' of this method. Otherwise the schema is built for one provider and registered
				' with another.
				Dim schema As New TableSchema.Table("D_LOG", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarRegistoLOG As New TableSchema.TableColumn(schema)
				colvarRegistoLOG.ColumnName = "RegistoLOG"
				colvarRegistoLOG.DataType = DbType.String
				colvarRegistoLOG.MaxLength = 0
				colvarRegistoLOG.AutoIncrement = False
				colvarRegistoLOG.IsNullable = True
				colvarRegistoLOG.IsPrimaryKey = False
				colvarRegistoLOG.IsForeignKey = False
				colvarRegistoLOG.IsReadOnly = False
				schema.Columns.Add(colvarRegistoLOG)

				Dim colvarTipoLOG As New TableSchema.TableColumn(schema)
				colvarTipoLOG.ColumnName = "TipoLOG"
				colvarTipoLOG.DataType = DbType.String
				colvarTipoLOG.MaxLength = 0
				colvarTipoLOG.AutoIncrement = False
				colvarTipoLOG.IsNullable = True
				colvarTipoLOG.IsPrimaryKey = False
				colvarTipoLOG.IsForeignKey = False
				colvarTipoLOG.IsReadOnly = False
				schema.Columns.Add(colvarTipoLOG)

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
				colvarCreatedBy.MaxLength = 0
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

				Dim colvarAnoEconomico As New TableSchema.TableColumn(schema)
				colvarAnoEconomico.ColumnName = "AnoEconomico"
				colvarAnoEconomico.DataType = DbType.Int32
				colvarAnoEconomico.MaxLength = 0
				colvarAnoEconomico.AutoIncrement = False
				colvarAnoEconomico.IsNullable = True
				colvarAnoEconomico.IsPrimaryKey = False
				colvarAnoEconomico.IsForeignKey = False
				colvarAnoEconomico.IsReadOnly = False
				schema.Columns.Add(colvarAnoEconomico)

				' FK_Pessoal is declared with IsForeignKey False, so this schema carries no
				' relation to another table for it.
				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

				' PK_Log is the one primary key and is auto-incremented and non-nullable. That is
				' why its property reads a plain Integer with no null fallback.
				Dim colvarPk_Log As New TableSchema.TableColumn(schema)
				colvarPk_Log.ColumnName = "PK_Log"
				colvarPk_Log.DataType = DbType.Int32
				colvarPk_Log.MaxLength = 0
				colvarPk_Log.AutoIncrement = True
				colvarPk_Log.IsNullable = False
				colvarPk_Log.IsPrimaryKey = True
				colvarPk_Log.IsForeignKey = False
				colvarPk_Log.IsReadOnly = False
				schema.Columns.Add(colvarPk_Log)

				' BaseSchema is assigned here, so the Schema property returns this table object
				' from then on and skips rebuilding.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("D_LOG", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema triggers schema creation if needed, so a query can be built without
		''' constructing a D_Log first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("RegistoLOG")> _
		Public Property RegistoLOG() As String
			Get
				Return GetColumnValue(Of String)(Columns.RegistoLOG)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.RegistoLOG, value)
			End Set
		End Property

		<XmlAttribute("TipoLOG")> _
		Public Property TipoLOG() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoLOG)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoLOG, value)
			End Set
		End Property

		''' <summary>
		''' A null CreatedOn reads as 1 January 1900 instead of failing. Use CreatedOnHasValue to
		''' tell that fallback apart from a stored date.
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
		''' Setting False writes Nothing to CreatedOn. Setting True writes 1900-01-01 only when the
		''' column is currently null, so an existing date is left untouched.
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
		''' A null AnoEconomico reads as 0, so a stored 0 and a missing value look the same through
		''' this property. AnoEconomicoHasValue distinguishes them.
		''' </summary>
		<XmlAttribute("AnoEconomico")> _
		Public Property AnoEconomico() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEconomico)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoEconomico, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores 0. Setting True on a column already holding, for
		''' example, 5 keeps 5. Setting False clears the column to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoEconomicoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEconomico) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEconomico)
				If Not value Then
					SetColumnValue(Columns.AnoEconomico, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoEconomico, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The XML attribute is spelled Fk_Pessoal while the database column is FK_Pessoal; only
		''' the Columns entry carries the database spelling. A null reads as 0.
		''' </summary>
		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		''' <summary>
		''' Works the same way as AnoEconomicoHasValue: False clears to null, and True fills 0 only
		''' when the column is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads the auto-incremented key as a plain Integer. Unlike the nullable integer columns,
		''' it has no HasValue companion.
		''' </summary>
		<XmlAttribute("Pk_Log")> _
		Public Property Pk_Log() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Log)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Log, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column accessors index Schema.Columns by position. Index 0 is RegistoLOG only
		''' because it is the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property RegistoLOGColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property TipoLOGColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property AnoEconomicoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 is PK_Log, the seventh and last column added. Adding a column earlier in
		''' GetTableSchema would require renumbering this accessor and any after the insertion
		''' point.
		''' </summary>
		Public Shared ReadOnly Property Pk_LogColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used as keys for GetColumnValue and SetColumnValue. Each
		''' string must match a ColumnName set in GetTableSchema, or reads and writes miss the
		''' column.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared RegistoLOG As String = "RegistoLOG"
			Public Shared TipoLOG As String = "TipoLOG"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared AnoEconomico As String = "AnoEconomico"
			''' <summary>
			''' Spelled FK_Pessoal to match the database column, while the field and property names
			''' use Fk_Pessoal.
			''' </summary>
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared Pk_Log As String = "PK_Log"
		End Structure
#End Region
	End Class
End Namespace
