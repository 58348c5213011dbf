Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Versao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Versao
		Inherits ActiveRecord(Of Versao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank D_Versao record marked new, after the schema is built and SetDefaults
		''' has run.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, neither SetDefaults nor ForceDefaults runs. With True, only ForceDefaults
		''' runs. The record is marked new either way.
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
		''' Loads the D_Versao row whose key equals keyID, after the schema and defaults are in
		''' place.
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
		''' D_Versao is described with a single column, the auto-incremented key, so Schema.Columns
		''' holds only index 0. The schema is built while IsSchemaInitialized is false and
		''' registered on the SubSonicProviderEnsinoBasico provider.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_Versao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Versao As New TableSchema.TableColumn(schema)
				colvarPk_Versao.ColumnName = "PK_Versao"
				colvarPk_Versao.DataType = DbType.Int32
				colvarPk_Versao.MaxLength = 0
				colvarPk_Versao.AutoIncrement = True
				colvarPk_Versao.IsNullable = False
				colvarPk_Versao.IsPrimaryKey = True
				colvarPk_Versao.IsForeignKey = False
				colvarPk_Versao.IsReadOnly = False
				schema.Columns.Add(colvarPk_Versao)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_Versao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is the only data property. It reads directly as an Integer because the column is
		''' non-nullable.
		''' </summary>
		<XmlAttribute("Pk_Versao")> _
		Public Property Pk_Versao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Versao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Versao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_VersaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Pk_Versao must match the ColumnName "PK_Versao" set in GetTableSchema. The instance
		''' field is there because a structure needs one non-shared member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Versao As String = "PK_Versao"
		End Structure
#End Region
	End Class
End Namespace
