Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_TipologiaEscolaMISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TipologiaEscolaMISI
		Inherits ActiveRecord(Of TipologiaEscolaMISI)

#Region ".ctors and Default Settings"
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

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

		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_TipologiaEscolaMISI", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_TipologiaEscolaMISI As New TableSchema.TableColumn(schema)
				colvarPk_TipologiaEscolaMISI.ColumnName = "PK_TipologiaEscolaMISI"
				colvarPk_TipologiaEscolaMISI.DataType = DbType.Int32
				colvarPk_TipologiaEscolaMISI.MaxLength = 0
				colvarPk_TipologiaEscolaMISI.AutoIncrement = True
				colvarPk_TipologiaEscolaMISI.IsNullable = False
				colvarPk_TipologiaEscolaMISI.IsPrimaryKey = True
				colvarPk_TipologiaEscolaMISI.IsForeignKey = False
				colvarPk_TipologiaEscolaMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipologiaEscolaMISI)

				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_TipologiaEscolaMISI", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_TipologiaEscolaMISI")> _
		Public Property Pk_TipologiaEscolaMISI() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TipologiaEscolaMISI)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipologiaEscolaMISI, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_TipologiaEscolaMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_TipologiaEscolaMISI As String = "PK_TipologiaEscolaMISI"
		End Structure
#End Region
	End Class
End Namespace
