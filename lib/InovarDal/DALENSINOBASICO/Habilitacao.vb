Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Habilitacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Habilitacao
		Inherits ActiveRecord(Of Habilitacao)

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
				Dim schema As New TableSchema.Table("M_Habilitacao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Habilitacao As New TableSchema.TableColumn(schema)
				colvarPk_Habilitacao.ColumnName = "PK_Habilitacao"
				colvarPk_Habilitacao.DataType = DbType.Int32
				colvarPk_Habilitacao.MaxLength = 0
				colvarPk_Habilitacao.AutoIncrement = True
				colvarPk_Habilitacao.IsNullable = False
				colvarPk_Habilitacao.IsPrimaryKey = True
				colvarPk_Habilitacao.IsForeignKey = False
				colvarPk_Habilitacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_Habilitacao)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_Habilitacao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Habilitacao")> _
		Public Property Pk_Habilitacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Habilitacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Habilitacao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_HabilitacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Habilitacao As String = "PK_Habilitacao"
		End Structure
#End Region
	End Class
End Namespace
