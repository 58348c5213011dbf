Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_EquivEscalaoSIGE3Escaloes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EquivEscalaoSIGE3Escalo
		Inherits ActiveRecord(Of EquivEscalaoSIGE3Escalo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The parameterless constructor builds or reuses the shared table schema, applies
		''' defaults, and then calls MarkNew so that a later Save inserts a row instead of updating
		''' one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults True, the column defaults declared in the database are forced
		''' onto the record. With False, neither those nor SetDefaults are applied, so the columns
		''' start unset. MarkNew runs in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key, PK_EquivEscalaoSIGE3Escaloes. SetSQLProps
		''' comes first because LoadByKey needs the schema to know the table and its key.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose column columnName equals columnValue. columnName should be one of
		''' the strings in Columns, which keep the database spelling, for example
		''' "FK_EquivEscalaoSIGE3" rather than the property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property go through this entry point, so the schema is
		''' built the first time any of them is used.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema lazily when the shared BaseSchema is still empty, so callers
				' can read Schema or the typed column properties without creating an instance.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The IsSchemaInitialized guard means the columns are built and registered once per
			' type. Later calls reuse that schema.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_EquivEscalaoSIGE3Escaloes", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Column order here matters. The typed column properties below read Schema.Columns
				' by position, from 0 for this key to 4 for IDEscalaoSIGE3, so reordering or
				' inserting Add calls shifts what they return.
				Dim colvarPk_EquivEscalaoSIGE3Escaloes As New TableSchema.TableColumn(schema)
				colvarPk_EquivEscalaoSIGE3Escaloes.ColumnName = "PK_EquivEscalaoSIGE3Escaloes"
				colvarPk_EquivEscalaoSIGE3Escaloes.DataType = DbType.Int32
				colvarPk_EquivEscalaoSIGE3Escaloes.MaxLength = 0
				' AutoIncrement marks the key as one the database assigns, so a new record only
				' has a real value after it is inserted.
				colvarPk_EquivEscalaoSIGE3Escaloes.AutoIncrement = True
				colvarPk_EquivEscalaoSIGE3Escaloes.IsNullable = False
				colvarPk_EquivEscalaoSIGE3Escaloes.IsPrimaryKey = True
				colvarPk_EquivEscalaoSIGE3Escaloes.IsForeignKey = False
				colvarPk_EquivEscalaoSIGE3Escaloes.IsReadOnly = False
				schema.Columns.Add(colvarPk_EquivEscalaoSIGE3Escaloes)

				Dim colvarEscalaoInovar As New TableSchema.TableColumn(schema)
				colvarEscalaoInovar.ColumnName = "EscalaoInovar"
				colvarEscalaoInovar.DataType = DbType.String
				colvarEscalaoInovar.MaxLength = 50
				colvarEscalaoInovar.AutoIncrement = False
				colvarEscalaoInovar.IsNullable = True
				colvarEscalaoInovar.IsPrimaryKey = False
				colvarEscalaoInovar.IsForeignKey = False
				colvarEscalaoInovar.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoInovar)

				Dim colvarEscalaoSIGE3 As New TableSchema.TableColumn(schema)
				colvarEscalaoSIGE3.ColumnName = "EscalaoSIGE3"
				colvarEscalaoSIGE3.DataType = DbType.String
				colvarEscalaoSIGE3.MaxLength = 50
				colvarEscalaoSIGE3.AutoIncrement = False
				colvarEscalaoSIGE3.IsNullable = True
				colvarEscalaoSIGE3.IsPrimaryKey = False
				colvarEscalaoSIGE3.IsForeignKey = False
				colvarEscalaoSIGE3.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoSIGE3)

				Dim colvarFk_EquivEscalaoSIGE3 As New TableSchema.TableColumn(schema)
				colvarFk_EquivEscalaoSIGE3.ColumnName = "FK_EquivEscalaoSIGE3"
				colvarFk_EquivEscalaoSIGE3.DataType = DbType.Int32
				colvarFk_EquivEscalaoSIGE3.MaxLength = 0
				colvarFk_EquivEscalaoSIGE3.AutoIncrement = False
				colvarFk_EquivEscalaoSIGE3.IsNullable = True
				colvarFk_EquivEscalaoSIGE3.IsPrimaryKey = False
				colvarFk_EquivEscalaoSIGE3.IsForeignKey = False
				colvarFk_EquivEscalaoSIGE3.IsReadOnly = False
				schema.Columns.Add(colvarFk_EquivEscalaoSIGE3)

				Dim colvarIDEscalaoSIGE3 As New TableSchema.TableColumn(schema)
				colvarIDEscalaoSIGE3.ColumnName = "IDEscalaoSIGE3"
				colvarIDEscalaoSIGE3.DataType = DbType.Int32
				colvarIDEscalaoSIGE3.MaxLength = 0
				colvarIDEscalaoSIGE3.AutoIncrement = False
				colvarIDEscalaoSIGE3.IsNullable = True
				colvarIDEscalaoSIGE3.IsPrimaryKey = False
				colvarIDEscalaoSIGE3.IsForeignKey = False
				colvarIDEscalaoSIGE3.IsReadOnly = False
				schema.Columns.Add(colvarIDEscalaoSIGE3)

				' Storing the schema in BaseSchema and registering it with the
				' SubSonicProviderIdentificacao provider under the table name lets queries and
				' loads resolve this table through that provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_EquivEscalaoSIGE3Escaloes", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema triggers the lazy build, so a query can be created before any record
		''' exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EquivEscalaoSIGE3Escaloes")> _
		Public Property Pk_EquivEscalaoSIGE3Escaloes() As Integer
			Get
				' The key is read as a plain Integer, unlike the nullable integer columns below.
				Return GetColumnValue(Of Integer)(Columns.Pk_EquivEscalaoSIGE3Escaloes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EquivEscalaoSIGE3Escaloes, value)
			End Set
		End Property

		<XmlAttribute("EscalaoInovar")> _
		Public Property EscalaoInovar() As String
			Get
				Return GetColumnValue(Of String)(Columns.EscalaoInovar)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoInovar, value)
			End Set
		End Property

		<XmlAttribute("EscalaoSIGE3")> _
		Public Property EscalaoSIGE3() As String
			Get
				Return GetColumnValue(Of String)(Columns.EscalaoSIGE3)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoSIGE3, value)
			End Set
		End Property

		<XmlAttribute("Fk_EquivEscalaoSIGE3")> _
		Public Property Fk_EquivEscalaoSIGE3() As Integer
			Get
				' A database null reads back as 0, so a stored 0 and a null look the same here.
				' Use Fk_EquivEscalaoSIGE3HasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquivEscalaoSIGE3)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EquivEscalaoSIGE3, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EquivEscalaoSIGE3HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquivEscalaoSIGE3) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes null. Setting True writes 0 only when the column is null
				' and leaves an existing value alone. For example, a value of 7 stays 7, while a
				' null becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquivEscalaoSIGE3)
				If Not value Then
					SetColumnValue(Columns.Fk_EquivEscalaoSIGE3, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EquivEscalaoSIGE3, 0)
				End If
			End Set
		End Property

		<XmlAttribute("IDEscalaoSIGE3")> _
		Public Property IDEscalaoSIGE3() As Integer
			Get
				' Uses the same mapping of null to 0 as Fk_EquivEscalaoSIGE3. Pair it with
				' IDEscalaoSIGE3HasValue when null must be kept distinct.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalaoSIGE3)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDEscalaoSIGE3, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDEscalaoSIGE3HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalaoSIGE3) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a column that already holds a value changes nothing. Only False,
				' which writes null, or True on a null column, which writes 0, alter the record.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscalaoSIGE3)
				If Not value Then
					SetColumnValue(Columns.IDEscalaoSIGE3, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDEscalaoSIGE3, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_EquivEscalaoSIGE3EscaloesColumn() As TableSchema.TableColumn
			Get
				' Index 0 matches the first column added in GetTableSchema. Every typed column
				' property depends on that insertion order.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoInovarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoSIGE3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EquivEscalaoSIGE3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property IDEscalaoSIGE3Column() As TableSchema.TableColumn
			Get
				' Index 4 is the last of the five columns added, IDEscalaoSIGE3.
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and every other
			''' field here is Shared, so this field is what lets Columns compile.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These strings are the database column names passed to GetColumnValue and
			''' SetColumnValue. Their case follows the database, so "PK_" and "FK_" differ from the
			''' property names.
			''' </summary>
			Public Shared Pk_EquivEscalaoSIGE3Escaloes As String = "PK_EquivEscalaoSIGE3Escaloes"
			Public Shared EscalaoInovar As String = "EscalaoInovar"
			Public Shared EscalaoSIGE3 As String = "EscalaoSIGE3"
			Public Shared Fk_EquivEscalaoSIGE3 As String = "FK_EquivEscalaoSIGE3"
			Public Shared IDEscalaoSIGE3 As String = "IDEscalaoSIGE3"
		End Structure
#End Region
	End Class
End Namespace
