Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_PenaDisciplinar table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PenaDisciplinar
		Inherits ActiveRecord(Of PenaDisciplinar)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema is built first because the defaulting step that follows works against the
		''' table's columns. The record is then flagged as new, so a later Save inserts a row
		''' instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor skips SetDefaults. When useDatabaseDefaults is False, no defaulting
		''' step runs at all and every column starts unset. When it is True, ForceDefaults takes the
		''' place of the in-code defaults.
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
		''' Loads the row whose PK_PenaDisciplinar matches keyID. MarkNew is not called, so the
		''' instance stands for an existing row rather than a pending insert.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is matched against the schema, so pass a value from the Columns structure
		''' (for example Columns.Descricao) to get the exact spelling.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' The schema is built lazily, so shared members such as CreateQuery and the typed
				' column accessors work before any instance has been constructed.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' This guard makes the build run once per type. Later constructor calls fall through
			' and reuse the schema already stored in BaseSchema.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_PenaDisciplinar", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Add calls is part of the contract. Pk_PenaDisciplinarColumn
				' reads position 0 and DescricaoColumn reads position 1, so inserting or
				' reordering a column here shifts what those accessors return.
				Dim colvarPk_PenaDisciplinar As New TableSchema.TableColumn(schema)
				colvarPk_PenaDisciplinar.ColumnName = "PK_PenaDisciplinar"
				colvarPk_PenaDisciplinar.DataType = DbType.Int32
				colvarPk_PenaDisciplinar.MaxLength = 0
				colvarPk_PenaDisciplinar.AutoIncrement = True
				colvarPk_PenaDisciplinar.IsNullable = False
				colvarPk_PenaDisciplinar.IsPrimaryKey = True
				colvarPk_PenaDisciplinar.IsForeignKey = False
				colvarPk_PenaDisciplinar.IsReadOnly = False
				schema.Columns.Add(colvarPk_PenaDisciplinar)

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 255
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				BaseSchema = schema
				' The schema is registered with the provider under the same table name used when
				' it was built. Keep the two strings identical so that lookups by table name find
				' this definition.
				DataService.Providers("SubSonicProvider").AddSchema("D_PenaDisciplinar", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute uses the property spelling Pk_PenaDisciplinar, while storage goes
		''' through Columns.Pk_PenaDisciplinar, whose value is the column spelling
		''' PK_PenaDisciplinar.
		''' </summary>
		<XmlAttribute("Pk_PenaDisciplinar")> _
		Public Property Pk_PenaDisciplinar() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PenaDisciplinar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PenaDisciplinar, value)
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_PenaDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member. x meets that
			''' rule; callers only use the shared name fields.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_PenaDisciplinar As String = "PK_PenaDisciplinar"
			Public Shared Descricao As String = "Descricao"
		End Structure
#End Region
	End Class
End Namespace
