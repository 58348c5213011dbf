Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_EncargoProduto table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EncargoProduto
		Inherits ActiveRecord(Of EncargoProduto)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a record that has not been saved yet, with code-side defaults. The schema is
		''' built first because SetDefaults and every column accessor look columns up in it. MarkNew
		''' then flags the instance as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is True, ForceDefaults is called instead of the SetDefaults
		''' path used by the parameterless constructor. When it is False, neither default routine
		''' runs before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Called by the parameterless, key and column-value constructors, but not by the
		''' useDatabaseDefaults constructor, which has its own default handling.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose primary key, PK_EncargoProduto, equals keyID. Defaults are applied
		''' before the load. Unlike the first two constructors, this one does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. Pass a name from the Columns structure, such as
		''' Columns.Fk_Produto ("FK_Produto"), so that it matches a ColumnName registered in
		''' GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Each constructor calls this first. It only delegates to GetTableSchema, whose
		''' IsSchemaInitialized guard turns any call after the first build into a no-op.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access while BaseSchema is still Nothing. This lets
		''' shared helpers such as CreateQuery and the typed column properties work before any
		''' instance has been constructed.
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
		''' Describes S_EncargoProduto only while IsSchemaInitialized is False. Columns are added in
		''' a fixed order, and that order is the contract for the typed column properties, which
		''' read Schema.Columns(0) through Schema.Columns(10). Inserting, removing or reordering a
		''' column block here shifts every index after it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider key "SubSonicProviderSase" here must match the one used for
				' AddSchema at the end. Otherwise the schema would be registered with a different
				' provider from the one it was created for.
				Dim schema As New TableSchema.Table("S_EncargoProduto", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Index 0 is the integer primary key, filled by the database through
				' AutoIncrement. It is the only column declared not nullable, which is why
				' Pk_EncargoProduto reads it as a plain Integer rather than a Nullable.
				Dim colvarPk_EncargoProduto As New TableSchema.TableColumn(schema)
				colvarPk_EncargoProduto.ColumnName = "PK_EncargoProduto"
				colvarPk_EncargoProduto.DataType = DbType.Int32
				colvarPk_EncargoProduto.MaxLength = 0
				colvarPk_EncargoProduto.AutoIncrement = True
				colvarPk_EncargoProduto.IsNullable = False
				colvarPk_EncargoProduto.IsPrimaryKey = True
				colvarPk_EncargoProduto.IsForeignKey = False
				colvarPk_EncargoProduto.IsReadOnly = False
				schema.Columns.Add(colvarPk_EncargoProduto)

				' Index 1. Indexes 1 to 5 are nullable Int32 foreign keys, and ForeignKeyTableName
				' records the referenced table: M_Encargo here, then S_Iva, S_IvaInicial,
				' P_Produto and S_RelacaoNecessidadesProduto.
				Dim colvarFk_Encargo As New TableSchema.TableColumn(schema)
				colvarFk_Encargo.ColumnName = "FK_Encargo"
				colvarFk_Encargo.DataType = DbType.Int32
				colvarFk_Encargo.MaxLength = 0
				colvarFk_Encargo.AutoIncrement = False
				colvarFk_Encargo.IsNullable = True
				colvarFk_Encargo.IsPrimaryKey = False
				colvarFk_Encargo.IsForeignKey = True
				colvarFk_Encargo.IsReadOnly = False
				colvarFk_Encargo.ForeignKeyTableName = "M_Encargo"
				schema.Columns.Add(colvarFk_Encargo)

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

				' Index 3. This is a separate reference from FK_Iva, with its own target table,
				' S_IvaInicial. Nothing in this class links the two values.
				Dim colvarFk_IvaInicial As New TableSchema.TableColumn(schema)
				colvarFk_IvaInicial.ColumnName = "FK_IvaInicial"
				colvarFk_IvaInicial.DataType = DbType.Int32
				colvarFk_IvaInicial.MaxLength = 0
				colvarFk_IvaInicial.AutoIncrement = False
				colvarFk_IvaInicial.IsNullable = True
				colvarFk_IvaInicial.IsPrimaryKey = False
				colvarFk_IvaInicial.IsForeignKey = True
				colvarFk_IvaInicial.IsReadOnly = False
				colvarFk_IvaInicial.ForeignKeyTableName = "S_IvaInicial"
				schema.Columns.Add(colvarFk_IvaInicial)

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

				' Index 5, the last integer foreign key. Any new foreign key inserted before
				' NotaCredito would move indexes 6 to 10.
				Dim colvarFk_RelacaoNecessidadesProduto As New TableSchema.TableColumn(schema)
				colvarFk_RelacaoNecessidadesProduto.ColumnName = "FK_RelacaoNecessidadesProduto"
				colvarFk_RelacaoNecessidadesProduto.DataType = DbType.Int32
				colvarFk_RelacaoNecessidadesProduto.MaxLength = 0
				colvarFk_RelacaoNecessidadesProduto.AutoIncrement = False
				colvarFk_RelacaoNecessidadesProduto.IsNullable = True
				colvarFk_RelacaoNecessidadesProduto.IsPrimaryKey = False
				colvarFk_RelacaoNecessidadesProduto.IsForeignKey = True
				colvarFk_RelacaoNecessidadesProduto.IsReadOnly = False
				colvarFk_RelacaoNecessidadesProduto.ForeignKeyTableName = "S_RelacaoNecessidadesProduto"
				schema.Columns.Add(colvarFk_RelacaoNecessidadesProduto)

				' Index 6. Indexes 6 to 10 are nullable Decimal columns, with MaxLength left at 0
				' as for every other column in this table.
				Dim colvarNotaCredito As New TableSchema.TableColumn(schema)
				colvarNotaCredito.ColumnName = "NotaCredito"
				colvarNotaCredito.DataType = DbType.Decimal
				colvarNotaCredito.MaxLength = 0
				colvarNotaCredito.AutoIncrement = False
				colvarNotaCredito.IsNullable = True
				colvarNotaCredito.IsPrimaryKey = False
				colvarNotaCredito.IsForeignKey = False
				colvarNotaCredito.IsReadOnly = False
				schema.Columns.Add(colvarNotaCredito)

				Dim colvarPrecoSemIva As New TableSchema.TableColumn(schema)
				colvarPrecoSemIva.ColumnName = "PrecoSemIva"
				colvarPrecoSemIva.DataType = DbType.Decimal
				colvarPrecoSemIva.MaxLength = 0
				colvarPrecoSemIva.AutoIncrement = False
				colvarPrecoSemIva.IsNullable = True
				colvarPrecoSemIva.IsPrimaryKey = False
				colvarPrecoSemIva.IsForeignKey = False
				colvarPrecoSemIva.IsReadOnly = False
				schema.Columns.Add(colvarPrecoSemIva)

				' Index 8. This stores its own value alongside PrecoSemIva; no code here copies
				' one into the other, so callers set each explicitly.
				Dim colvarPrecoSemIvaInicial As New TableSchema.TableColumn(schema)
				colvarPrecoSemIvaInicial.ColumnName = "PrecoSemIvaInicial"
				colvarPrecoSemIvaInicial.DataType = DbType.Decimal
				colvarPrecoSemIvaInicial.MaxLength = 0
				colvarPrecoSemIvaInicial.AutoIncrement = False
				colvarPrecoSemIvaInicial.IsNullable = True
				colvarPrecoSemIvaInicial.IsPrimaryKey = False
				colvarPrecoSemIvaInicial.IsForeignKey = False
				colvarPrecoSemIvaInicial.IsReadOnly = False
				schema.Columns.Add(colvarPrecoSemIvaInicial)

				Dim colvarQuantidadeRequisitada As New TableSchema.TableColumn(schema)
				colvarQuantidadeRequisitada.ColumnName = "QuantidadeRequisitada"
				colvarQuantidadeRequisitada.DataType = DbType.Decimal
				colvarQuantidadeRequisitada.MaxLength = 0
				colvarQuantidadeRequisitada.AutoIncrement = False
				colvarQuantidadeRequisitada.IsNullable = True
				colvarQuantidadeRequisitada.IsPrimaryKey = False
				colvarQuantidadeRequisitada.IsForeignKey = False
				colvarQuantidadeRequisitada.IsReadOnly = False
				schema.Columns.Add(colvarQuantidadeRequisitada)

				' Index 10, the last column added. It pairs with QuantidadeRequisitada in the same
				' way PrecoSemIvaInicial pairs with PrecoSemIva.
				Dim colvarQuantidadeRequisitadaInicial As New TableSchema.TableColumn(schema)
				colvarQuantidadeRequisitadaInicial.ColumnName = "QuantidadeRequisitadaInicial"
				colvarQuantidadeRequisitadaInicial.DataType = DbType.Decimal
				colvarQuantidadeRequisitadaInicial.MaxLength = 0
				colvarQuantidadeRequisitadaInicial.AutoIncrement = False
				colvarQuantidadeRequisitadaInicial.IsNullable = True
				colvarQuantidadeRequisitadaInicial.IsPrimaryKey = False
				colvarQuantidadeRequisitadaInicial.IsForeignKey = False
				colvarQuantidadeRequisitadaInicial.IsReadOnly = False
				schema.Columns.Add(colvarQuantidadeRequisitadaInicial)

				' BaseSchema is assigned before the provider registration, so from here on the
				' Schema property returns this instance without rebuilding.
				BaseSchema = schema
				' Registers the finished schema with the provider under the table name, the same
				' name passed to the TableSchema.Table constructor.
				DataService.Providers("SubSonicProviderSase").AddSchema("S_EncargoProduto", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new SubSonic Query bound to this table. Going through Schema rather than
		''' BaseSchema triggers the lazy build if it has not happened yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Reads the key as a non-nullable Integer. XmlAttribute makes XML serialization write it
		''' as an attribute named Pk_EncargoProduto.
		''' </summary>
		<XmlAttribute("Pk_EncargoProduto")> _
		Public Property Pk_EncargoProduto() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EncargoProduto)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EncargoProduto, value)
			End Set
		End Property

		<XmlAttribute("Fk_Encargo")> _
		Public Property Fk_Encargo() As Integer
			Get
				' A database null comes back as Nothing and is reported as 0. So 0 is ambiguous
				' between a stored 0 and no value; use Fk_EncargoHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Encargo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Always stores a concrete value, so assigning here also makes Fk_EncargoHasValue
				' True. The column can only be set back to null through the HasValue setter.
				SetColumnValue(Columns.Fk_Encargo, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML. As a result, a null Fk_Encargo is written as
		''' Fk_Encargo="0" and reads back as 0 rather than null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EncargoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Encargo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Three outcomes: False clears the column to null; True on a null column stores 0;
				' True on a column that already has a value leaves it unchanged. For example, if
				' FK_Encargo is null, setting True gives Fk_Encargo = 0. If it holds 7, setting
				' True keeps 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Encargo)
				If Not value Then
					SetColumnValue(Columns.Fk_Encargo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Encargo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Iva")> _
		Public Property Fk_Iva() As Integer
			Get
				' Same pattern as Fk_Encargo over FK_Iva: a null reads as 0, and the setter always
				' stores a concrete value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Iva)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Iva, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_IvaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Iva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same three-way setter as Fk_EncargoHasValue: False writes null, and True fills a
				' null with 0 but otherwise changes nothing.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Iva)
				If Not value Then
					SetColumnValue(Columns.Fk_Iva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Iva, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_IvaInicial")> _
		Public Property Fk_IvaInicial() As Integer
			Get
				' Null reads as 0, so a caller that must distinguish "no initial rate" from a
				' stored 0 checks Fk_IvaInicialHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_IvaInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_IvaInicial, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_IvaInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_IvaInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null; True writes 0 only when the column is currently null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_IvaInicial)
				If Not value Then
					SetColumnValue(Columns.Fk_IvaInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_IvaInicial, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Produto")> _
		Public Property Fk_Produto() As Integer
			Get
				' A null product reference reads as 0. Check Fk_ProdutoHasValue before treating 0
				' as a real product key.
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

		<XmlIgnore()> _
		Public Property Fk_ProdutoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Produto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clearing with False is the only way in this class to store null in FK_Produto,
				' because the Fk_Produto setter takes a plain Integer.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Produto)
				If Not value Then
					SetColumnValue(Columns.Fk_Produto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Produto, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_RelacaoNecessidadesProduto")> _
		Public Property Fk_RelacaoNecessidadesProduto() As Integer
			Get
				' A null reads as 0, following the same rule as the other nullable foreign keys.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelacaoNecessidadesProduto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_RelacaoNecessidadesProduto, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_RelacaoNecessidadesProdutoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelacaoNecessidadesProduto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null, and True fills a null with 0. An existing value survives a
				' True assignment.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelacaoNecessidadesProduto)
				If Not value Then
					SetColumnValue(Columns.Fk_RelacaoNecessidadesProduto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_RelacaoNecessidadesProduto, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NotaCredito")> _
		Public Property NotaCredito() As Decimal
			Get
				' A null credit amount and a stored 0.00 both read as 0D. NotaCreditoHasValue is
				' the only way to tell them apart.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.NotaCredito)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.NotaCredito, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NotaCreditoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.NotaCredito) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same three-way setter as the integer flags, with 0 written as a Decimal: False
				' writes null, and True on a null column writes 0.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.NotaCredito)
				If Not value Then
					SetColumnValue(Columns.NotaCredito, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NotaCredito, 0)
				End If
			End Set
		End Property

		<XmlAttribute("PrecoSemIva")> _
		Public Property PrecoSemIva() As Decimal
			Get
				' A null price reads as 0D, so code summing PrecoSemIva across records cannot tell
				' missing prices from zero prices without checking PrecoSemIvaHasValue.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoSemIva)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.PrecoSemIva, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PrecoSemIvaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoSemIva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null, and True stores 0 only if the price is currently null.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoSemIva)
				If Not value Then
					SetColumnValue(Columns.PrecoSemIva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PrecoSemIva, 0)
				End If
			End Set
		End Property

		<XmlAttribute("PrecoSemIvaInicial")> _
		Public Property PrecoSemIvaInicial() As Decimal
			Get
				' Null reads as 0D; the value is kept independently of PrecoSemIva.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoSemIvaInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.PrecoSemIvaInicial, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PrecoSemIvaInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoSemIvaInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoSemIvaInicial)
				If Not value Then
					SetColumnValue(Columns.PrecoSemIvaInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PrecoSemIvaInicial, 0)
				End If
			End Set
		End Property

		<XmlAttribute("QuantidadeRequisitada")> _
		Public Property QuantidadeRequisitada() As Decimal
			Get
				' A null quantity reads as 0D. For example, a row with QuantidadeRequisitada null
				' and one with 0 both return 0 here, while only the second has
				' QuantidadeRequisitadaHasValue True.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeRequisitada)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.QuantidadeRequisitada, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property QuantidadeRequisitadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeRequisitada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null, and True fills a null with 0 without changing an existing
				' quantity.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeRequisitada)
				If Not value Then
					SetColumnValue(Columns.QuantidadeRequisitada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.QuantidadeRequisitada, 0)
				End If
			End Set
		End Property

		<XmlAttribute("QuantidadeRequisitadaInicial")> _
		Public Property QuantidadeRequisitadaInicial() As Decimal
			Get
				' Null reads as 0D; this value is stored separately from QuantidadeRequisitada.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeRequisitadaInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.QuantidadeRequisitadaInicial, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property QuantidadeRequisitadaInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeRequisitadaInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null, and True stores 0 only when the column is currently null.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeRequisitadaInicial)
				If Not value Then
					SetColumnValue(Columns.QuantidadeRequisitadaInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.QuantidadeRequisitadaInicial, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column accessors index Schema.Columns by position, so each index here must
		''' equal that column's add order in GetTableSchema; index 0 is PK_EncargoProduto. Reading
		''' Schema also builds the schema on first use.
		''' </summary>
		Public Shared ReadOnly Property Pk_EncargoProdutoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EncargoColumn() As TableSchema.TableColumn
			Get
				' Index 1 is FK_Encargo, the first column added after the primary key.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_IvaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_IvaInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProdutoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RelacaoNecessidadesProdutoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NotaCreditoColumn() As TableSchema.TableColumn
			Get
				' Index 6 is NotaCredito, the first Decimal column.
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property PrecoSemIvaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property PrecoSemIvaInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property QuantidadeRequisitadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property QuantidadeRequisitadaInicialColumn() As TableSchema.TableColumn
			Get
				' Index 10 is QuantidadeRequisitadaInicial, the last column added. A new column
				' appended in GetTableSchema would take index 11.
				Return Schema.Columns(10)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Shared name constants passed to GetColumnValue, SetColumnValue and LoadByParam. Each
		''' value equals the ColumnName given in GetTableSchema, which for the key columns differs
		''' from the property name in casing: "PK_EncargoProduto" versus Pk_EncargoProduto.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_EncargoProduto As String = "PK_EncargoProduto"
			Public Shared Fk_Encargo As String = "FK_Encargo"
			Public Shared Fk_Iva As String = "FK_Iva"
			Public Shared Fk_IvaInicial As String = "FK_IvaInicial"
			Public Shared Fk_Produto As String = "FK_Produto"
			Public Shared Fk_RelacaoNecessidadesProduto As String = "FK_RelacaoNecessidadesProduto"
			Public Shared NotaCredito As String = "NotaCredito"
			Public Shared PrecoSemIva As String = "PrecoSemIva"
			Public Shared PrecoSemIvaInicial As String = "PrecoSemIvaInicial"
			Public Shared QuantidadeRequisitada As String = "QuantidadeRequisitada"
			Public Shared QuantidadeRequisitadaInicial As String = "QuantidadeRequisitadaInicial"
		End Structure
#End Region
	End Class
End Namespace
