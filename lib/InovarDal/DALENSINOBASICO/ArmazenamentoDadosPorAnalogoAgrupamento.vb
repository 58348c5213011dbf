Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ArmazenamentoDadosPorAnalogoAgrupamentos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ArmazenamentoDadosPorAnalogoAgrupamento
		Inherits ActiveRecord(Of ArmazenamentoDadosPorAnalogoAgrupamento)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema, applies column defaults and marks the record as new, so a save
		''' is treated as a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When the flag is False, no defaults are applied at all.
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
		''' Defaults are applied first and then replaced by the row loaded by primary key.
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

		''' <summary>
		''' Every constructor calls this first; the IsSchemaInitialized check in GetTableSchema
		''' keeps repeat calls from rebuilding anything.
		''' </summary>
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

		Private Shared Sub GetTableSchema()
			' The table definition is built and registered once per type.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_ArmazenamentoDadosPorAnalogoAgrupamentos", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The only column is the auto-increment primary key, so it sits at index 0, which
				' the typed column property depends on.
				Dim colvarPk_ArmazenamentoDadosPorAnalogoAgrupamentos As New TableSchema.TableColumn(schema)
				colvarPk_ArmazenamentoDadosPorAnalogoAgrupamentos.ColumnName = "PK_ArmazenamentoDadosPorAnalogoAgrupamentos"
				colvarPk_ArmazenamentoDadosPorAnalogoAgrupamentos.DataType = DbType.Int32
				colvarPk_ArmazenamentoDadosPorAnalogoAgrupamentos.MaxLength = 0
				colvarPk_ArmazenamentoDadosPorAnalogoAgrupamentos.AutoIncrement = True
				colvarPk_ArmazenamentoDadosPorAnalogoAgrupamentos.IsNullable = False
				colvarPk_ArmazenamentoDadosPorAnalogoAgrupamentos.IsPrimaryKey = True
				colvarPk_ArmazenamentoDadosPorAnalogoAgrupamentos.IsForeignKey = False
				colvarPk_ArmazenamentoDadosPorAnalogoAgrupamentos.IsReadOnly = False
				schema.Columns.Add(colvarPk_ArmazenamentoDadosPorAnalogoAgrupamentos)

				' Caching BaseSchema is what lets the Schema property skip rebuilding on later
				' reads.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ArmazenamentoDadosPorAnalogoAgrupamentos", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is not nullable, so it is read as a plain Integer with no HasValue companion.
		''' </summary>
		<XmlAttribute("Pk_ArmazenamentoDadosPorAnalogoAgrupamentos")> _
		Public Property Pk_ArmazenamentoDadosPorAnalogoAgrupamentos() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ArmazenamentoDadosPorAnalogoAgrupamentos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ArmazenamentoDadosPorAnalogoAgrupamentos, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Relies on the key being the first and only column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ArmazenamentoDadosPorAnalogoAgrupamentosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Present only because a Visual Basic structure needs at least one instance field.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ArmazenamentoDadosPorAnalogoAgrupamentos As String = "PK_ArmazenamentoDadosPorAnalogoAgrupamentos"
		End Structure
#End Region
	End Class
End Namespace
