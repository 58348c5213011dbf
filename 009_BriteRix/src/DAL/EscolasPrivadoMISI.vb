Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_EscolasPrivadoMISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EscolasPrivadoMISI
		Inherits ActiveRecord(Of EscolasPrivadoMISI)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Sets up the schema first, then applies SetDefaults, then calls MarkNew so the instance
		''' is flagged as a new record.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' ForceDefaults runs only when requested. SetDefaults is not called on this path.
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
		''' Loads by primary key after the defaults are set. The instance is not marked as new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Finds the row by one column's value. Pass a Columns constant such as Columns.Codigo as
		''' the name.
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
		''' Builds the schema on first access if BaseSchema is still Nothing.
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
		''' Guarded by IsSchemaInitialized, so the four columns are built and registered with
		''' SubSonicProvider only while that flag is False. Their Add order gives the indexes 0 to 3
		''' used by the typed accessors.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_EscolasPrivadoMISI", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_EscolasPrivadoMISI As New TableSchema.TableColumn(schema)
				colvarPk_EscolasPrivadoMISI.ColumnName = "PK_EscolasPrivadoMISI"
				colvarPk_EscolasPrivadoMISI.DataType = DbType.Int32
				colvarPk_EscolasPrivadoMISI.MaxLength = 0
				colvarPk_EscolasPrivadoMISI.AutoIncrement = True
				colvarPk_EscolasPrivadoMISI.IsNullable = False
				colvarPk_EscolasPrivadoMISI.IsPrimaryKey = True
				colvarPk_EscolasPrivadoMISI.IsForeignKey = False
				colvarPk_EscolasPrivadoMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_EscolasPrivadoMISI)

				' Codigo is stored as a string of up to 50 characters, not as an integer.
				Dim colvarCodigo As New TableSchema.TableColumn(schema)
				colvarCodigo.ColumnName = "Codigo"
				colvarCodigo.DataType = DbType.String
				colvarCodigo.MaxLength = 50
				colvarCodigo.AutoIncrement = False
				colvarCodigo.IsNullable = True
				colvarCodigo.IsPrimaryKey = False
				colvarCodigo.IsForeignKey = False
				colvarCodigo.IsReadOnly = False
				schema.Columns.Add(colvarCodigo)

				Dim colvarDesignacao As New TableSchema.TableColumn(schema)
				colvarDesignacao.ColumnName = "Designacao"
				colvarDesignacao.DataType = DbType.String
				colvarDesignacao.MaxLength = 255
				colvarDesignacao.AutoIncrement = False
				colvarDesignacao.IsNullable = True
				colvarDesignacao.IsPrimaryKey = False
				colvarDesignacao.IsForeignKey = False
				colvarDesignacao.IsReadOnly = False
				schema.Columns.Add(colvarDesignacao)

				' The database name is DRE, while the property and the Columns field use Dre.
				Dim colvarDre As New TableSchema.TableColumn(schema)
				colvarDre.ColumnName = "DRE"
				colvarDre.DataType = DbType.String
				colvarDre.MaxLength = 100
				colvarDre.AutoIncrement = False
				colvarDre.IsNullable = True
				colvarDre.IsPrimaryKey = False
				colvarDre.IsForeignKey = False
				colvarDre.IsReadOnly = False
				schema.Columns.Add(colvarDre)

				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_EscolasPrivadoMISI", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema so the table definition exists before the query is created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EscolasPrivadoMISI")> _
		Public Property Pk_EscolasPrivadoMISI() As Integer
			Get
				' Read as a plain Integer because the key column is not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_EscolasPrivadoMISI)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EscolasPrivadoMISI, value)
			End Set
		End Property

		<XmlAttribute("Codigo")> _
		Public Property Codigo() As String
			Get
				' All three data columns are strings, so this class has no HasValue properties.
				Return GetColumnValue(Of String)(Columns.Codigo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigo, value)
			End Set
		End Property

		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property

		<XmlAttribute("Dre")> _
		Public Property Dre() As String
			Get
				Return GetColumnValue(Of String)(Columns.Dre)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Dre, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the key column, which is added first.
		''' </summary>
		Public Shared ReadOnly Property Pk_EscolasPrivadoMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DreColumn() As TableSchema.TableColumn
			Get
				' Index 3 matches DRE being the fourth column added in GetTableSchema.
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column names the properties look up. For example, Dre maps to "DRE".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Provides the instance member that Visual Basic requires in every structure.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_EscolasPrivadoMISI As String = "PK_EscolasPrivadoMISI"
			Public Shared Codigo As String = "Codigo"
			Public Shared Designacao As String = "Designacao"
			Public Shared Dre As String = "DRE"
		End Structure
#End Region
	End Class
End Namespace
