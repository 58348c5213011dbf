Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the FaltasFuncionarios table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FaltasFuncionario
		Inherits ActiveRecord(Of FaltasFuncionario)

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
				Dim schema As New TableSchema.Table("FaltasFuncionarios", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarId_Falta As New TableSchema.TableColumn(schema)
				colvarId_Falta.ColumnName = "ID_Falta"
				colvarId_Falta.DataType = DbType.Int32
				colvarId_Falta.MaxLength = 0
				colvarId_Falta.AutoIncrement = False
				colvarId_Falta.IsNullable = True
				colvarId_Falta.IsPrimaryKey = False
				colvarId_Falta.IsForeignKey = False
				colvarId_Falta.IsReadOnly = False
				schema.Columns.Add(colvarId_Falta)

				Dim colvarPk_FaltasFuncionario As New TableSchema.TableColumn(schema)
				colvarPk_FaltasFuncionario.ColumnName = "PK_FaltasFuncionario"
				colvarPk_FaltasFuncionario.DataType = DbType.Int32
				colvarPk_FaltasFuncionario.MaxLength = 0
				colvarPk_FaltasFuncionario.AutoIncrement = True
				colvarPk_FaltasFuncionario.IsNullable = False
				colvarPk_FaltasFuncionario.IsPrimaryKey = True
				colvarPk_FaltasFuncionario.IsForeignKey = False
				colvarPk_FaltasFuncionario.IsReadOnly = False
				schema.Columns.Add(colvarPk_FaltasFuncionario)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("FaltasFuncionarios", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Id_Falta")> _
		Public Property Id_Falta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Falta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Falta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Id_FaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Falta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Falta)
				If Not value Then
					SetColumnValue(Columns.Id_Falta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Falta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_FaltasFuncionario")> _
		Public Property Pk_FaltasFuncionario() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FaltasFuncionario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FaltasFuncionario, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Id_FaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_FaltasFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			Dim x As Integer
			Public Shared Id_Falta As String = "ID_Falta"
			Public Shared Pk_FaltasFuncionario As String = "PK_FaltasFuncionario"
		End Structure
#End Region
	End Class
End Namespace
