Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_AreaFormacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AreaFormacao
		Inherits ActiveRecord(Of AreaFormacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps the C_AreaFormacao table in the SubSonicProviderMISI data provider onto a SubSonic
		''' active record holding an auto-numbered key and a nullable CodigoME text column.
		''' Constructors build the shared schema through SetSQLProps before setting defaults, then
		''' either mark a new row or load one by key or by column and value. Properties then read
		''' and write through GetColumnValue and SetColumnValue using the Columns names.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False no defaults are applied, since SetDefaults is skipped here; with True,
		''' ForceDefaults runs. The object is marked new either way.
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

		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Pass a Columns name, such as Columns.CodigoME, as columnName.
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
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Builds only while IsSchemaInitialized is false, so one schema is shared by all
		''' instances. The key is added first and CodigoME second, matching positions 0 and 1 used
		''' by the typed column accessors; reordering the Add calls would swap what they return.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("C_AreaFormacao", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_AreaFormacao As New TableSchema.TableColumn(schema)
				colvarPk_AreaFormacao.ColumnName = "PK_AreaFormacao"
				colvarPk_AreaFormacao.DataType = DbType.Int32
				colvarPk_AreaFormacao.MaxLength = 0
				colvarPk_AreaFormacao.AutoIncrement = True
				colvarPk_AreaFormacao.IsNullable = False
				colvarPk_AreaFormacao.IsPrimaryKey = True
				colvarPk_AreaFormacao.IsForeignKey = False
				colvarPk_AreaFormacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_AreaFormacao)

				Dim colvarCodigoME As New TableSchema.TableColumn(schema)
				colvarCodigoME.ColumnName = "CodigoME"
				colvarCodigoME.DataType = DbType.String
				colvarCodigoME.MaxLength = 0
				colvarCodigoME.AutoIncrement = False
				colvarCodigoME.IsNullable = True
				colvarCodigoME.IsPrimaryKey = False
				colvarCodigoME.IsForeignKey = False
				colvarCodigoME.IsReadOnly = False
				schema.Columns.Add(colvarCodigoME)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("C_AreaFormacao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_AreaFormacao")> _
		Public Property Pk_AreaFormacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_AreaFormacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AreaFormacao, value)
			End Set
		End Property

		<XmlAttribute("CodigoME")> _
		Public Property CodigoME() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoME)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoME, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_AreaFormacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoMEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The strings must equal the ColumnName values in GetTableSchema (PK_AreaFormacao, not the
		''' property's Pk_ spelling). Dim x provides the instance member a Visual Basic structure
		''' must have.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_AreaFormacao As String = "PK_AreaFormacao"
			Public Shared CodigoME As String = "CodigoME"
		End Structure
#End Region
	End Class
End Namespace
