Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the Parentesco_MISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Parentesco_Misi
		Inherits ActiveRecord(Of Parentesco_Misi)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record in three steps. The shared schema is built first, then
		''' SetDefaults applies column defaults, and MarkNew flags the record as new rather than
		''' loaded from the table.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. ForceDefaults
		''' runs only when useDatabaseDefaults is True, so passing False reaches MarkNew with no
		''' default step at all.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared default step for the parameterless, key and column-value constructors; the
		''' Boolean constructor bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key after defaults are applied. MarkNew is not called,
		''' so the record keeps the state LoadByKey leaves it in.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a single column match. columnName is expected to be a database column name such
		''' as the value of Columns.CodPar, not the property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before any base-class default or load call, so BaseSchema
		''' is already registered when they run.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access. This lets CreateQuery and the Typed Columns
		''' properties work before any instance has been constructed.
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
			' The guard means construction and provider registration happen once; later calls fall
			' through without rebuilding.
			If Not IsSchemaInitialized Then
				' The table name Parentesco_MISI appears again in the AddSchema call below, and
				' the provider key SubSonicProviderMISI is repeated there too, so a rename must
				' change both places.
				Dim schema As New TableSchema.Table("Parentesco_MISI", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in this order, and the Typed Columns properties read them by
				' position 0 to 5. Inserting or reordering an Add here silently shifts what those
				' properties return. This key column is the only auto-increment, non-nullable one.
				Dim colvarPk_Parentesco_Misi As New TableSchema.TableColumn(schema)
				colvarPk_Parentesco_Misi.ColumnName = "PK_Parentesco_Misi"
				colvarPk_Parentesco_Misi.DataType = DbType.Int32
				colvarPk_Parentesco_Misi.MaxLength = 0
				colvarPk_Parentesco_Misi.AutoIncrement = True
				colvarPk_Parentesco_Misi.IsNullable = False
				colvarPk_Parentesco_Misi.IsPrimaryKey = True
				colvarPk_Parentesco_Misi.IsForeignKey = False
				colvarPk_Parentesco_Misi.IsReadOnly = False
				schema.Columns.Add(colvarPk_Parentesco_Misi)

				Dim colvarCodPar As New TableSchema.TableColumn(schema)
				colvarCodPar.ColumnName = "CodPar"
				colvarCodPar.DataType = DbType.String
				colvarCodPar.MaxLength = 0
				colvarCodPar.AutoIncrement = False
				colvarCodPar.IsNullable = True
				colvarCodPar.IsPrimaryKey = False
				colvarCodPar.IsForeignKey = False
				colvarCodPar.IsReadOnly = False
				schema.Columns.Add(colvarCodPar)

				' Id, ID_Parentesco and IDParentesco are three distinct nullable Int32 columns,
				' each with its own property and HasValue pair below.
				Dim colvarId As New TableSchema.TableColumn(schema)
				colvarId.ColumnName = "Id"
				colvarId.DataType = DbType.Int32
				colvarId.MaxLength = 0
				colvarId.AutoIncrement = False
				colvarId.IsNullable = True
				colvarId.IsPrimaryKey = False
				colvarId.IsForeignKey = False
				colvarId.IsReadOnly = False
				schema.Columns.Add(colvarId)

				Dim colvarID_Parentesco As New TableSchema.TableColumn(schema)
				colvarID_Parentesco.ColumnName = "ID_Parentesco"
				colvarID_Parentesco.DataType = DbType.Int32
				colvarID_Parentesco.MaxLength = 0
				colvarID_Parentesco.AutoIncrement = False
				colvarID_Parentesco.IsNullable = True
				colvarID_Parentesco.IsPrimaryKey = False
				colvarID_Parentesco.IsForeignKey = False
				colvarID_Parentesco.IsReadOnly = False
				schema.Columns.Add(colvarID_Parentesco)

				Dim colvarIDParentesco As New TableSchema.TableColumn(schema)
				colvarIDParentesco.ColumnName = "IDParentesco"
				colvarIDParentesco.DataType = DbType.Int32
				colvarIDParentesco.MaxLength = 0
				colvarIDParentesco.AutoIncrement = False
				colvarIDParentesco.IsNullable = True
				colvarIDParentesco.IsPrimaryKey = False
				colvarIDParentesco.IsForeignKey = False
				colvarIDParentesco.IsReadOnly = False
				schema.Columns.Add(colvarIDParentesco)

				Dim colvarParentesco As New TableSchema.TableColumn(schema)
				colvarParentesco.ColumnName = "Parentesco"
				colvarParentesco.DataType = DbType.String
				colvarParentesco.MaxLength = 0
				colvarParentesco.AutoIncrement = False
				colvarParentesco.IsNullable = True
				colvarParentesco.IsPrimaryKey = False
				colvarParentesco.IsForeignKey = False
				colvarParentesco.IsReadOnly = False
				schema.Columns.Add(colvarParentesco)

				' The Schema property tests BaseSchema, so assigning it here is what stops later
				' accesses from rebuilding.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("Parentesco_MISI", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema triggers the lazy build, so a query can be created without constructing a
		''' record.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer, matching the non-nullable key column. The XML attribute name
		''' differs in case from the database name held in Columns.
		''' </summary>
		<XmlAttribute("Pk_Parentesco_Misi")> _
		Public Property Pk_Parentesco_Misi() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Parentesco_Misi)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Parentesco_Misi, value)
			End Set
		End Property

		<XmlAttribute("CodPar")> _
		Public Property CodPar() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodPar)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodPar, value)
			End Set
		End Property

		<XmlAttribute("Id")> _
		Public Property Id() As Integer
			Get
				' A database null arrives as Nothing and is reported as 0, so a stored 0 and a
				' null look identical here; IdHasValue tells them apart.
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
		''' Excluded from XML. Setting False stores null. Setting True stores 0 only when the column
		''' is currently null and leaves any existing value alone. For example, Id null then
		''' IdHasValue = True gives Id 0, while Id 7 then True keeps 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property IdHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id)
				If Not value Then
					SetColumnValue(Columns.Id, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ID_Parentesco")> _
		Public Property ID_Parentesco() As Integer
			Get
				' Same null-to-0 mapping as Id; ID_ParentescoHasValue distinguishes a real 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ID_Parentesco)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ID_Parentesco, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ID_ParentescoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ID_Parentesco) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rules as IdHasValue: False clears to null, True fills 0 only if empty.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ID_Parentesco)
				If Not value Then
					SetColumnValue(Columns.ID_Parentesco, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ID_Parentesco, 0)
				End If
			End Set
		End Property

		<XmlAttribute("IDParentesco")> _
		Public Property IDParentesco() As Integer
			Get
				' Same null-to-0 mapping; IDParentescoHasValue reports whether a value is stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDParentesco)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDParentesco, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDParentescoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDParentesco) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDParentesco)
				If Not value Then
					SetColumnValue(Columns.IDParentesco, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDParentesco, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Parentesco")> _
		Public Property Parentesco() As String
			Get
				Return GetColumnValue(Of String)(Columns.Parentesco)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Parentesco, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 matches the first Columns.Add in GetTableSchema, and these index lookups stay
		''' correct only while that order is unchanged.
		''' </summary>
		Public Shared ReadOnly Property Pk_Parentesco_MisiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodParColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property IdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ID_ParentescoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property IDParentescoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ParentescoColumn() As TableSchema.TableColumn
			Get
				' Position 5 is the last column added, Parentesco.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used by GetColumnValue and SetColumnValue. The instance
		''' field x is present because a Visual Basic structure must declare at least one instance
		''' member; only the Shared fields carry names.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Parentesco_Misi As String = "PK_Parentesco_Misi"
			Public Shared CodPar As String = "CodPar"
			Public Shared Id As String = "Id"
			Public Shared ID_Parentesco As String = "ID_Parentesco"
			Public Shared IDParentesco As String = "IDParentesco"
			Public Shared Parentesco As String = "Parentesco"
		End Structure
#End Region
	End Class
End Namespace
