Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_Recibo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Recibo
		Inherits ActiveRecord(Of Recibo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank receipt row. The schema is built first, then SetDefaults runs, then
		''' MarkNew flags the object so that saving it inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. True applies ForceDefaults, and False leaves every column
		''' unset before MarkNew.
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
		''' Loads the receipt whose primary key equals keyID. MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is matched against the database spelling held in Columns, for example
		''' "FK_Escola", not against the property name.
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
		''' Builds the schema on first access, so CreateQuery and the typed column accessors are
		''' usable without creating an instance first.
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
			' The guard limits construction to one pass. Constructors call this every time but
			' only the first call builds the column list.
			If Not IsSchemaInitialized Then
				' Bound to the "SubSonicProviderSase" provider, which is the same name used in the
				' AddSchema call below.
				Dim schema As New TableSchema.Table("S_Recibo", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Add order fixes the positions 0 through 12 that the typed column accessors
				' depend on. Reordering these blocks changes what those accessors return.
				Dim colvarPk_Recibo As New TableSchema.TableColumn(schema)
				colvarPk_Recibo.ColumnName = "PK_Recibo"
				colvarPk_Recibo.DataType = DbType.Int32
				colvarPk_Recibo.MaxLength = 0
				' The key is generated by the database, so a new, unsaved Recibo has no stored key
				' of its own.
				colvarPk_Recibo.AutoIncrement = True
				colvarPk_Recibo.IsNullable = False
				colvarPk_Recibo.IsPrimaryKey = True
				colvarPk_Recibo.IsForeignKey = False
				colvarPk_Recibo.IsReadOnly = False
				schema.Columns.Add(colvarPk_Recibo)

				Dim colvarAnoEconomico As New TableSchema.TableColumn(schema)
				colvarAnoEconomico.ColumnName = "AnoEconomico"
				colvarAnoEconomico.DataType = DbType.Int32
				colvarAnoEconomico.MaxLength = 0
				colvarAnoEconomico.AutoIncrement = False
				colvarAnoEconomico.IsNullable = True
				colvarAnoEconomico.IsPrimaryKey = False
				colvarAnoEconomico.IsForeignKey = False
				colvarAnoEconomico.IsReadOnly = False
				schema.Columns.Add(colvarAnoEconomico)

				Dim colvarDataRecibo As New TableSchema.TableColumn(schema)
				colvarDataRecibo.ColumnName = "DataRecibo"
				colvarDataRecibo.DataType = DbType.DateTime
				colvarDataRecibo.MaxLength = 0
				colvarDataRecibo.AutoIncrement = False
				colvarDataRecibo.IsNullable = True
				colvarDataRecibo.IsPrimaryKey = False
				colvarDataRecibo.IsForeignKey = False
				colvarDataRecibo.IsReadOnly = False
				schema.Columns.Add(colvarDataRecibo)

				' Text columns are declared with MaxLength 0. Their properties pass values through
				' with no substitution for null.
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

				' The two foreign keys name S_Escola and S_Fornecedor through ForeignKeyTableName.
				' Nothing else about the relation is recorded here.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "S_Escola"
				schema.Columns.Add(colvarFk_Escola)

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

				Dim colvarFormaPagamento As New TableSchema.TableColumn(schema)
				colvarFormaPagamento.ColumnName = "FormaPagamento"
				colvarFormaPagamento.DataType = DbType.String
				colvarFormaPagamento.MaxLength = 0
				colvarFormaPagamento.AutoIncrement = False
				colvarFormaPagamento.IsNullable = True
				colvarFormaPagamento.IsPrimaryKey = False
				colvarFormaPagamento.IsForeignKey = False
				colvarFormaPagamento.IsReadOnly = False
				schema.Columns.Add(colvarFormaPagamento)

				Dim colvarNIFEntidade As New TableSchema.TableColumn(schema)
				colvarNIFEntidade.ColumnName = "NIFEntidade"
				colvarNIFEntidade.DataType = DbType.String
				colvarNIFEntidade.MaxLength = 0
				colvarNIFEntidade.AutoIncrement = False
				colvarNIFEntidade.IsNullable = True
				colvarNIFEntidade.IsPrimaryKey = False
				colvarNIFEntidade.IsForeignKey = False
				colvarNIFEntidade.IsReadOnly = False
				schema.Columns.Add(colvarNIFEntidade)

				Dim colvarNomeBanco As New TableSchema.TableColumn(schema)
				colvarNomeBanco.ColumnName = "NomeBanco"
				colvarNomeBanco.DataType = DbType.String
				colvarNomeBanco.MaxLength = 0
				colvarNomeBanco.AutoIncrement = False
				colvarNomeBanco.IsNullable = True
				colvarNomeBanco.IsPrimaryKey = False
				colvarNomeBanco.IsForeignKey = False
				colvarNomeBanco.IsReadOnly = False
				schema.Columns.Add(colvarNomeBanco)

				Dim colvarNomeEntidade As New TableSchema.TableColumn(schema)
				colvarNomeEntidade.ColumnName = "NomeEntidade"
				colvarNomeEntidade.DataType = DbType.String
				colvarNomeEntidade.MaxLength = 0
				colvarNomeEntidade.AutoIncrement = False
				colvarNomeEntidade.IsNullable = True
				colvarNomeEntidade.IsPrimaryKey = False
				colvarNomeEntidade.IsForeignKey = False
				colvarNomeEntidade.IsReadOnly = False
				schema.Columns.Add(colvarNomeEntidade)

				' The cheque and receipt numbers are nullable Int32 columns, not text, so only
				' whole numbers can be stored in them.
				Dim colvarNumeroCheque As New TableSchema.TableColumn(schema)
				colvarNumeroCheque.ColumnName = "NumeroCheque"
				colvarNumeroCheque.DataType = DbType.Int32
				colvarNumeroCheque.MaxLength = 0
				colvarNumeroCheque.AutoIncrement = False
				colvarNumeroCheque.IsNullable = True
				colvarNumeroCheque.IsPrimaryKey = False
				colvarNumeroCheque.IsForeignKey = False
				colvarNumeroCheque.IsReadOnly = False
				schema.Columns.Add(colvarNumeroCheque)

				Dim colvarNumeroRecibo As New TableSchema.TableColumn(schema)
				colvarNumeroRecibo.ColumnName = "NumeroRecibo"
				colvarNumeroRecibo.DataType = DbType.Int32
				colvarNumeroRecibo.MaxLength = 0
				colvarNumeroRecibo.AutoIncrement = False
				colvarNumeroRecibo.IsNullable = True
				colvarNumeroRecibo.IsPrimaryKey = False
				colvarNumeroRecibo.IsForeignKey = False
				colvarNumeroRecibo.IsReadOnly = False
				schema.Columns.Add(colvarNumeroRecibo)

				' The only Decimal column; its getter returns 0 for null.
				Dim colvarValorRecibo As New TableSchema.TableColumn(schema)
				colvarValorRecibo.ColumnName = "ValorRecibo"
				colvarValorRecibo.DataType = DbType.Decimal
				colvarValorRecibo.MaxLength = 0
				colvarValorRecibo.AutoIncrement = False
				colvarValorRecibo.IsNullable = True
				colvarValorRecibo.IsPrimaryKey = False
				colvarValorRecibo.IsForeignKey = False
				colvarValorRecibo.IsReadOnly = False
				schema.Columns.Add(colvarValorRecibo)

				' BaseSchema is set before registering with the provider, so the Schema property
				' returns this table from here on.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_Recibo", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Recibo")> _
		Public Property Pk_Recibo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Recibo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Recibo, value)
			End Set
		End Property

		<XmlAttribute("AnoEconomico")> _
		Public Property AnoEconomico() As Integer
			Get
				' A null year reads as 0. AnoEconomicoHasValue separates null from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEconomico)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoEconomico, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML serialization, so only the AnoEconomico attribute is written. A null
		''' year appears there as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoEconomicoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEconomico) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEconomico)
				' Setting False nulls the column. Setting True stores 0 only when the column is
				' null, so a year such as 5 already present stays 5.
				If Not value Then
					SetColumnValue(Columns.AnoEconomico, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoEconomico, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataRecibo")> _
		Public Property DataRecibo() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRecibo)
				If columnValue Is Nothing Then
					' A null receipt date reads as 1 January 1900. A stored 1900-01-01 is
					' therefore indistinguishable through this getter, and DataReciboHasValue is
					' needed to tell them apart.
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataRecibo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataReciboHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRecibo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRecibo)
				If Not value Then
					SetColumnValue(Columns.DataRecibo, Nothing)
				ElseIf columnValue Is Nothing Then
					' Switching the flag on from null writes the same 1900-01-01 sentinel that the
					' getter substitutes.
					SetColumnValue(Columns.DataRecibo, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				' Unlike the numeric properties, string properties have no HasValue companion.
				' Whatever GetColumnValue returns for a null column is passed straight to the
				' caller.
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' Null school key reads as 0. Fk_EscolaHasValue tells whether a key is actually
				' stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Fornecedor")> _
		Public Property Fk_Fornecedor() As Integer
			Get
				' Same null-to-0 handling as Fk_Escola, paired with Fk_FornecedorHasValue.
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
				If Not value Then
					SetColumnValue(Columns.Fk_Fornecedor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Fornecedor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FormaPagamento")> _
		Public Property FormaPagamento() As String
			Get
				' Payment form is free text. No value set is enforced by this property.
				Return GetColumnValue(Of String)(Columns.FormaPagamento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FormaPagamento, value)
			End Set
		End Property

		<XmlAttribute("NIFEntidade")> _
		Public Property NIFEntidade() As String
			Get
				' Stored and returned as a string with no format check or trimming.
				Return GetColumnValue(Of String)(Columns.NIFEntidade)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NIFEntidade, value)
			End Set
		End Property

		<XmlAttribute("NomeBanco")> _
		Public Property NomeBanco() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeBanco)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeBanco, value)
			End Set
		End Property

		<XmlAttribute("NomeEntidade")> _
		Public Property NomeEntidade() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeEntidade)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeEntidade, value)
			End Set
		End Property

		<XmlAttribute("NumeroCheque")> _
		Public Property NumeroCheque() As Integer
			Get
				' A null cheque number reads as 0. NumeroChequeHasValue tells a missing cheque
				' number from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroCheque)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroCheque, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroChequeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroCheque) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroCheque)
				If Not value Then
					SetColumnValue(Columns.NumeroCheque, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroCheque, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NumeroRecibo")> _
		Public Property NumeroRecibo() As Integer
			Get
				' A null receipt number reads as 0, just as the cheque number does.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroRecibo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroRecibo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroReciboHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroRecibo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroRecibo)
				If Not value Then
					SetColumnValue(Columns.NumeroRecibo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroRecibo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ValorRecibo")> _
		Public Property ValorRecibo() As Decimal
			Get
				' A null amount reads as 0. Clearing ValorReciboHasValue stores null rather than
				' 0.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorRecibo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorRecibo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorReciboHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorRecibo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorRecibo)
				If Not value Then
					SetColumnValue(Columns.ValorRecibo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorRecibo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ReciboColumn() As TableSchema.TableColumn
			Get
				' Position 0 is PK_Recibo, the first Add in GetTableSchema. Reading Schema builds
				' the schema if it is still Nothing.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoEconomicoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataReciboColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Position 3 is Descricao. The indexes here follow the Add order, not the order of the
		''' properties above.
		''' </summary>
		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FornecedorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property FormaPagamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NIFEntidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NomeBancoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property NomeEntidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Position 10 matches NumeroCheque, the eleventh column added.
		''' </summary>
		Public Shared ReadOnly Property NumeroChequeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroReciboColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property ValorReciboColumn() As TableSchema.TableColumn
			Get
				' Position 12 is the last of the thirteen columns. An index past the end of the
				' list would fail at run time.
				Return Schema.Columns(12)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Shared column-name strings used by every property getter and setter. Each value must
		''' equal the ColumnName given in GetTableSchema, or the property reads or writes a column
		''' that does not exist.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Recibo As String = "PK_Recibo"
			Public Shared AnoEconomico As String = "AnoEconomico"
			Public Shared DataRecibo As String = "DataRecibo"
			Public Shared Descricao As String = "Descricao"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_Fornecedor As String = "FK_Fornecedor"
			Public Shared FormaPagamento As String = "FormaPagamento"
			''' <summary>
			''' "NIFEntidade" keeps the database spelling exactly. The field and its string happen
			''' to match here, unlike the "FK_" columns.
			''' </summary>
			Public Shared NIFEntidade As String = "NIFEntidade"
			Public Shared NomeBanco As String = "NomeBanco"
			Public Shared NomeEntidade As String = "NomeEntidade"
			Public Shared NumeroCheque As String = "NumeroCheque"
			Public Shared NumeroRecibo As String = "NumeroRecibo"
			Public Shared ValorRecibo As String = "ValorRecibo"
		End Structure
#End Region
	End Class
End Namespace
