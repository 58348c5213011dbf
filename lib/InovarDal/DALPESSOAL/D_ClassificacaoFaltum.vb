Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_ClassificacaoFalta table.
	''' </summary>
	<Serializable()> _
	Public Partial Class D_ClassificacaoFaltum
		Inherits ActiveRecord(Of D_ClassificacaoFaltum)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Same construction order as the other records: build the schema, apply defaults, then
		''' MarkNew so that a save inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips InitSetDefaults entirely. Defaults come only from ForceDefaults, and only when
		''' useDatabaseDefaults is True.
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
		''' Loads a row by its key value, PK_ClassificacaoFalta for this table, after defaults are
		''' set.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be one of the strings in the Columns structure below.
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
		''' Builds the schema lazily when BaseSchema is Nothing, so CreateQuery and the typed
		''' columns need no record instance.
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
		''' Runs its body once per type because of the IsSchemaInitialized guard. The Add order
		''' fixes the indices 0 to 3 that the typed column properties use; here the key comes first.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name D_ClassificacaoFalta differs from the class name
				' D_ClassificacaoFaltum. Both this constructor and the AddSchema call below use
				' the table name and the SubSonicProviderPessoal provider.
				Dim schema As New TableSchema.Table("D_ClassificacaoFalta", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ClassificacaoFalta As New TableSchema.TableColumn(schema)
				colvarPk_ClassificacaoFalta.ColumnName = "PK_ClassificacaoFalta"
				colvarPk_ClassificacaoFalta.DataType = DbType.Int32
				colvarPk_ClassificacaoFalta.MaxLength = 0
				colvarPk_ClassificacaoFalta.AutoIncrement = True
				colvarPk_ClassificacaoFalta.IsNullable = False
				colvarPk_ClassificacaoFalta.IsPrimaryKey = True
				colvarPk_ClassificacaoFalta.IsForeignKey = False
				colvarPk_ClassificacaoFalta.IsReadOnly = False
				schema.Columns.Add(colvarPk_ClassificacaoFalta)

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

				Dim colvarAbreviatura As New TableSchema.TableColumn(schema)
				colvarAbreviatura.ColumnName = "Abreviatura"
				colvarAbreviatura.DataType = DbType.String
				colvarAbreviatura.MaxLength = 0
				colvarAbreviatura.AutoIncrement = False
				colvarAbreviatura.IsNullable = True
				colvarAbreviatura.IsPrimaryKey = False
				colvarAbreviatura.IsForeignKey = False
				colvarAbreviatura.IsReadOnly = False
				schema.Columns.Add(colvarAbreviatura)

				Dim colvarTipo As New TableSchema.TableColumn(schema)
				colvarTipo.ColumnName = "Tipo"
				colvarTipo.DataType = DbType.Int32
				colvarTipo.MaxLength = 0
				colvarTipo.AutoIncrement = False
				colvarTipo.IsNullable = True
				colvarTipo.IsPrimaryKey = False
				colvarTipo.IsForeignKey = False
				colvarTipo.IsReadOnly = False
				schema.Columns.Add(colvarTipo)

				' BaseSchema is set after all four columns are added, then the schema is
				' registered with the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("D_ClassificacaoFalta", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer because the schema marks this auto-increment key non-nullable.
		''' </summary>
		<XmlAttribute("Pk_ClassificacaoFalta")> _
		Public Property Pk_ClassificacaoFalta() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ClassificacaoFalta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ClassificacaoFalta, value)
			End Set
		End Property

		''' <summary>
		''' String columns pass through with no NULL substitution and no HasValue companion.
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

		<XmlAttribute("Abreviatura")> _
		Public Property Abreviatura() As String
			Get
				Return GetColumnValue(Of String)(Columns.Abreviatura)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Abreviatura, value)
			End Set
		End Property

		''' <summary>
		''' A NULL reads as 0, so an empty column and a stored 0 look alike here.
		''' </summary>
		<XmlAttribute("Tipo")> _
		Public Property Tipo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Tipo, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. Writing False stores NULL. Writing True stores 0 only when the column
		''' is NULL, so an existing Tipo of 3 stays 3.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo)
				If Not value Then
					SetColumnValue(Columns.Tipo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Tipo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 because the key is added first in GetTableSchema. Reordering the Add calls would
		''' break these index lookups.
		''' </summary>
		Public Shared ReadOnly Property Pk_ClassificacaoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AbreviaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The names must match the ColumnName strings in GetTableSchema; the capitalised PK_ is
		''' kept in the value. The field x is there because a Visual Basic structure needs an
		''' instance member, and the others are Shared.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ClassificacaoFalta As String = "PK_ClassificacaoFalta"
			Public Shared Descricao As String = "Descricao"
			Public Shared Abreviatura As String = "Abreviatura"
			Public Shared Tipo As String = "Tipo"
		End Structure
#End Region
	End Class
End Namespace
