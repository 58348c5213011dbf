Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Averbamento table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Averbamento
		Inherits ActiveRecord(Of Averbamento)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema, applies default values, then marks the record new so that its first
		''' Save inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults True, the columns take the database defaults through
		''' ForceDefaults; with False, no defaults are applied at all.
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
		''' Fetches the row with this PK_Averbamento value. The record is not marked new, so saving
		''' it updates that row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must be a database column name, such as Columns.AverbamentoX, whose value is
		''' "Averbamento"; the property name AverbamentoX would not match.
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
		''' Builds the schema if BaseSchema is still Nothing, so the shared accessors below can run
		''' without an instance.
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
			If Not IsSchemaInitialized Then
				' Declares three columns, added in the order 0 to 2 that the typed column
				' accessors rely on.
				Dim schema As New TableSchema.Table("D_Averbamento", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Averbamento As New TableSchema.TableColumn(schema)
				colvarPk_Averbamento.ColumnName = "PK_Averbamento"
				colvarPk_Averbamento.DataType = DbType.Int32
				colvarPk_Averbamento.MaxLength = 0
				colvarPk_Averbamento.AutoIncrement = True
				colvarPk_Averbamento.IsNullable = False
				colvarPk_Averbamento.IsPrimaryKey = True
				colvarPk_Averbamento.IsForeignKey = False
				colvarPk_Averbamento.IsReadOnly = False
				schema.Columns.Add(colvarPk_Averbamento)

				Dim colvarAbreviatura As New TableSchema.TableColumn(schema)
				colvarAbreviatura.ColumnName = "Abreviatura"
				colvarAbreviatura.DataType = DbType.String
				colvarAbreviatura.MaxLength = 50
				colvarAbreviatura.AutoIncrement = False
				colvarAbreviatura.IsNullable = True
				colvarAbreviatura.IsPrimaryKey = False
				colvarAbreviatura.IsForeignKey = False
				colvarAbreviatura.IsReadOnly = False
				schema.Columns.Add(colvarAbreviatura)

				' The database column "Averbamento" is exposed through the AverbamentoX property
				' and Columns.AverbamentoX.
				Dim colvarAverbamentoX As New TableSchema.TableColumn(schema)
				colvarAverbamentoX.ColumnName = "Averbamento"
				colvarAverbamentoX.DataType = DbType.String
				colvarAverbamentoX.MaxLength = 100
				colvarAverbamentoX.AutoIncrement = False
				colvarAverbamentoX.IsNullable = True
				colvarAverbamentoX.IsPrimaryKey = False
				colvarAverbamentoX.IsForeignKey = False
				colvarAverbamentoX.IsReadOnly = False
				schema.Columns.Add(colvarAverbamentoX)

				BaseSchema = schema
				' Registers the schema with the "SubSonicProvider" provider under "D_Averbamento",
				' making it available by table name.
				DataService.Providers("SubSonicProvider").AddSchema("D_Averbamento", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Averbamento")> _
		Public Property Pk_Averbamento() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Averbamento)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Averbamento, value)
			End Set
		End Property

		<XmlAttribute("Abreviatura")> _
		Public Property Abreviatura() As String
			Get
				Return GetColumnValue(Of String)(Columns.Abreviatura)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Abreviatura, value)
			End Set
		End Property

		''' <summary>
		''' The XML attribute is named AverbamentoX while the database column is Averbamento, so
		''' serialized output and SQL use different names for the same value.
		''' </summary>
		<XmlAttribute("AverbamentoX")> _
		Public Property AverbamentoX() As String
			Get
				' Unlike the nullable integer columns in these classes, these string columns have
				' no HasValue companion; the getter returns whatever GetColumnValue yields for the
				' stored value.
				Return GetColumnValue(Of String)(Columns.AverbamentoX)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AverbamentoX, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_AverbamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AbreviaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 matches the third Add in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property AverbamentoXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Maps each property to its database column name; AverbamentoX maps to the column
		''' Averbamento.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Averbamento As String = "PK_Averbamento"
			Public Shared Abreviatura As String = "Abreviatura"
			Public Shared AverbamentoX As String = "Averbamento"
		End Structure
#End Region
	End Class
End Namespace
