Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_ProdutoFornecedor table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProdutoFornecedor
		Inherits ActiveRecord(Of ProdutoFornecedor)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank record for insertion. The schema is built first so SetDefaults has columns to
		''' fill, and MarkNew makes a later save insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. True applies database defaults via ForceDefaults, while False leaves
		''' the columns unset. The record is marked new either way.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Default step shared by the constructors that call it; a later load replaces the
		''' defaulted values.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads one row by primary key; MarkNew is not called, so the record's state comes from
		''' LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any named column, for example Columns.Fk_Fornecedor with a supplier key.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor; after the first build the guard in GetTableSchema
		''' makes it a no-op.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the schema while BaseSchema is Nothing, so shared members work before any
		''' instance is created.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Guard that limits building and provider registration to a single pass.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_ProdutoFornecedor", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Add order fixes the typed column positions: key 0, FK_Fornecedor 1,
				' FK_ProdutoConfiguracao 2.
				Dim colvarPk_ProdutoFornecedor As New TableSchema.TableColumn(schema)
				colvarPk_ProdutoFornecedor.ColumnName = "PK_ProdutoFornecedor"
				colvarPk_ProdutoFornecedor.DataType = DbType.Int32
				colvarPk_ProdutoFornecedor.MaxLength = 0
				' Database-generated identity key that is never null.
				colvarPk_ProdutoFornecedor.AutoIncrement = True
				colvarPk_ProdutoFornecedor.IsNullable = False
				colvarPk_ProdutoFornecedor.IsPrimaryKey = True
				colvarPk_ProdutoFornecedor.IsForeignKey = False
				colvarPk_ProdutoFornecedor.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProdutoFornecedor)

				Dim colvarFk_Fornecedor As New TableSchema.TableColumn(schema)
				colvarFk_Fornecedor.ColumnName = "FK_Fornecedor"
				colvarFk_Fornecedor.DataType = DbType.Int32
				colvarFk_Fornecedor.MaxLength = 0
				colvarFk_Fornecedor.AutoIncrement = False
				colvarFk_Fornecedor.IsNullable = True
				colvarFk_Fornecedor.IsPrimaryKey = False
				colvarFk_Fornecedor.IsForeignKey = True
				colvarFk_Fornecedor.IsReadOnly = False
				colvarFk_Fornecedor.ForeignKeyTableName = "S_Fornecedor"
				schema.Columns.Add(colvarFk_Fornecedor)

				' Links the row to P_ProdutoConfiguracao, the table of the ProdutoConfiguracao
				' class. Both links are nullable, so either side may be absent.
				Dim colvarFk_ProdutoConfiguracao As New TableSchema.TableColumn(schema)
				colvarFk_ProdutoConfiguracao.ColumnName = "FK_ProdutoConfiguracao"
				colvarFk_ProdutoConfiguracao.DataType = DbType.Int32
				colvarFk_ProdutoConfiguracao.MaxLength = 0
				colvarFk_ProdutoConfiguracao.AutoIncrement = False
				colvarFk_ProdutoConfiguracao.IsNullable = True
				colvarFk_ProdutoConfiguracao.IsPrimaryKey = False
				colvarFk_ProdutoConfiguracao.IsForeignKey = True
				colvarFk_ProdutoConfiguracao.IsReadOnly = False
				colvarFk_ProdutoConfiguracao.ForeignKeyTableName = "P_ProdutoConfiguracao"
				schema.Columns.Add(colvarFk_ProdutoConfiguracao)

				' Assigns BaseSchema, then registers the table with the SubSonicProviderSase
				' provider under its name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_ProdutoFornecedor", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query on this table, building the schema through Schema if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ProdutoFornecedor")> _
		Public Property Pk_ProdutoFornecedor() As Integer
			Get
				' Plain Integer read; the key column is non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_ProdutoFornecedor)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProdutoFornecedor, value)
			End Set
		End Property

		<XmlAttribute("Fk_Fornecedor")> _
		Public Property Fk_Fornecedor() As Integer
			Get
				' Null reads as 0, the same as a stored 0. Use Fk_FornecedorHasValue to tell them
				' apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Fornecedor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Fornecedor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_FornecedorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Fornecedor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Fornecedor)
				' False writes a database null. True replaces a null with 0 and leaves an existing
				' key such as 4 as 4.
				If Not value Then
					SetColumnValue(Columns.Fk_Fornecedor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Fornecedor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProdutoConfiguracao")> _
		Public Property Fk_ProdutoConfiguracao() As Integer
			Get
				' A null configuration key reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProdutoConfiguracao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProdutoConfiguracao, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML, so the Fk_ProdutoConfiguracao attribute carries 0 when the key is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProdutoConfiguracaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProdutoConfiguracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProdutoConfiguracao)
				' False nulls the key, while True fills a null with 0 and otherwise changes
				' nothing.
				If Not value Then
					SetColumnValue(Columns.Fk_ProdutoConfiguracao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProdutoConfiguracao, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ProdutoFornecedorColumn() As TableSchema.TableColumn
			Get
				' Position 0 is PK_ProdutoFornecedor because GetTableSchema adds that column
				' first.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FornecedorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProdutoConfiguracaoColumn() As TableSchema.TableColumn
			Get
				' Position 2 is FK_ProdutoConfiguracao, the last column added.
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names used for column lookups. Some differ in case from the property
		''' names, e.g. Fk_Fornecedor maps to "FK_Fornecedor".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' The single instance field a VB Structure requires; it is unused.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ProdutoFornecedor As String = "PK_ProdutoFornecedor"
			Public Shared Fk_Fornecedor As String = "FK_Fornecedor"
			Public Shared Fk_ProdutoConfiguracao As String = "FK_ProdutoConfiguracao"
		End Structure
#End Region
	End Class
End Namespace
