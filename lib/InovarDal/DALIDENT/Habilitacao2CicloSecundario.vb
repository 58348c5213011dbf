Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Habilitacao2CicloSecundario table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Habilitacao2CicloSecundario
		Inherits ActiveRecord(Of Habilitacao2CicloSecundario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Ensures the schema, applies defaults, and marks the record new, so its first Save
		''' inserts a row with a database-generated key.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Never calls SetDefaults. True applies the database defaults through ForceDefaults
		''' instead.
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
		''' Loads the row whose PK_Habilitacao2CicloSecundario equals keyID.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a single column given by database name. Only the key column,
		''' "PK_Habilitacao2CicloSecundario", is described here.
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
		''' Builds the schema the first time it is read while BaseSchema is Nothing, so shared
		''' callers need no instance.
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
		''' Runs once per process because of IsSchemaInitialized. It describes only the key column
		''' and registers the table with the SubSonicProviderIdentificacao provider.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_Habilitacao2CicloSecundario", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Habilitacao2CicloSecundario As New TableSchema.TableColumn(schema)
				colvarPk_Habilitacao2CicloSecundario.ColumnName = "PK_Habilitacao2CicloSecundario"
				colvarPk_Habilitacao2CicloSecundario.DataType = DbType.Int32
				colvarPk_Habilitacao2CicloSecundario.MaxLength = 0
				colvarPk_Habilitacao2CicloSecundario.AutoIncrement = True
				colvarPk_Habilitacao2CicloSecundario.IsNullable = False
				colvarPk_Habilitacao2CicloSecundario.IsPrimaryKey = True
				colvarPk_Habilitacao2CicloSecundario.IsForeignKey = False
				colvarPk_Habilitacao2CicloSecundario.IsReadOnly = False
				schema.Columns.Add(colvarPk_Habilitacao2CicloSecundario)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_Habilitacao2CicloSecundario", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table's shared schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Habilitacao2CicloSecundario")> _
		Public Property Pk_Habilitacao2CicloSecundario() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Habilitacao2CicloSecundario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Habilitacao2CicloSecundario, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the only column GetTableSchema adds.
		''' </summary>
		Public Shared ReadOnly Property Pk_Habilitacao2CicloSecundarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The string must match the ColumnName set in GetTableSchema. Dim x gives the structure
		''' the instance member that Visual Basic requires.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Habilitacao2CicloSecundario As String = "PK_Habilitacao2CicloSecundario"
		End Structure
#End Region
	End Class
End Namespace
