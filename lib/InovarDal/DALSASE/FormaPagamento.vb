Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_FormaPagamento table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FormaPagamento
		Inherits ActiveRecord(Of FormaPagamento)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record: the shared schema is ensured first, column defaults are applied
		''' next, and MarkNew comes last so the object is treated as not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With True, database defaults are forced in place of SetDefaults; with False neither
		''' default step runs before MarkNew.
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
		''' Defaults are applied first and then overwritten by whatever LoadByKey reads for keyID;
		''' this path makes no MarkNew call.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Same sequence as the key constructor, but the row is chosen by a column name and value;
		''' pass names from the Columns structure so they match the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Each constructor calls this first, so the table definition is registered before any
		''' column value is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access while BaseSchema is still Nothing; CreateQuery and
		''' every typed column property depend on this lazy path.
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
		''' Runs its body once, guarded by IsSchemaInitialized, then publishes the table to
		''' BaseSchema and to the SubSonicProviderSase provider. The order of the Add calls fixes
		''' the positions used by the typed column properties: PK_FormaPagamento 0, Tipo 1, Sigla 2,
		''' Descricao 3.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_FormaPagamento", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_FormaPagamento As New TableSchema.TableColumn(schema)
				colvarPk_FormaPagamento.ColumnName = "PK_FormaPagamento"
				colvarPk_FormaPagamento.DataType = DbType.Int32
				colvarPk_FormaPagamento.MaxLength = 0
				' The key is the only auto-increment, non-nullable column; the three string
				' columns below all accept null.
				colvarPk_FormaPagamento.AutoIncrement = True
				colvarPk_FormaPagamento.IsNullable = False
				colvarPk_FormaPagamento.IsPrimaryKey = True
				colvarPk_FormaPagamento.IsForeignKey = False
				colvarPk_FormaPagamento.IsReadOnly = False
				schema.Columns.Add(colvarPk_FormaPagamento)

				Dim colvarTipo As New TableSchema.TableColumn(schema)
				colvarTipo.ColumnName = "Tipo"
				colvarTipo.DataType = DbType.String
				colvarTipo.MaxLength = 0
				colvarTipo.AutoIncrement = False
				colvarTipo.IsNullable = True
				colvarTipo.IsPrimaryKey = False
				colvarTipo.IsForeignKey = False
				colvarTipo.IsReadOnly = False
				schema.Columns.Add(colvarTipo)

				Dim colvarSigla As New TableSchema.TableColumn(schema)
				colvarSigla.ColumnName = "Sigla"
				colvarSigla.DataType = DbType.String
				colvarSigla.MaxLength = 0
				colvarSigla.AutoIncrement = False
				colvarSigla.IsNullable = True
				colvarSigla.IsPrimaryKey = False
				colvarSigla.IsForeignKey = False
				colvarSigla.IsReadOnly = False
				schema.Columns.Add(colvarSigla)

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

				' Both assignments sit inside the guard, so a repeated call leaves the existing
				' schema and its provider registration untouched.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_FormaPagamento", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema here builds the definition even if no instance has been created yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_FormaPagamento")> _
		Public Property Pk_FormaPagamento() As Integer
			Get
				' Lookup goes through the name in the Columns structure, which must equal the
				' ColumnName set in GetTableSchema.
				Return GetColumnValue(Of Integer)(Columns.Pk_FormaPagamento)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FormaPagamento, value)
			End Set
		End Property

		<XmlAttribute("Tipo")> _
		Public Property Tipo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Tipo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Tipo, value)
			End Set
		End Property

		<XmlAttribute("Sigla")> _
		Public Property Sigla() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sigla)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sigla, value)
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookup: index 0 holds only while the primary key stays the first column added
		''' in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_FormaPagamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property SiglaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				' Index 3 is the last column; inserting a column earlier in GetTableSchema would
				' shift it and the indexes above.
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Shared strings naming each database column, used as keys by the property accessors; the
		''' instance field x is present because a VB structure must declare at least one instance
		''' member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_FormaPagamento As String = "PK_FormaPagamento"
			Public Shared Tipo As String = "Tipo"
			Public Shared Sigla As String = "Sigla"
			Public Shared Descricao As String = "Descricao"
		End Structure
#End Region
	End Class
End Namespace
