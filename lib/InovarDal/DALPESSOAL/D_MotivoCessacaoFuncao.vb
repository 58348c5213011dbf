Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_MotivoCessacaoFuncao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class D_MotivoCessacaoFuncao
		Inherits ActiveRecord(Of D_MotivoCessacaoFuncao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Follows the same construction order as D_LogIdentificacao: schema first, then defaults,
		''' then MarkNew, so the instance is treated as a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults True, ForceDefaults replaces SetDefaults. With False, no
		''' default step runs.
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
		''' Loads the row whose PK_MotivoCessacaoFuncao equals keyID. SetDefaults runs first, and
		''' the loaded values are written over those defaults.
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
		''' Builds a two-column schema once per type. Descricao is added first, so DescricaoColumn
		''' is index 0 and the key column is index 1.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_MotivoCessacaoFuncao", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				Dim colvarPk_MotivoCessacaoFuncao As New TableSchema.TableColumn(schema)
				colvarPk_MotivoCessacaoFuncao.ColumnName = "PK_MotivoCessacaoFuncao"
				colvarPk_MotivoCessacaoFuncao.DataType = DbType.Int32
				colvarPk_MotivoCessacaoFuncao.MaxLength = 0
				' The key value is generated by the database, not supplied by this class.
				colvarPk_MotivoCessacaoFuncao.AutoIncrement = True
				colvarPk_MotivoCessacaoFuncao.IsNullable = False
				colvarPk_MotivoCessacaoFuncao.IsPrimaryKey = True
				colvarPk_MotivoCessacaoFuncao.IsForeignKey = False
				colvarPk_MotivoCessacaoFuncao.IsReadOnly = False
				schema.Columns.Add(colvarPk_MotivoCessacaoFuncao)

				BaseSchema = schema
				' Registration uses the table name with the same provider name as the constructor
				' call above.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("D_MotivoCessacaoFuncao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Descricao is nullable text returned as stored, so it may be Nothing.
		''' </summary>
		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("Pk_MotivoCessacaoFuncao")> _
		Public Property Pk_MotivoCessacaoFuncao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MotivoCessacaoFuncao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MotivoCessacaoFuncao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Like every typed column property, this looks up the column by position, so reordering
		''' the Add calls would change what it returns.
		''' </summary>
		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_MotivoCessacaoFuncaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Satisfies the Visual Basic rule that a Structure must declare at least one instance
			''' member.
			''' </summary>
			Dim x As Integer
			Public Shared Descricao As String = "Descricao"
			Public Shared Pk_MotivoCessacaoFuncao As String = "PK_MotivoCessacaoFuncao"
		End Structure
#End Region
	End Class
End Namespace
