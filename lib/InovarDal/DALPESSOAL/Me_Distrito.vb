Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_Distritos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_Distrito
		Inherits ActiveRecord(Of Me_Distrito)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema is prepared before SetDefaults, which depends on it. MarkNew then flags the
		''' record as new rather than loaded.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False leaves the record without any defaults, since neither SetDefaults nor
		''' ForceDefaults runs. True applies ForceDefaults.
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
		''' Applies the defaults, then loads the row whose PK_MEDistrito equals keyID. The record is
		''' not marked new here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be a value from the Columns structure; Columns.CodDist, for example,
		''' resolves to "CodDist".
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
		''' <summary>
		''' Builds the schema on first access so that shared members need no instance.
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
		''' Skipped once IsSchemaInitialized is true. The insertion order Distrito, CodDist,
		''' PK_MEDistrito becomes indexes 0, 1 and 2, with the key last.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ME_Distritos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarDistrito As New TableSchema.TableColumn(schema)
				colvarDistrito.ColumnName = "Distrito"
				colvarDistrito.DataType = DbType.String
				colvarDistrito.MaxLength = 0
				colvarDistrito.AutoIncrement = False
				colvarDistrito.IsNullable = True
				colvarDistrito.IsPrimaryKey = False
				colvarDistrito.IsForeignKey = False
				colvarDistrito.IsReadOnly = False
				schema.Columns.Add(colvarDistrito)

				' CodDist is stored as a String, so the CodDist property returns text rather than
				' a number.
				Dim colvarCodDist As New TableSchema.TableColumn(schema)
				colvarCodDist.ColumnName = "CodDist"
				colvarCodDist.DataType = DbType.String
				colvarCodDist.MaxLength = 0
				colvarCodDist.AutoIncrement = False
				colvarCodDist.IsNullable = True
				colvarCodDist.IsPrimaryKey = False
				colvarCodDist.IsForeignKey = False
				colvarCodDist.IsReadOnly = False
				schema.Columns.Add(colvarCodDist)

				' The only non-nullable column, auto-incremented by the database and marked as the
				' primary key.
				Dim colvarPk_MEDistrito As New TableSchema.TableColumn(schema)
				colvarPk_MEDistrito.ColumnName = "PK_MEDistrito"
				colvarPk_MEDistrito.DataType = DbType.Int32
				colvarPk_MEDistrito.MaxLength = 0
				colvarPk_MEDistrito.AutoIncrement = True
				colvarPk_MEDistrito.IsNullable = False
				colvarPk_MEDistrito.IsPrimaryKey = True
				colvarPk_MEDistrito.IsForeignKey = False
				colvarPk_MEDistrito.IsReadOnly = False
				schema.Columns.Add(colvarPk_MEDistrito)

				' Keeps the schema in BaseSchema and registers it with the SubSonicProviderPessoal
				' provider under "ME_Distritos".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ME_Distritos", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema so a query made before any construction still gets a built schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Distrito")> _
		Public Property Distrito() As String
			Get
				Return GetColumnValue(Of String)(Columns.Distrito)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Distrito, value)
			End Set
		End Property

		<XmlAttribute("CodDist")> _
		Public Property CodDist() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodDist)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodDist, value)
			End Set
		End Property

		<XmlAttribute("Pk_MEDistrito")> _
		Public Property Pk_MEDistrito() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MEDistrito)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MEDistrito, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property DistritoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodDistColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 is PK_MEDistrito because it is the third column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_MEDistritoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The strings must match the ColumnName values in GetTableSchema. Pk_MEDistrito holds
		''' "PK_MEDistrito", with an upper-case PK, while its XML attribute name is "Pk_MEDistrito".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Distrito As String = "Distrito"
			Public Shared CodDist As String = "CodDist"
			Public Shared Pk_MEDistrito As String = "PK_MEDistrito"
		End Structure
#End Region
	End Class
End Namespace
