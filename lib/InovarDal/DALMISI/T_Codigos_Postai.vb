Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the T_CODIGOS_POSTAIS table.
	''' </summary>
	<Serializable()> _
	Public Partial Class T_Codigos_Postai
		Inherits ActiveRecord(Of T_Codigos_Postai)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The shared schema is built first, so the default values and
		''' the new-record mark apply against the registered column list. The other constructors
		''' keep the same schema-first order.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, neither SetDefaults nor ForceDefaults runs before
		''' MarkNew. When it is True, the database-side defaults are forced instead of the ordinary
		''' ones.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Three constructors use this indirection; the Boolean constructor bypasses it. This keeps
		''' the defaults step in one place.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key, PK_T_Codigos_Postais. Unlike the parameterless
		''' constructor it does not call MarkNew, so the load decides the record state.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. Pass a name from the Columns structure, such as
		''' Columns.Codigo_Postal, so it matches a column registered in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point for schema setup. Repeated calls are harmless because GetTableSchema
		''' builds the table only while IsSchemaInitialized is False.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access. Static callers such as CreateQuery or the typed
		''' column properties therefore work before any instance has been constructed.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The guard keeps the column list from being built and registered with the provider
			' more than once.
			If Not IsSchemaInitialized Then
				' The same provider name appears in the AddSchema call at the end of this block,
				' so both must change together.
				Dim schema As New TableSchema.Table("T_CODIGOS_POSTAIS", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order that the typed column properties rely on,
				' because they fetch by position: PK_T_Codigos_Postais 0, Codigo 1, Codigo_Postal
				' 2, CP3 3, ID 4, Id_Codigo_Postal 5, Localidade 6, PK_Codigo_Postal 7,
				' PK_Codigos_Postais 8. Inserting or reordering a column shifts every later index.
				Dim colvarPk_T_Codigos_Postais As New TableSchema.TableColumn(schema)
				colvarPk_T_Codigos_Postais.ColumnName = "PK_T_Codigos_Postais"
				colvarPk_T_Codigos_Postais.DataType = DbType.Int32
				colvarPk_T_Codigos_Postais.MaxLength = 0
				' This is the table's only primary key and only auto-increment column. Every other
				' column below is nullable, and each nullable integer among them gets a HasValue
				' companion property.
				colvarPk_T_Codigos_Postais.AutoIncrement = True
				colvarPk_T_Codigos_Postais.IsNullable = False
				colvarPk_T_Codigos_Postais.IsPrimaryKey = True
				colvarPk_T_Codigos_Postais.IsForeignKey = False
				colvarPk_T_Codigos_Postais.IsReadOnly = False
				schema.Columns.Add(colvarPk_T_Codigos_Postais)

				Dim colvarCodigo As New TableSchema.TableColumn(schema)
				colvarCodigo.ColumnName = "Codigo"
				colvarCodigo.DataType = DbType.String
				colvarCodigo.MaxLength = 0
				colvarCodigo.AutoIncrement = False
				colvarCodigo.IsNullable = True
				colvarCodigo.IsPrimaryKey = False
				colvarCodigo.IsForeignKey = False
				colvarCodigo.IsReadOnly = False
				schema.Columns.Add(colvarCodigo)

				Dim colvarCodigo_Postal As New TableSchema.TableColumn(schema)
				colvarCodigo_Postal.ColumnName = "Codigo_Postal"
				colvarCodigo_Postal.DataType = DbType.String
				colvarCodigo_Postal.MaxLength = 0
				colvarCodigo_Postal.AutoIncrement = False
				colvarCodigo_Postal.IsNullable = True
				colvarCodigo_Postal.IsPrimaryKey = False
				colvarCodigo_Postal.IsForeignKey = False
				colvarCodigo_Postal.IsReadOnly = False
				schema.Columns.Add(colvarCodigo_Postal)

				Dim colvarCP3 As New TableSchema.TableColumn(schema)
				colvarCP3.ColumnName = "CP3"
				colvarCP3.DataType = DbType.String
				colvarCP3.MaxLength = 0
				colvarCP3.AutoIncrement = False
				colvarCP3.IsNullable = True
				colvarCP3.IsPrimaryKey = False
				colvarCP3.IsForeignKey = False
				colvarCP3.IsReadOnly = False
				schema.Columns.Add(colvarCP3)

				Dim colvarId As New TableSchema.TableColumn(schema)
				' The database column is spelled "ID", while the property is named Id. The Columns
				' structure carries the exact spelling.
				colvarId.ColumnName = "ID"
				colvarId.DataType = DbType.Int32
				colvarId.MaxLength = 0
				colvarId.AutoIncrement = False
				colvarId.IsNullable = True
				colvarId.IsPrimaryKey = False
				colvarId.IsForeignKey = False
				colvarId.IsReadOnly = False
				schema.Columns.Add(colvarId)

				Dim colvarId_Codigo_Postal As New TableSchema.TableColumn(schema)
				colvarId_Codigo_Postal.ColumnName = "Id_Codigo_Postal"
				colvarId_Codigo_Postal.DataType = DbType.Int32
				colvarId_Codigo_Postal.MaxLength = 0
				colvarId_Codigo_Postal.AutoIncrement = False
				colvarId_Codigo_Postal.IsNullable = True
				colvarId_Codigo_Postal.IsPrimaryKey = False
				colvarId_Codigo_Postal.IsForeignKey = False
				colvarId_Codigo_Postal.IsReadOnly = False
				schema.Columns.Add(colvarId_Codigo_Postal)

				Dim colvarLocalidade As New TableSchema.TableColumn(schema)
				colvarLocalidade.ColumnName = "Localidade"
				colvarLocalidade.DataType = DbType.String
				colvarLocalidade.MaxLength = 0
				colvarLocalidade.AutoIncrement = False
				colvarLocalidade.IsNullable = True
				colvarLocalidade.IsPrimaryKey = False
				colvarLocalidade.IsForeignKey = False
				colvarLocalidade.IsReadOnly = False
				schema.Columns.Add(colvarLocalidade)

				Dim colvarPk_Codigo_Postal As New TableSchema.TableColumn(schema)
				colvarPk_Codigo_Postal.ColumnName = "PK_Codigo_Postal"
				colvarPk_Codigo_Postal.DataType = DbType.Int32
				colvarPk_Codigo_Postal.MaxLength = 0
				colvarPk_Codigo_Postal.AutoIncrement = False
				colvarPk_Codigo_Postal.IsNullable = True
				colvarPk_Codigo_Postal.IsPrimaryKey = False
				colvarPk_Codigo_Postal.IsForeignKey = False
				colvarPk_Codigo_Postal.IsReadOnly = False
				schema.Columns.Add(colvarPk_Codigo_Postal)

				' PK_Codigos_Postais is an ordinary nullable integer here; only
				' PK_T_Codigos_Postais is the key.
				Dim colvarPk_Codigos_Postais As New TableSchema.TableColumn(schema)
				colvarPk_Codigos_Postais.ColumnName = "PK_Codigos_Postais"
				colvarPk_Codigos_Postais.DataType = DbType.Int32
				colvarPk_Codigos_Postais.MaxLength = 0
				colvarPk_Codigos_Postais.AutoIncrement = False
				colvarPk_Codigos_Postais.IsNullable = True
				colvarPk_Codigos_Postais.IsPrimaryKey = False
				colvarPk_Codigos_Postais.IsForeignKey = False
				colvarPk_Codigos_Postais.IsReadOnly = False
				schema.Columns.Add(colvarPk_Codigos_Postais)

				' Publishes the finished table to the base class and registers it with the
				' provider under "T_CODIGOS_POSTAIS". This is the same value as
				' DALMISISharedTables.Tables.T_Codigos_Postai.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("T_CODIGOS_POSTAIS", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query on each call, bound to the shared schema object.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer with no HasValue companion, because its column is
		''' declared non-nullable.
		''' </summary>
		<XmlAttribute("Pk_T_Codigos_Postais")> _
		Public Property Pk_T_Codigos_Postais() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_T_Codigos_Postais)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_T_Codigos_Postais, value)
			End Set
		End Property

		<XmlAttribute("Codigo")> _
		Public Property Codigo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Codigo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigo, value)
			End Set
		End Property

		<XmlAttribute("Codigo_Postal")> _
		Public Property Codigo_Postal() As String
			Get
				Return GetColumnValue(Of String)(Columns.Codigo_Postal)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigo_Postal, value)
			End Set
		End Property

		<XmlAttribute("CP3")> _
		Public Property CP3() As String
			Get
				Return GetColumnValue(Of String)(Columns.CP3)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CP3, value)
			End Set
		End Property

		''' <summary>
		''' A NULL ID reads back as 0, so 0 could mean either a stored zero or no value. Use
		''' IdHasValue to tell them apart.
		''' </summary>
		<XmlAttribute("Id")> _
		Public Property Id() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML serialization because it is derived from the column, not stored. Setting
		''' False writes NULL; setting True fills in 0 only when the column is NULL. Example: ID is
		''' NULL, set True, Id reads 0. ID is 7, set True, Id still reads 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property IdHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first so that a True assignment can leave a non-NULL
				' value untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id)
				If Not value Then
					SetColumnValue(Columns.Id, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same NULL-to-0 mapping as Id. Check Id_Codigo_PostalHasValue when 0 is a
		''' meaningful value.
		''' </summary>
		<XmlAttribute("Id_Codigo_Postal")> _
		Public Property Id_Codigo_Postal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Codigo_Postal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Codigo_Postal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Id_Codigo_PostalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Codigo_Postal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Codigo_Postal)
				If Not value Then
					SetColumnValue(Columns.Id_Codigo_Postal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Codigo_Postal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Localidade")> _
		Public Property Localidade() As String
			Get
				Return GetColumnValue(Of String)(Columns.Localidade)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Localidade, value)
			End Set
		End Property

		''' <summary>
		''' This column is nullable despite the PK prefix, and a NULL value reads as 0.
		''' PK_Codigo_Postal and PK_Codigos_Postais are separate columns that differ by one letter.
		''' </summary>
		<XmlAttribute("Pk_Codigo_Postal")> _
		Public Property Pk_Codigo_Postal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Codigo_Postal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Codigo_Postal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Pk_Codigo_PostalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Codigo_Postal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Codigo_Postal)
				If Not value Then
					SetColumnValue(Columns.Pk_Codigo_Postal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_Codigo_Postal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Follows the same pattern: NULL reads as 0, and Pk_Codigos_PostaisHasValue distinguishes
		''' the two cases.
		''' </summary>
		<XmlAttribute("Pk_Codigos_Postais")> _
		Public Property Pk_Codigos_Postais() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Codigos_Postais)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Codigos_Postais, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Pk_Codigos_PostaisHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Codigos_Postais) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Codigos_Postais)
				If Not value Then
					SetColumnValue(Columns.Pk_Codigos_Postais, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_Codigos_Postais, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These accessors fetch by position rather than by name. Their indices are correct only
		''' while GetTableSchema adds columns in its current order.
		''' </summary>
		Public Shared ReadOnly Property Pk_T_Codigos_PostaisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Codigo_PostalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CP3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property IdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Id_Codigo_PostalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property LocalidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_Codigo_PostalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 is the last column added. A column appended at the end of GetTableSchema would
		''' need a new accessor at index 9.
		''' </summary>
		Public Shared ReadOnly Property Pk_Codigos_PostaisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each string must equal the ColumnName given in GetTableSchema. The properties pass these
		''' strings to GetColumnValue and SetColumnValue to locate the column.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to declare at least one instance member. This
			''' field satisfies that rule, while the structure serves only to hold shared names.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_T_Codigos_Postais As String = "PK_T_Codigos_Postais"
			Public Shared Codigo As String = "Codigo"
			Public Shared Codigo_Postal As String = "Codigo_Postal"
			Public Shared CP3 As String = "CP3"
			Public Shared Id As String = "ID"
			Public Shared Id_Codigo_Postal As String = "Id_Codigo_Postal"
			Public Shared Localidade As String = "Localidade"
			Public Shared Pk_Codigo_Postal As String = "PK_Codigo_Postal"
			Public Shared Pk_Codigos_Postais As String = "PK_Codigos_Postais"
		End Structure
#End Region
	End Class
End Namespace
