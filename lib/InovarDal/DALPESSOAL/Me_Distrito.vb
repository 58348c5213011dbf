Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_Distritos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_Distrito
		Inherits ActiveRecord(Of Me_Distrito)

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
				Dim schema As New TableSchema.Table("ME_Distritos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarDistrito As New TableSchema.TableColumn(schema)
				colvarDistrito.ColumnName = "Distrito"
				colvarDistrito.DataType = DbType.Int32
				colvarDistrito.MaxLength = 0
				colvarDistrito.AutoIncrement = False
				colvarDistrito.IsNullable = True
				colvarDistrito.IsPrimaryKey = False
				colvarDistrito.IsForeignKey = False
				colvarDistrito.IsReadOnly = False
				schema.Columns.Add(colvarDistrito)

				Dim colvarPk_Distrito As New TableSchema.TableColumn(schema)
				colvarPk_Distrito.ColumnName = "PK_Distrito"
				colvarPk_Distrito.DataType = DbType.Int32
				colvarPk_Distrito.MaxLength = 0
				colvarPk_Distrito.AutoIncrement = True
				colvarPk_Distrito.IsNullable = False
				colvarPk_Distrito.IsPrimaryKey = True
				colvarPk_Distrito.IsForeignKey = False
				colvarPk_Distrito.IsReadOnly = False
				schema.Columns.Add(colvarPk_Distrito)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ME_Distritos", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Distrito")> _
		Public Property Distrito() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Distrito)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Distrito, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DistritoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Distrito) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Distrito)
				If Not value Then
					SetColumnValue(Columns.Distrito, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Distrito, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_Distrito")> _
		Public Property Pk_Distrito() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Distrito)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Distrito, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property DistritoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_DistritoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			Dim x As Integer
			Public Shared Distrito As String = "Distrito"
			Public Shared Pk_Distrito As String = "PK_Distrito"
		End Structure
#End Region
	End Class
End Namespace
