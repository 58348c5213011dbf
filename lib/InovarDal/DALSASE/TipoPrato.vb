Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_TipoPrato table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TipoPrato
		Inherits ActiveRecord(Of TipoPrato)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new record. The schema is built first, then SetDefaults runs, then MarkNew
		''' marks the record so a save inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This overload does not call SetDefaults. With useDatabaseDefaults True it uses
		''' ForceDefaults; otherwise no defaults are applied before MarkNew.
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
		''' Loads an existing row by its PK_TipoPrato value through LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should come from the Columns structure, for example Columns.NomeTipoPrato, so
		''' that it matches a column defined in the schema.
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
		''' Creates the schema on first access if BaseSchema is still Nothing, so static use works
		''' before any instance exists.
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
		''' Defines three columns once, guarded by IsSchemaInitialized. They are added in the order
		''' PK_TipoPrato, NomeTipoPrato, Tipo, which the Typed Columns indexes 0, 1 and 2 depend on.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_TipoPrato", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity primary key: auto-increment and not nullable, so it is left for the
				' database to assign on insert.
				Dim colvarPk_TipoPrato As New TableSchema.TableColumn(schema)
				colvarPk_TipoPrato.ColumnName = "PK_TipoPrato"
				colvarPk_TipoPrato.DataType = DbType.Int32
				colvarPk_TipoPrato.MaxLength = 0
				colvarPk_TipoPrato.AutoIncrement = True
				colvarPk_TipoPrato.IsNullable = False
				colvarPk_TipoPrato.IsPrimaryKey = True
				colvarPk_TipoPrato.IsForeignKey = False
				colvarPk_TipoPrato.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoPrato)

				Dim colvarNomeTipoPrato As New TableSchema.TableColumn(schema)
				colvarNomeTipoPrato.ColumnName = "NomeTipoPrato"
				colvarNomeTipoPrato.DataType = DbType.String
				colvarNomeTipoPrato.MaxLength = 0
				colvarNomeTipoPrato.AutoIncrement = False
				colvarNomeTipoPrato.IsNullable = True
				colvarNomeTipoPrato.IsPrimaryKey = False
				colvarNomeTipoPrato.IsForeignKey = False
				colvarNomeTipoPrato.IsReadOnly = False
				schema.Columns.Add(colvarNomeTipoPrato)

				Dim colvarTipo As New TableSchema.TableColumn(schema)
				colvarTipo.ColumnName = "Tipo"
				colvarTipo.DataType = DbType.String
				colvarTipo.MaxLength = 0
				colvarTipo.AutoIncrement = False
				colvarTipo.IsNullable = True
				colvarTipo.IsPrimaryKey = False
				colvarTipo.IsForeignKey = False
				colvarTipo.IsReadOnly = False
				schema.Columns.Add(colvarTipo)

				' Publishes the schema as BaseSchema and registers it with the provider under
				' S_TipoPrato, so lookups by table name find these column definitions.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_TipoPrato", schema)
			End If
		End Sub

		''' <summary>
		''' Query over S_TipoPrato. Reading Schema builds the definitions first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_TipoPrato")> _
		Public Property Pk_TipoPrato() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TipoPrato)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoPrato, value)
			End Set
		End Property

		<XmlAttribute("NomeTipoPrato")> _
		Public Property NomeTipoPrato() As String
			Get
				' Backed by a nullable string column, so this getter can return Nothing.
				Return GetColumnValue(Of String)(Columns.NomeTipoPrato)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeTipoPrato, value)
			End Set
		End Property

		<XmlAttribute("Tipo")> _
		Public Property Tipo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Tipo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Tipo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes Schema.Columns by position. Keep the index in step with the order of the Add
		''' calls in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_TipoPratoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property NomeTipoPratoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name keys used by the properties. The field x is the one instance member a VB
		''' structure requires.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_TipoPrato As String = "PK_TipoPrato"
			Public Shared NomeTipoPrato As String = "NomeTipoPrato"
			Public Shared Tipo As String = "Tipo"
		End Structure
#End Region
	End Class
End Namespace
