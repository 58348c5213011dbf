Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the TaxasSegurancaSocialMaior2010 table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TaxasSegurancaSocialMaior2010
		Inherits ActiveRecord(Of TaxasSegurancaSocialMaior2010)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema is built before defaults and MarkNew run. MarkNew makes a later Save insert a
		''' new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, the record starts with no defaults at all; with True, ForceDefaults applies
		''' the database's own defaults.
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
		''' Loads the row whose Id equals keyID, and does not mark the record new.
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
		''' Valor1Taxa is added first (index 0) and Id second (index 1). Valor1TaxaColumn and
		''' IdColumn read those positions, so the Add order must stay as it is.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("TaxasSegurancaSocialMaior2010", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarValor1Taxa As New TableSchema.TableColumn(schema)
				colvarValor1Taxa.ColumnName = "Valor1Taxa"
				colvarValor1Taxa.DataType = DbType.Double
				colvarValor1Taxa.MaxLength = 0
				colvarValor1Taxa.AutoIncrement = False
				colvarValor1Taxa.IsNullable = True
				colvarValor1Taxa.IsPrimaryKey = False
				colvarValor1Taxa.IsForeignKey = False
				colvarValor1Taxa.IsReadOnly = False
				schema.Columns.Add(colvarValor1Taxa)

				Dim colvarId As New TableSchema.TableColumn(schema)
				colvarId.ColumnName = "Id"
				colvarId.DataType = DbType.Int32
				colvarId.MaxLength = 0
				colvarId.AutoIncrement = True
				colvarId.IsNullable = False
				colvarId.IsPrimaryKey = True
				colvarId.IsForeignKey = False
				colvarId.IsReadOnly = False
				schema.Columns.Add(colvarId)

				' After this assignment, Schema returns the cached table instead of rebuilding it.
				' The provider registration uses the same table name as the constructor call
				' above.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("TaxasSegurancaSocialMaior2010", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A null Valor1Taxa reads as 0, so a stored 0.0 and an empty column are indistinguishable
		''' here; use Valor1TaxaHasValue.
		''' </summary>
		<XmlAttribute("Valor1Taxa")> _
		Public Property Valor1Taxa() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor1Taxa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor1Taxa, value)
			End Set
		End Property

		''' <summary>
		''' Example: with 2.5 stored, True keeps 2.5 and False makes the column null; True after
		''' that stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Valor1TaxaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor1Taxa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor1Taxa)
				If Not value Then
					SetColumnValue(Columns.Valor1Taxa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor1Taxa, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer, since the schema declares Id non-nullable and auto-incremented.
		''' </summary>
		<XmlAttribute("Id")> _
		Public Property Id() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Id)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Valor1TaxaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property IdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The strings must match the ColumnName values in GetTableSchema; x exists only because a
		''' VB Structure needs an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Valor1Taxa As String = "Valor1Taxa"
			Public Shared Id As String = "Id"
		End Structure
#End Region
	End Class
End Namespace
