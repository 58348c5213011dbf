Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_RelacaoNecessidadesProduto table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RelacaoNecessidadesProduto
		Inherits ActiveRecord(Of RelacaoNecessidadesProduto)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved record. SetSQLProps must run first because SetDefaults and every
		''' column accessor look up columns through the registered schema. MarkNew then flags the
		''' record as new rather than loaded.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is True, ForceDefaults runs instead of the SetDefaults path
		''' used by the parameterless constructor. When it is False, no defaults step runs at all,
		''' so the columns start however the base class leaves them.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the three constructors that want defaults one common step to call after the schema
		''' is registered.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key value. No MarkNew is called here, so the record's
		''' state comes from the load rather than being forced to new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a single column match. columnName should be one of the Columns names, such as
		''' Columns.Fk_Produto, so that it matches a ColumnName registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point used by every constructor and by the Schema property. The real work
		''' is guarded inside GetTableSchema, so repeated calls do not rebuild anything.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor. If BaseSchema is still Nothing it builds the schema first, so shared
		''' members such as CreateQuery and the typed column properties work even before any
		''' instance exists.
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
		''' Builds the table description once for the type. The IsSchemaInitialized guard stops a
		''' second build and a second AddSchema registration with the provider.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name here must match the one used by AddSchema at the end, so that
				' the schema is built for and registered with the same provider.
				Dim schema As New TableSchema.Table("S_RelacaoNecessidadesProduto", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				' The collection must exist before any Add. The order of the Add calls below fixes
				' the positional indexes used by the typed column properties, 0 for the key
				' through 11 for ValorUnitario.
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key column: it is auto-increment and non-nullable, and it is the only
				' column with IsPrimaryKey set, so LoadByKey matches against it.
				Dim colvarPk_RelacaoNecessidadeProduto As New TableSchema.TableColumn(schema)
				colvarPk_RelacaoNecessidadeProduto.ColumnName = "PK_RelacaoNecessidadeProduto"
				colvarPk_RelacaoNecessidadeProduto.DataType = DbType.Int32
				colvarPk_RelacaoNecessidadeProduto.MaxLength = 0
				colvarPk_RelacaoNecessidadeProduto.AutoIncrement = True
				colvarPk_RelacaoNecessidadeProduto.IsNullable = False
				colvarPk_RelacaoNecessidadeProduto.IsPrimaryKey = True
				colvarPk_RelacaoNecessidadeProduto.IsForeignKey = False
				colvarPk_RelacaoNecessidadeProduto.IsReadOnly = False
				schema.Columns.Add(colvarPk_RelacaoNecessidadeProduto)

				' Autorizacao and Cabimento are nullable strings. Their properties pass
				' GetColumnValue's result straight through, with no null-to-default mapping like
				' the numeric columns have.
				Dim colvarAutorizacao As New TableSchema.TableColumn(schema)
				colvarAutorizacao.ColumnName = "Autorizacao"
				colvarAutorizacao.DataType = DbType.String
				colvarAutorizacao.MaxLength = 0
				colvarAutorizacao.AutoIncrement = False
				colvarAutorizacao.IsNullable = True
				colvarAutorizacao.IsPrimaryKey = False
				colvarAutorizacao.IsForeignKey = False
				colvarAutorizacao.IsReadOnly = False
				schema.Columns.Add(colvarAutorizacao)

				Dim colvarCabimento As New TableSchema.TableColumn(schema)
				colvarCabimento.ColumnName = "Cabimento"
				colvarCabimento.DataType = DbType.String
				colvarCabimento.MaxLength = 0
				colvarCabimento.AutoIncrement = False
				colvarCabimento.IsNullable = True
				colvarCabimento.IsPrimaryKey = False
				colvarCabimento.IsForeignKey = False
				colvarCabimento.IsReadOnly = False
				schema.Columns.Add(colvarCabimento)

				' Each of the five foreign-key columns is a nullable Int32 tied to its referenced
				' table through ForeignKeyTableName. Being nullable is why each one is paired with
				' a HasValue property.
				Dim colvarFk_Iva As New TableSchema.TableColumn(schema)
				colvarFk_Iva.ColumnName = "FK_Iva"
				colvarFk_Iva.DataType = DbType.Int32
				colvarFk_Iva.MaxLength = 0
				colvarFk_Iva.AutoIncrement = False
				colvarFk_Iva.IsNullable = True
				colvarFk_Iva.IsPrimaryKey = False
				colvarFk_Iva.IsForeignKey = True
				colvarFk_Iva.IsReadOnly = False
				colvarFk_Iva.ForeignKeyTableName = "S_Iva"
				schema.Columns.Add(colvarFk_Iva)

				Dim colvarFk_Produto As New TableSchema.TableColumn(schema)
				colvarFk_Produto.ColumnName = "FK_Produto"
				colvarFk_Produto.DataType = DbType.Int32
				colvarFk_Produto.MaxLength = 0
				colvarFk_Produto.AutoIncrement = False
				colvarFk_Produto.IsNullable = True
				colvarFk_Produto.IsPrimaryKey = False
				colvarFk_Produto.IsForeignKey = True
				colvarFk_Produto.IsReadOnly = False
				colvarFk_Produto.ForeignKeyTableName = "P_Produto"
				schema.Columns.Add(colvarFk_Produto)

				Dim colvarFk_Rdf As New TableSchema.TableColumn(schema)
				colvarFk_Rdf.ColumnName = "FK_Rdf"
				colvarFk_Rdf.DataType = DbType.Int32
				colvarFk_Rdf.MaxLength = 0
				colvarFk_Rdf.AutoIncrement = False
				colvarFk_Rdf.IsNullable = True
				colvarFk_Rdf.IsPrimaryKey = False
				colvarFk_Rdf.IsForeignKey = True
				colvarFk_Rdf.IsReadOnly = False
				colvarFk_Rdf.ForeignKeyTableName = "S_Rdf"
				schema.Columns.Add(colvarFk_Rdf)

				Dim colvarFk_RelacaoNecessidade As New TableSchema.TableColumn(schema)
				colvarFk_RelacaoNecessidade.ColumnName = "FK_RelacaoNecessidade"
				colvarFk_RelacaoNecessidade.DataType = DbType.Int32
				colvarFk_RelacaoNecessidade.MaxLength = 0
				colvarFk_RelacaoNecessidade.AutoIncrement = False
				colvarFk_RelacaoNecessidade.IsNullable = True
				colvarFk_RelacaoNecessidade.IsPrimaryKey = False
				colvarFk_RelacaoNecessidade.IsForeignKey = True
				colvarFk_RelacaoNecessidade.IsReadOnly = False
				colvarFk_RelacaoNecessidade.ForeignKeyTableName = "S_RelacaoNecessidade"
				schema.Columns.Add(colvarFk_RelacaoNecessidade)

				Dim colvarFk_Requisicao As New TableSchema.TableColumn(schema)
				colvarFk_Requisicao.ColumnName = "FK_Requisicao"
				colvarFk_Requisicao.DataType = DbType.Int32
				colvarFk_Requisicao.MaxLength = 0
				colvarFk_Requisicao.AutoIncrement = False
				colvarFk_Requisicao.IsNullable = True
				colvarFk_Requisicao.IsPrimaryKey = False
				colvarFk_Requisicao.IsForeignKey = True
				colvarFk_Requisicao.IsReadOnly = False
				colvarFk_Requisicao.ForeignKeyTableName = "S_Requisicao"
				schema.Columns.Add(colvarFk_Requisicao)

				' Four nullable Decimal columns follow. Like the foreign keys, their getters turn
				' a stored null into 0.
				Dim colvarQuantidade As New TableSchema.TableColumn(schema)
				colvarQuantidade.ColumnName = "Quantidade"
				colvarQuantidade.DataType = DbType.Decimal
				colvarQuantidade.MaxLength = 0
				colvarQuantidade.AutoIncrement = False
				colvarQuantidade.IsNullable = True
				colvarQuantidade.IsPrimaryKey = False
				colvarQuantidade.IsForeignKey = False
				colvarQuantidade.IsReadOnly = False
				schema.Columns.Add(colvarQuantidade)

				Dim colvarStock As New TableSchema.TableColumn(schema)
				colvarStock.ColumnName = "Stock"
				colvarStock.DataType = DbType.Decimal
				colvarStock.MaxLength = 0
				colvarStock.AutoIncrement = False
				colvarStock.IsNullable = True
				colvarStock.IsPrimaryKey = False
				colvarStock.IsForeignKey = False
				colvarStock.IsReadOnly = False
				schema.Columns.Add(colvarStock)

				Dim colvarValorTotalComIva As New TableSchema.TableColumn(schema)
				colvarValorTotalComIva.ColumnName = "ValorTotalComIva"
				colvarValorTotalComIva.DataType = DbType.Decimal
				colvarValorTotalComIva.MaxLength = 0
				colvarValorTotalComIva.AutoIncrement = False
				colvarValorTotalComIva.IsNullable = True
				colvarValorTotalComIva.IsPrimaryKey = False
				colvarValorTotalComIva.IsForeignKey = False
				colvarValorTotalComIva.IsReadOnly = False
				schema.Columns.Add(colvarValorTotalComIva)

				Dim colvarValorUnitario As New TableSchema.TableColumn(schema)
				colvarValorUnitario.ColumnName = "ValorUnitario"
				colvarValorUnitario.DataType = DbType.Decimal
				colvarValorUnitario.MaxLength = 0
				colvarValorUnitario.AutoIncrement = False
				colvarValorUnitario.IsNullable = True
				colvarValorUnitario.IsPrimaryKey = False
				colvarValorUnitario.IsForeignKey = False
				colvarValorUnitario.IsReadOnly = False
				schema.Columns.Add(colvarValorUnitario)

				' The schema is published to BaseSchema only after every column has been added. It
				' is then registered with the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_RelacaoNecessidadesProduto", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table. It reads Schema rather than BaseSchema, so the
		''' schema is built first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The setter writes the key like any other column, even though the schema marks this
		''' column as auto-increment.
		''' </summary>
		<XmlAttribute("Pk_RelacaoNecessidadeProduto")> _
		Public Property Pk_RelacaoNecessidadeProduto() As Integer
			Get
				' Read as a plain Integer with no Nullable wrapper, because the schema declares
				' this column non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_RelacaoNecessidadeProduto)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RelacaoNecessidadeProduto, value)
			End Set
		End Property

		''' <summary>
		''' The value is returned exactly as stored, so a null column comes back however
		''' GetColumnValue represents null for String.
		''' </summary>
		<XmlAttribute("Autorizacao")> _
		Public Property Autorizacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Autorizacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Autorizacao, value)
			End Set
		End Property

		<XmlAttribute("Cabimento")> _
		Public Property Cabimento() As String
			Get
				Return GetColumnValue(Of String)(Columns.Cabimento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Cabimento, value)
			End Set
		End Property

		''' <summary>
		''' The getter maps a null column to 0, so a result of 0 can mean either a stored 0 or no
		''' value at all. Fk_IvaHasValue tells the two apart.
		''' </summary>
		<XmlAttribute("Fk_Iva")> _
		Public Property Fk_Iva() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Iva)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Writing any Integer, including 0, makes the column non-null. For example, after
				' Fk_Iva = 5 the getter returns 5 and Fk_IvaHasValue returns True.
				SetColumnValue(Columns.Fk_Iva, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of serialized output; only the value property is written
		''' as an attribute.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_IvaHasValue() As Boolean
			Get
				' Tests the raw nullable value, not the 0-mapped getter, so it is the only way
				' here to see a null.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Iva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first so that True does not overwrite existing data.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Iva)
				' False clears the column to null. True only fills a null column with 0. Example:
				' if the column holds 7, setting True leaves 7. If the column is null, setting
				' True stores 0, and HasValue now reads True.
				If Not value Then
					SetColumnValue(Columns.Fk_Iva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Iva, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 mapping as Fk_Iva; check Fk_ProdutoHasValue before treating 0 as a real
		''' product key.
		''' </summary>
		<XmlAttribute("Fk_Produto")> _
		Public Property Fk_Produto() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Produto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Produto, value)
			End Set
		End Property

		''' <summary>
		''' Same pattern as Fk_IvaHasValue: False stores null, and True only replaces a null with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProdutoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Produto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Produto)
				If Not value Then
					SetColumnValue(Columns.Fk_Produto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Produto, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_Rdf reads as 0; Fk_RdfHasValue distinguishes that from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_Rdf")> _
		Public Property Fk_Rdf() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Rdf)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Rdf, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores 0, which becomes a non-null foreign-key value on
		''' the next save.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_RdfHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Rdf) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Rdf)
				If Not value Then
					SetColumnValue(Columns.Fk_Rdf, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Rdf, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null link to S_RelacaoNecessidade reads as 0 here, not Nothing.
		''' </summary>
		<XmlAttribute("Fk_RelacaoNecessidade")> _
		Public Property Fk_RelacaoNecessidade() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelacaoNecessidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_RelacaoNecessidade, value)
			End Set
		End Property

		''' <summary>
		''' Same clear-or-fill rule as the other HasValue setters. An existing value survives a True
		''' assignment.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_RelacaoNecessidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelacaoNecessidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelacaoNecessidade)
				If Not value Then
					SetColumnValue(Columns.Fk_RelacaoNecessidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_RelacaoNecessidade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_Requisicao reads as 0; use Fk_RequisicaoHasValue to tell it from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_Requisicao")> _
		Public Property Fk_Requisicao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Requisicao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Requisicao, value)
			End Set
		End Property

		''' <summary>
		''' False nulls the requisition link; True only fills a null with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_RequisicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Requisicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Requisicao)
				If Not value Then
					SetColumnValue(Columns.Fk_Requisicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Requisicao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null quantity reads as 0D. Arithmetic on this property therefore cannot tell missing
		''' from zero.
		''' </summary>
		<XmlAttribute("Quantidade")> _
		Public Property Quantidade() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Quantidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Quantidade, value)
			End Set
		End Property

		''' <summary>
		''' Checks the raw nullable Decimal. Setting True on a null column stores 0D.
		''' </summary>
		<XmlIgnore()> _
		Public Property QuantidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Quantidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Quantidade)
				If Not value Then
					SetColumnValue(Columns.Quantidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Quantidade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null Stock reads as 0D, the same as an explicit zero.
		''' </summary>
		<XmlAttribute("Stock")> _
		Public Property Stock() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Stock)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Stock, value)
			End Set
		End Property

		''' <summary>
		''' Same clear-or-fill rule as the other flags. False is the only way through these
		''' properties to store a null.
		''' </summary>
		<XmlIgnore()> _
		Public Property StockHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Stock) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Stock)
				If Not value Then
					SetColumnValue(Columns.Stock, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Stock, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Stored as its own column. Nothing in this class derives it from Quantidade or
		''' ValorUnitario, so changing either of those leaves it unchanged.
		''' </summary>
		<XmlAttribute("ValorTotalComIva")> _
		Public Property ValorTotalComIva() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalComIva)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorTotalComIva, value)
			End Set
		End Property

		''' <summary>
		''' A null total reads as 0 through ValorTotalComIva; this flag is where the null shows.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorTotalComIvaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalComIva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalComIva)
				If Not value Then
					SetColumnValue(Columns.ValorTotalComIva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorTotalComIva, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null unit value reads as 0D. Setting any Decimal makes the column non-null.
		''' </summary>
		<XmlAttribute("ValorUnitario")> _
		Public Property ValorUnitario() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorUnitario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorUnitario, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores 0D; an existing value is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorUnitarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorUnitario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorUnitario)
				If Not value Then
					SetColumnValue(Columns.ValorUnitario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorUnitario, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column properties index Schema.Columns by position, so they depend on the Add
		''' order in GetTableSchema. Inserting a column there shifts every index after it.
		''' </summary>
		Public Shared ReadOnly Property Pk_RelacaoNecessidadeProdutoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AutorizacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CabimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_IvaColumn() As TableSchema.TableColumn
			Get
				' Index 3 because FK_Iva is the fourth column added, after the key, Autorizacao
				' and Cabimento.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProdutoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RdfColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RelacaoNecessidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RequisicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property QuantidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property StockColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property ValorTotalComIvaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property ValorUnitarioColumn() As TableSchema.TableColumn
			Get
				' Index 11 is the twelfth and last column added in GetTableSchema.
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column names passed to GetColumnValue, SetColumnValue and LoadByParam. Each
		''' string must equal the ColumnName given in GetTableSchema. For example, the field Fk_Iva
		''' holds "FK_Iva", with a different case from the field's own name.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member variable; the
			''' names themselves are all Shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These are Shared fields rather than constants, so reassigning one at run time would
			''' change the column name that every property using it reads and writes.
			''' </summary>
			Public Shared Pk_RelacaoNecessidadeProduto As String = "PK_RelacaoNecessidadeProduto"
			Public Shared Autorizacao As String = "Autorizacao"
			Public Shared Cabimento As String = "Cabimento"
			Public Shared Fk_Iva As String = "FK_Iva"
			Public Shared Fk_Produto As String = "FK_Produto"
			Public Shared Fk_Rdf As String = "FK_Rdf"
			Public Shared Fk_RelacaoNecessidade As String = "FK_RelacaoNecessidade"
			Public Shared Fk_Requisicao As String = "FK_Requisicao"
			Public Shared Quantidade As String = "Quantidade"
			Public Shared Stock As String = "Stock"
			Public Shared ValorTotalComIva As String = "ValorTotalComIva"
			Public Shared ValorUnitario As String = "ValorUnitario"
		End Structure
#End Region
	End Class
End Namespace
