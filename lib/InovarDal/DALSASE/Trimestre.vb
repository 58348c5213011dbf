Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_Trimestre table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Trimestre
		Inherits ActiveRecord(Of Trimestre)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new record. The schema is built, SetDefaults fills the initial values, and
		''' MarkNew makes a later save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This overload does not call SetDefaults. True applies ForceDefaults, and False applies
		''' no defaults before MarkNew.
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
		''' Loads the row whose PK_Trimestre equals keyID. The record is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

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
		''' <summary>
		''' Builds the schema if BaseSchema is still Nothing, so it can be read from shared code.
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
		''' Runs once, guarded by IsSchemaInitialized. It adds PK_Trimestre, Descricao and Trimestre
		''' in that order, matching the Typed Columns indexes 0, 1 and 2.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_Trimestre", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-increment, non-nullable primary key, assigned by the database on insert.
				Dim colvarPk_Trimestre As New TableSchema.TableColumn(schema)
				colvarPk_Trimestre.ColumnName = "PK_Trimestre"
				colvarPk_Trimestre.DataType = DbType.Int32
				colvarPk_Trimestre.MaxLength = 0
				colvarPk_Trimestre.AutoIncrement = True
				colvarPk_Trimestre.IsNullable = False
				colvarPk_Trimestre.IsPrimaryKey = True
				colvarPk_Trimestre.IsForeignKey = False
				colvarPk_Trimestre.IsReadOnly = False
				schema.Columns.Add(colvarPk_Trimestre)

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				' The database column is named Trimestre, while the variable, the property and the
				' Columns field all use TrimestreX.
				Dim colvarTrimestreX As New TableSchema.TableColumn(schema)
				colvarTrimestreX.ColumnName = "Trimestre"
				colvarTrimestreX.DataType = DbType.String
				colvarTrimestreX.MaxLength = 0
				colvarTrimestreX.AutoIncrement = False
				colvarTrimestreX.IsNullable = True
				colvarTrimestreX.IsPrimaryKey = False
				colvarTrimestreX.IsForeignKey = False
				colvarTrimestreX.IsReadOnly = False
				schema.Columns.Add(colvarTrimestreX)

				' Publishes the schema and registers it with the provider under S_Trimestre, so
				' lookups by table name resolve to these definitions.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_Trimestre", schema)
			End If
		End Sub

		''' <summary>
		''' Query over S_Trimestre. Reading Schema creates the definitions first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Trimestre")> _
		Public Property Pk_Trimestre() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Trimestre)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Trimestre, value)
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

		''' <summary>
		''' The XML attribute is named TrimestreX, but the value is read from and written to the
		''' database column Trimestre, so XML and SQL use different names for the same data.
		''' </summary>
		<XmlAttribute("TrimestreX")> _
		Public Property TrimestreX() As String
			Get
				Return GetColumnValue(Of String)(Columns.TrimestreX)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TrimestreX, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookup. Reordering the Add calls in GetTableSchema would change which column
		''' this returns.
		''' </summary>
		Public Shared ReadOnly Property Pk_TrimestreColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 is the column named Trimestre, exposed here under the TrimestreX name.
		''' </summary>
		Public Shared ReadOnly Property TrimestreXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name keys used by the properties. The field x is present only because a VB
		''' structure needs one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Trimestre As String = "PK_Trimestre"
			Public Shared Descricao As String = "Descricao"
			''' <summary>
			''' Columns.TrimestreX holds the database name Trimestre, which is what GetColumnValue
			''' and SetColumnValue look up.
			''' </summary>
			Public Shared TrimestreX As String = "Trimestre"
		End Structure
#End Region
	End Class
End Namespace
