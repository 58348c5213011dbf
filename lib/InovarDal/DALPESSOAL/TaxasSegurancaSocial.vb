Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the TaxasSegurancaSocial table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TaxasSegurancaSocial
		Inherits ActiveRecord(Of TaxasSegurancaSocial)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved record after ensuring the schema and applying defaults through
		''' InitSetDefaults.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False no defaults of any kind are applied; with True only ForceDefaults runs before
		''' the record is flagged new.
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
		''' Loads by the key value. Defaults are set before the load, never after it.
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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' The table definition built here has exactly one column, the auto-increment key. This
		''' class therefore exposes no other data for the row. The definition is built once, stored
		''' in BaseSchema and registered with "SubSonicProviderPessoal".
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("TaxasSegurancaSocial", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_TaxaSegurancaSocial As New TableSchema.TableColumn(schema)
				colvarPk_TaxaSegurancaSocial.ColumnName = "PK_TaxaSegurancaSocial"
				colvarPk_TaxaSegurancaSocial.DataType = DbType.Int32
				colvarPk_TaxaSegurancaSocial.MaxLength = 0
				colvarPk_TaxaSegurancaSocial.AutoIncrement = True
				colvarPk_TaxaSegurancaSocial.IsNullable = False
				colvarPk_TaxaSegurancaSocial.IsPrimaryKey = True
				colvarPk_TaxaSegurancaSocial.IsForeignKey = False
				colvarPk_TaxaSegurancaSocial.IsReadOnly = False
				schema.Columns.Add(colvarPk_TaxaSegurancaSocial)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("TaxasSegurancaSocial", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Plain Integer read with no null check, matching the single non-nullable key column.
		''' </summary>
		<XmlAttribute("Pk_TaxaSegurancaSocial")> _
		Public Property Pk_TaxaSegurancaSocial() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TaxaSegurancaSocial)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TaxaSegurancaSocial, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is valid because the key is the first and only column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_TaxaSegurancaSocialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The value "PK_TaxaSegurancaSocial" must stay identical to the ColumnName set in
		''' GetTableSchema, upper-case PK included.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_TaxaSegurancaSocial As String = "PK_TaxaSegurancaSocial"
		End Structure
#End Region
	End Class
End Namespace
