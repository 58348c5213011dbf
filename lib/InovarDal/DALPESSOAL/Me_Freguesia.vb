Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_Freguesias table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_Freguesia
		Inherits ActiveRecord(Of Me_Freguesia)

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
				Dim schema As New TableSchema.Table("ME_Freguesias", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarCodFreg As New TableSchema.TableColumn(schema)
				colvarCodFreg.ColumnName = "CodFreg"
				colvarCodFreg.DataType = DbType.String
				colvarCodFreg.MaxLength = 0
				colvarCodFreg.AutoIncrement = False
				colvarCodFreg.IsNullable = True
				colvarCodFreg.IsPrimaryKey = False
				colvarCodFreg.IsForeignKey = False
				colvarCodFreg.IsReadOnly = False
				schema.Columns.Add(colvarCodFreg)

				Dim colvarPk_Freguesia As New TableSchema.TableColumn(schema)
				colvarPk_Freguesia.ColumnName = "PK_Freguesia"
				colvarPk_Freguesia.DataType = DbType.Int32
				colvarPk_Freguesia.MaxLength = 0
				colvarPk_Freguesia.AutoIncrement = True
				colvarPk_Freguesia.IsNullable = False
				colvarPk_Freguesia.IsPrimaryKey = True
				colvarPk_Freguesia.IsForeignKey = False
				colvarPk_Freguesia.IsReadOnly = False
				schema.Columns.Add(colvarPk_Freguesia)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ME_Freguesias", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("CodFreg")> _
		Public Property CodFreg() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodFreg)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodFreg, value)
			End Set
		End Property

		<XmlAttribute("Pk_Freguesia")> _
		Public Property Pk_Freguesia() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Freguesia)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Freguesia, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property CodFregColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_FreguesiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			Dim x As Integer
			Public Shared CodFreg As String = "CodFreg"
			Public Shared Pk_Freguesia As String = "PK_Freguesia"
		End Structure
#End Region
	End Class
End Namespace
