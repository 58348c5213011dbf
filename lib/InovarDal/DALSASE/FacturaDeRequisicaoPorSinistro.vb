Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_FacturaDeRequisicaoPorSinistro table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FacturaDeRequisicaoPorSinistro
		Inherits ActiveRecord(Of FacturaDeRequisicaoPorSinistro)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema, applies SetDefaults, then calls MarkNew, in that order, so defaults
		''' have column definitions to work on and a later save inserts the row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This is the only constructor that skips SetDefaults. useDatabaseDefaults chooses between
		''' ForceDefaults and no defaults at all, and MarkNew runs in both branches.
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
		''' Loads the row by PK_FacturaDeRequisicaoPorSinistro. The record is not marked new, so its
		''' state comes from the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row where columnName equals columnValue; for example, Columns.Numero with 12
		''' selects a row whose Numero is 12.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first so the column definitions exist before defaults or
		''' loads touch them.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor: if BaseSchema is Nothing the table description is built now, so shared
		''' members work without an instance.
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
		''' Builds the ten-column description of dbo.S_FacturaDeRequisicaoPorSinistro once and
		''' registers it with SubSonicProviderSase. Column positions 0 to 9 follow the add order
		''' here and are hard-coded in the typed column properties, so any new or moved column must
		''' be matched there.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_FacturaDeRequisicaoPorSinistro", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is an auto-increment, non-null Int32 filled in by the database.
				Dim colvarPk_FacturaDeRequisicaoPorSinistro As New TableSchema.TableColumn(schema)
				colvarPk_FacturaDeRequisicaoPorSinistro.ColumnName = "PK_FacturaDeRequisicaoPorSinistro"
				colvarPk_FacturaDeRequisicaoPorSinistro.DataType = DbType.Int32
				colvarPk_FacturaDeRequisicaoPorSinistro.MaxLength = 0
				colvarPk_FacturaDeRequisicaoPorSinistro.AutoIncrement = True
				colvarPk_FacturaDeRequisicaoPorSinistro.IsNullable = False
				colvarPk_FacturaDeRequisicaoPorSinistro.IsPrimaryKey = True
				colvarPk_FacturaDeRequisicaoPorSinistro.IsForeignKey = False
				colvarPk_FacturaDeRequisicaoPorSinistro.IsReadOnly = False
				schema.Columns.Add(colvarPk_FacturaDeRequisicaoPorSinistro)

				' Comparticipacao, QuantiaSolicitar and Valor are the three Decimal columns, and
				' none of them has a precision or scale set here.
				Dim colvarComparticipacao As New TableSchema.TableColumn(schema)
				colvarComparticipacao.ColumnName = "Comparticipacao"
				colvarComparticipacao.DataType = DbType.Decimal
				colvarComparticipacao.MaxLength = 0
				colvarComparticipacao.AutoIncrement = False
				colvarComparticipacao.IsNullable = True
				colvarComparticipacao.IsPrimaryKey = False
				colvarComparticipacao.IsForeignKey = False
				colvarComparticipacao.IsReadOnly = False
				schema.Columns.Add(colvarComparticipacao)

				' This is the only DateTime column. Its property maps null to a fixed date rather
				' than to the type's default value.
				Dim colvarDataPagamento As New TableSchema.TableColumn(schema)
				colvarDataPagamento.ColumnName = "DataPagamento"
				colvarDataPagamento.DataType = DbType.DateTime
				colvarDataPagamento.MaxLength = 0
				colvarDataPagamento.AutoIncrement = False
				colvarDataPagamento.IsNullable = True
				colvarDataPagamento.IsPrimaryKey = False
				colvarDataPagamento.IsForeignKey = False
				colvarDataPagamento.IsReadOnly = False
				schema.Columns.Add(colvarDataPagamento)

				Dim colvarDiscriminacao As New TableSchema.TableColumn(schema)
				colvarDiscriminacao.ColumnName = "Discriminacao"
				colvarDiscriminacao.DataType = DbType.String
				colvarDiscriminacao.MaxLength = 0
				colvarDiscriminacao.AutoIncrement = False
				colvarDiscriminacao.IsNullable = True
				colvarDiscriminacao.IsPrimaryKey = False
				colvarDiscriminacao.IsForeignKey = False
				colvarDiscriminacao.IsReadOnly = False
				schema.Columns.Add(colvarDiscriminacao)

				' A nullable foreign key whose target table name reuses the column name with S_ in
				' place of FK_.
				Dim colvarFk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro As New TableSchema.TableColumn(schema)
				colvarFk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro.ColumnName = "FK_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro"
				colvarFk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro.DataType = DbType.Int32
				colvarFk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro.MaxLength = 0
				colvarFk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro.AutoIncrement = False
				colvarFk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro.IsNullable = True
				colvarFk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro.IsPrimaryKey = False
				colvarFk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro.IsForeignKey = True
				colvarFk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro.IsReadOnly = False
				colvarFk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro.ForeignKeyTableName = "S_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro"
				schema.Columns.Add(colvarFk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro)

				' The second nullable foreign key, pointing at S_TipoDiscriminacaoDespesa.
				Dim colvarFk_TipoDiscriminacaoDespesa As New TableSchema.TableColumn(schema)
				colvarFk_TipoDiscriminacaoDespesa.ColumnName = "FK_TipoDiscriminacaoDespesa"
				colvarFk_TipoDiscriminacaoDespesa.DataType = DbType.Int32
				colvarFk_TipoDiscriminacaoDespesa.MaxLength = 0
				colvarFk_TipoDiscriminacaoDespesa.AutoIncrement = False
				colvarFk_TipoDiscriminacaoDespesa.IsNullable = True
				colvarFk_TipoDiscriminacaoDespesa.IsPrimaryKey = False
				colvarFk_TipoDiscriminacaoDespesa.IsForeignKey = True
				colvarFk_TipoDiscriminacaoDespesa.IsReadOnly = False
				colvarFk_TipoDiscriminacaoDespesa.ForeignKeyTableName = "S_TipoDiscriminacaoDespesa"
				schema.Columns.Add(colvarFk_TipoDiscriminacaoDespesa)

				' Numero and NumeroDocumentoGeral are plain nullable Int32 columns with no key
				' role.
				Dim colvarNumero As New TableSchema.TableColumn(schema)
				colvarNumero.ColumnName = "Numero"
				colvarNumero.DataType = DbType.Int32
				colvarNumero.MaxLength = 0
				colvarNumero.AutoIncrement = False
				colvarNumero.IsNullable = True
				colvarNumero.IsPrimaryKey = False
				colvarNumero.IsForeignKey = False
				colvarNumero.IsReadOnly = False
				schema.Columns.Add(colvarNumero)

				Dim colvarNumeroDocumentoGeral As New TableSchema.TableColumn(schema)
				colvarNumeroDocumentoGeral.ColumnName = "NumeroDocumentoGeral"
				colvarNumeroDocumentoGeral.DataType = DbType.Int32
				colvarNumeroDocumentoGeral.MaxLength = 0
				colvarNumeroDocumentoGeral.AutoIncrement = False
				colvarNumeroDocumentoGeral.IsNullable = True
				colvarNumeroDocumentoGeral.IsPrimaryKey = False
				colvarNumeroDocumentoGeral.IsForeignKey = False
				colvarNumeroDocumentoGeral.IsReadOnly = False
				schema.Columns.Add(colvarNumeroDocumentoGeral)

				Dim colvarQuantiaSolicitar As New TableSchema.TableColumn(schema)
				colvarQuantiaSolicitar.ColumnName = "QuantiaSolicitar"
				colvarQuantiaSolicitar.DataType = DbType.Decimal
				colvarQuantiaSolicitar.MaxLength = 0
				colvarQuantiaSolicitar.AutoIncrement = False
				colvarQuantiaSolicitar.IsNullable = True
				colvarQuantiaSolicitar.IsPrimaryKey = False
				colvarQuantiaSolicitar.IsForeignKey = False
				colvarQuantiaSolicitar.IsReadOnly = False
				schema.Columns.Add(colvarQuantiaSolicitar)

				Dim colvarValor As New TableSchema.TableColumn(schema)
				colvarValor.ColumnName = "Valor"
				colvarValor.DataType = DbType.Decimal
				colvarValor.MaxLength = 0
				colvarValor.AutoIncrement = False
				colvarValor.IsNullable = True
				colvarValor.IsPrimaryKey = False
				colvarValor.IsForeignKey = False
				colvarValor.IsReadOnly = False
				schema.Columns.Add(colvarValor)

				' Once BaseSchema is set, the Schema property stops calling SetSQLProps.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_FacturaDeRequisicaoPorSinistro", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a Query over this table, going through Schema so the description is built first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_FacturaDeRequisicaoPorSinistro")> _
		Public Property Pk_FacturaDeRequisicaoPorSinistro() As Integer
			Get
				' The non-nullable key is read straight as an Integer, with no HasValue companion.
				Return GetColumnValue(Of Integer)(Columns.Pk_FacturaDeRequisicaoPorSinistro)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FacturaDeRequisicaoPorSinistro, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, so a row with no Comparticipacao looks the same here as one holding
		''' 0.00; ComparticipacaoHasValue separates the two.
		''' </summary>
		<XmlAttribute("Comparticipacao")> _
		Public Property Comparticipacao() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Comparticipacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Comparticipacao, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. False writes null. True writes 0 only if the column is null, so
		''' 12.50 stays 12.50 while a null becomes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property ComparticipacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Comparticipacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Comparticipacao)
				If Not value Then
					SetColumnValue(Columns.Comparticipacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Comparticipacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null DataPagamento reads as the fixed date built in the branch below, not
		''' DateTime.MinValue. Compare against that value, or use DataPagamentoHasValue, to detect a
		''' missing date.
		''' </summary>
		<XmlAttribute("DataPagamento")> _
		Public Property DataPagamento() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPagamento)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataPagamento, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores the same fixed date the getter already returns for
		''' null, so HasValue turns True while DataPagamento reads unchanged. Setting False stores
		''' null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataPagamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPagamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPagamento)
				If Not value Then
					SetColumnValue(Columns.DataPagamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataPagamento, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A text column passed through with no null mapping and no HasValue companion.
		''' </summary>
		<XmlAttribute("Discriminacao")> _
		Public Property Discriminacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Discriminacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Discriminacao, value)
			End Set
		End Property

		''' <summary>
		''' This foreign key reads as 0 when null, and 0 is also what the HasValue setter writes. Do
		''' not take 0 as a real link without checking the HasValue property.
		''' </summary>
		<XmlAttribute("Fk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro")> _
		Public Property Fk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null link stores 0, which refers to a row only if the target table has
		''' a key of 0. Setting False clears the link.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro)
				If Not value Then
					SetColumnValue(Columns.Fk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Follows the same null-to-0 rule as the other foreign key, so a row without a value and
		''' one pointing at key 0 both read 0.
		''' </summary>
		<XmlAttribute("Fk_TipoDiscriminacaoDespesa")> _
		Public Property Fk_TipoDiscriminacaoDespesa() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDiscriminacaoDespesa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoDiscriminacaoDespesa, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to null. True fills in 0 only when the column is null, leaving
		''' an existing key such as 7 untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TipoDiscriminacaoDespesaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDiscriminacaoDespesa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDiscriminacaoDespesa)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoDiscriminacaoDespesa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoDiscriminacaoDespesa, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, so use NumeroHasValue to tell whether a 0 was actually stored.
		''' </summary>
		<XmlAttribute("Numero")> _
		Public Property Numero() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Numero, value)
			End Set
		End Property

		''' <summary>
		''' With Numero null, setting this True makes Numero read 0 and NumeroHasValue read True.
		''' Setting it False afterwards returns both to the null state.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Numero) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If Not value Then
					SetColumnValue(Columns.Numero, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Numero, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same mapping as Numero, so null and a stored 0 both read 0.
		''' </summary>
		<XmlAttribute("NumeroDocumentoGeral")> _
		Public Property NumeroDocumentoGeral() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDocumentoGeral)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroDocumentoGeral, value)
			End Set
		End Property

		''' <summary>
		''' True keeps a stored number such as 345 and fills only a null with 0. False always writes
		''' null.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroDocumentoGeralHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDocumentoGeral) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDocumentoGeral)
				If Not value Then
					SetColumnValue(Columns.NumeroDocumentoGeral, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroDocumentoGeral, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A Decimal read with null mapped to 0; QuantiaSolicitarHasValue picks out an unset
		''' amount.
		''' </summary>
		<XmlAttribute("QuantiaSolicitar")> _
		Public Property QuantiaSolicitar() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantiaSolicitar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.QuantiaSolicitar, value)
			End Set
		End Property

		''' <summary>
		''' Setting True never changes an existing amount; only a null becomes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property QuantiaSolicitarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantiaSolicitar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantiaSolicitar)
				If Not value Then
					SetColumnValue(Columns.QuantiaSolicitar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.QuantiaSolicitar, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0 here as well, so summing Valor over rows counts unset rows as 0 unless
		''' ValorHasValue is checked.
		''' </summary>
		<XmlAttribute("Valor")> _
		Public Property Valor() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Valor, value)
			End Set
		End Property

		''' <summary>
		''' False stores null. True on a null stores 0, so a null Valor then reads 0 with
		''' ValorHasValue True.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor)
				If Not value Then
					SetColumnValue(Columns.Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the key, since it was the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_FacturaDeRequisicaoPorSinistroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ComparticipacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataPagamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DiscriminacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 assumes the first foreign key is the fifth column added, so moving it in
		''' GetTableSchema would make this return a different column.
		''' </summary>
		Public Shared ReadOnly Property Fk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoDiscriminacaoDespesaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroDocumentoGeralColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property QuantiaSolicitarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 is the last column added, so a column appended in GetTableSchema would become
		''' index 10.
		''' </summary>
		Public Shared ReadOnly Property ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the shared column-name strings used by every accessor. The field x is there
		''' because a Visual Basic Structure must have at least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The property names use Pk_ and Fk_ while the database columns use PK_ and FK_. The
			''' string values, not the property names, reach the database, and the XmlAttribute
			''' names follow the property spelling.
			''' </summary>
			Public Shared Pk_FacturaDeRequisicaoPorSinistro As String = "PK_FacturaDeRequisicaoPorSinistro"
			Public Shared Comparticipacao As String = "Comparticipacao"
			Public Shared DataPagamento As String = "DataPagamento"
			Public Shared Discriminacao As String = "Discriminacao"
			Public Shared Fk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro As String = "FK_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro"
			Public Shared Fk_TipoDiscriminacaoDespesa As String = "FK_TipoDiscriminacaoDespesa"
			Public Shared Numero As String = "Numero"
			Public Shared NumeroDocumentoGeral As String = "NumeroDocumentoGeral"
			Public Shared QuantiaSolicitar As String = "QuantiaSolicitar"
			Public Shared Valor As String = "Valor"
		End Structure
#End Region
	End Class
End Namespace
