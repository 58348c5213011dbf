Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the GuiasVencimentosLOG table.
	''' </summary>
	<Serializable()> _
	Public Partial Class GuiasVencimentosLOG
		Inherits ActiveRecord(Of GuiasVencimentosLOG)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a record that is not yet stored. The schema is built or reused first, then
		''' SetDefaults fills column defaults, and MarkNew flags the object so that saving it
		''' inserts a row rather than updating one. The schema step has to come first because the
		''' default and column-value machinery looks columns up in the shared table schema.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. With True it
		''' calls ForceDefaults instead. With False no defaults are applied at all, so every
		''' nullable column starts out null. The record is marked new in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Thin wrapper so the constructors share one call site for SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key, which in the schema below is the
		''' PK_GuiasVencimentosLOG column. Defaults are applied before the load runs, so values read
		''' from the row come after them.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. Pass a name from the Columns structure, such as
		''' Columns.TipoLog, so that the string matches the database column name exactly, including
		''' its case.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first so that the shared schema exists before any column
		''' value is read or written. It only delegates; the build-once check lives in
		''' GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor used by CreateQuery and by every typed column property. Because of it,
		''' those shared members work even when no instance has ever been constructed.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' BaseSchema is only set at the end of GetTableSchema, so the first access here
				' builds the whole column list.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Builds the table description that all other members of this class depend on: column
		''' names, types, nullability and the key.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' The column list is only built while the schema is not yet initialized, so repeated
			' calls from constructors and from Schema cost almost nothing after the first.
			If Not IsSchemaInitialized Then
				' The provider name here and in the AddSchema call at the end must be the same.
				' The table is created against that provider and also registered with it.
				Dim schema As New TableSchema.Table("GuiasVencimentosLOG", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and the typed column properties further down
				' fetch them by that position. The order runs from 0 for NumeroGuia to 18 for the
				' primary key, so inserting or reordering a column here shifts every index after
				' it.
				Dim colvarNumeroGuia As New TableSchema.TableColumn(schema)
				colvarNumeroGuia.ColumnName = "NumeroGuia"
				' Every column except the key is declared nullable and not auto-incremented. That
				' is why the matching value-type properties read through Nullable values and have
				' HasValue companions.
				colvarNumeroGuia.DataType = DbType.Int32
				' MaxLength is 0 on every column, string ones included, so no length limit is
				' described in this schema.
				colvarNumeroGuia.MaxLength = 0
				colvarNumeroGuia.AutoIncrement = False
				colvarNumeroGuia.IsNullable = True
				colvarNumeroGuia.IsPrimaryKey = False
				colvarNumeroGuia.IsForeignKey = False
				colvarNumeroGuia.IsReadOnly = False
				schema.Columns.Add(colvarNumeroGuia)

				Dim colvarDataPagamento As New TableSchema.TableColumn(schema)
				colvarDataPagamento.ColumnName = "DataPagamento"
				' DataPagamento is declared as a string rather than a date. The property therefore
				' exposes raw text, and no date parsing or formatting happens in this class. The
				' same holds for DataPagamentoInicial.
				colvarDataPagamento.DataType = DbType.String
				colvarDataPagamento.MaxLength = 0
				colvarDataPagamento.AutoIncrement = False
				colvarDataPagamento.IsNullable = True
				colvarDataPagamento.IsPrimaryKey = False
				colvarDataPagamento.IsForeignKey = False
				colvarDataPagamento.IsReadOnly = False
				schema.Columns.Add(colvarDataPagamento)

				Dim colvarTipoLog As New TableSchema.TableColumn(schema)
				colvarTipoLog.ColumnName = "TipoLog"
				colvarTipoLog.DataType = DbType.String
				colvarTipoLog.MaxLength = 0
				colvarTipoLog.AutoIncrement = False
				colvarTipoLog.IsNullable = True
				colvarTipoLog.IsPrimaryKey = False
				colvarTipoLog.IsForeignKey = False
				colvarTipoLog.IsReadOnly = False
				schema.Columns.Add(colvarTipoLog)

				' IsForeignKey is False on every column, including the FK_-prefixed ones. The
				' schema carries no relation metadata, so SubSonic treats these as plain integer
				' columns.
				Dim colvarFk_GuiaVencimento As New TableSchema.TableColumn(schema)
				colvarFk_GuiaVencimento.ColumnName = "FK_GuiaVencimento"
				colvarFk_GuiaVencimento.DataType = DbType.Int32
				colvarFk_GuiaVencimento.MaxLength = 0
				colvarFk_GuiaVencimento.AutoIncrement = False
				colvarFk_GuiaVencimento.IsNullable = True
				colvarFk_GuiaVencimento.IsPrimaryKey = False
				colvarFk_GuiaVencimento.IsForeignKey = False
				colvarFk_GuiaVencimento.IsReadOnly = False
				schema.Columns.Add(colvarFk_GuiaVencimento)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarAnoCivil As New TableSchema.TableColumn(schema)
				colvarAnoCivil.ColumnName = "AnoCivil"
				colvarAnoCivil.DataType = DbType.Int32
				colvarAnoCivil.MaxLength = 0
				colvarAnoCivil.AutoIncrement = False
				colvarAnoCivil.IsNullable = True
				colvarAnoCivil.IsPrimaryKey = False
				colvarAnoCivil.IsForeignKey = False
				colvarAnoCivil.IsReadOnly = False
				schema.Columns.Add(colvarAnoCivil)

				Dim colvarFonteFinanciamento As New TableSchema.TableColumn(schema)
				colvarFonteFinanciamento.ColumnName = "FonteFinanciamento"
				colvarFonteFinanciamento.DataType = DbType.Int32
				colvarFonteFinanciamento.MaxLength = 0
				colvarFonteFinanciamento.AutoIncrement = False
				colvarFonteFinanciamento.IsNullable = True
				colvarFonteFinanciamento.IsPrimaryKey = False
				colvarFonteFinanciamento.IsForeignKey = False
				colvarFonteFinanciamento.IsReadOnly = False
				schema.Columns.Add(colvarFonteFinanciamento)

				Dim colvarFk_Desconto As New TableSchema.TableColumn(schema)
				colvarFk_Desconto.ColumnName = "FK_Desconto"
				colvarFk_Desconto.DataType = DbType.Int32
				colvarFk_Desconto.MaxLength = 0
				colvarFk_Desconto.AutoIncrement = False
				colvarFk_Desconto.IsNullable = True
				colvarFk_Desconto.IsPrimaryKey = False
				colvarFk_Desconto.IsForeignKey = False
				colvarFk_Desconto.IsReadOnly = False
				schema.Columns.Add(colvarFk_Desconto)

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

				' The column name is spelled DataGuiaInical here, in the Columns structure and in
				' the property. All three must stay identical for values to map.
				Dim colvarDataGuiaInical As New TableSchema.TableColumn(schema)
				colvarDataGuiaInical.ColumnName = "DataGuiaInical"
				colvarDataGuiaInical.DataType = DbType.DateTime
				colvarDataGuiaInical.MaxLength = 0
				colvarDataGuiaInical.AutoIncrement = False
				colvarDataGuiaInical.IsNullable = True
				colvarDataGuiaInical.IsPrimaryKey = False
				colvarDataGuiaInical.IsForeignKey = False
				colvarDataGuiaInical.IsReadOnly = False
				schema.Columns.Add(colvarDataGuiaInical)

				Dim colvarNumeroGuiaInicial As New TableSchema.TableColumn(schema)
				colvarNumeroGuiaInicial.ColumnName = "NumeroGuiaInicial"
				colvarNumeroGuiaInicial.DataType = DbType.Int32
				colvarNumeroGuiaInicial.MaxLength = 0
				colvarNumeroGuiaInicial.AutoIncrement = False
				colvarNumeroGuiaInicial.IsNullable = True
				colvarNumeroGuiaInicial.IsPrimaryKey = False
				colvarNumeroGuiaInicial.IsForeignKey = False
				colvarNumeroGuiaInicial.IsReadOnly = False
				schema.Columns.Add(colvarNumeroGuiaInicial)

				' ValorInicial and Valor are declared as Double, so the amounts travel as binary
				' floating point rather than as a decimal type.
				Dim colvarValorInicial As New TableSchema.TableColumn(schema)
				colvarValorInicial.ColumnName = "ValorInicial"
				colvarValorInicial.DataType = DbType.Double
				colvarValorInicial.MaxLength = 0
				colvarValorInicial.AutoIncrement = False
				colvarValorInicial.IsNullable = True
				colvarValorInicial.IsPrimaryKey = False
				colvarValorInicial.IsForeignKey = False
				colvarValorInicial.IsReadOnly = False
				schema.Columns.Add(colvarValorInicial)

				Dim colvarDataPagamentoInicial As New TableSchema.TableColumn(schema)
				colvarDataPagamentoInicial.ColumnName = "DataPagamentoInicial"
				colvarDataPagamentoInicial.DataType = DbType.String
				colvarDataPagamentoInicial.MaxLength = 0
				colvarDataPagamentoInicial.AutoIncrement = False
				colvarDataPagamentoInicial.IsNullable = True
				colvarDataPagamentoInicial.IsPrimaryKey = False
				colvarDataPagamentoInicial.IsForeignKey = False
				colvarDataPagamentoInicial.IsReadOnly = False
				schema.Columns.Add(colvarDataPagamentoInicial)

				Dim colvarDataGuia As New TableSchema.TableColumn(schema)
				colvarDataGuia.ColumnName = "DataGuia"
				colvarDataGuia.DataType = DbType.DateTime
				colvarDataGuia.MaxLength = 0
				colvarDataGuia.AutoIncrement = False
				colvarDataGuia.IsNullable = True
				colvarDataGuia.IsPrimaryKey = False
				colvarDataGuia.IsForeignKey = False
				colvarDataGuia.IsReadOnly = False
				schema.Columns.Add(colvarDataGuia)

				Dim colvarValor As New TableSchema.TableColumn(schema)
				colvarValor.ColumnName = "Valor"
				colvarValor.DataType = DbType.Double
				colvarValor.MaxLength = 0
				colvarValor.AutoIncrement = False
				colvarValor.IsNullable = True
				colvarValor.IsPrimaryKey = False
				colvarValor.IsForeignKey = False
				colvarValor.IsReadOnly = False
				schema.Columns.Add(colvarValor)

				' RegistoManual is the only Boolean column. Its property maps null to False.
				Dim colvarRegistoManual As New TableSchema.TableColumn(schema)
				colvarRegistoManual.ColumnName = "RegistoManual"
				colvarRegistoManual.DataType = DbType.Boolean
				colvarRegistoManual.MaxLength = 0
				colvarRegistoManual.AutoIncrement = False
				colvarRegistoManual.IsNullable = True
				colvarRegistoManual.IsPrimaryKey = False
				colvarRegistoManual.IsForeignKey = False
				colvarRegistoManual.IsReadOnly = False
				schema.Columns.Add(colvarRegistoManual)

				Dim colvarTipoRendimentoIRS As New TableSchema.TableColumn(schema)
				colvarTipoRendimentoIRS.ColumnName = "TipoRendimentoIRS"
				colvarTipoRendimentoIRS.DataType = DbType.String
				colvarTipoRendimentoIRS.MaxLength = 0
				colvarTipoRendimentoIRS.AutoIncrement = False
				colvarTipoRendimentoIRS.IsNullable = True
				colvarTipoRendimentoIRS.IsPrimaryKey = False
				colvarTipoRendimentoIRS.IsForeignKey = False
				colvarTipoRendimentoIRS.IsReadOnly = False
				schema.Columns.Add(colvarTipoRendimentoIRS)

				Dim colvarUtilizador As New TableSchema.TableColumn(schema)
				colvarUtilizador.ColumnName = "Utilizador"
				colvarUtilizador.DataType = DbType.String
				colvarUtilizador.MaxLength = 0
				colvarUtilizador.AutoIncrement = False
				colvarUtilizador.IsNullable = True
				colvarUtilizador.IsPrimaryKey = False
				colvarUtilizador.IsForeignKey = False
				colvarUtilizador.IsReadOnly = False
				schema.Columns.Add(colvarUtilizador)

				' The key is the only column that is auto-incremented and not nullable. The
				' database assigns it on insert, and it is the column LoadByKey matches.
				Dim colvarPk_GuiasVencimentosLOG As New TableSchema.TableColumn(schema)
				colvarPk_GuiasVencimentosLOG.ColumnName = "PK_GuiasVencimentosLOG"
				colvarPk_GuiasVencimentosLOG.DataType = DbType.Int32
				colvarPk_GuiasVencimentosLOG.MaxLength = 0
				colvarPk_GuiasVencimentosLOG.AutoIncrement = True
				colvarPk_GuiasVencimentosLOG.IsNullable = False
				colvarPk_GuiasVencimentosLOG.IsPrimaryKey = True
				colvarPk_GuiasVencimentosLOG.IsForeignKey = False
				colvarPk_GuiasVencimentosLOG.IsReadOnly = False
				schema.Columns.Add(colvarPk_GuiasVencimentosLOG)

				' Storing the schema in BaseSchema makes the Schema accessor return this object
				' from now on instead of rebuilding.
				BaseSchema = schema
				' Registers the same schema with the provider under the table name, so
				' provider-level lookups for this table see these column definitions.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("GuiasVencimentosLOG", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema rather than BaseSchema, so a query can be built before any instance
		''' exists. The returned Query targets this table on the schema's provider.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Reads the column as a nullable integer and maps a missing value to 0. A caller therefore
		''' cannot tell an absent guide number from a stored 0 without checking NumeroGuiaHasValue.
		''' The setter always writes a concrete integer, so null cannot be written through it.
		''' </summary>
		<XmlAttribute("NumeroGuia")> _
		Public Property NumeroGuia() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroGuia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroGuia, value)
			End Set
		End Property

		''' <summary>
		''' The getter reports whether the column holds a value. Setting False clears it to null.
		''' Setting True writes 0 only when the column is currently null, so an existing value such
		''' as 15 is kept unchanged. XmlIgnore keeps this flag out of XML output, where only the
		''' value property appears.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroGuiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroGuia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroGuia)
				' The False branch runs regardless of the current value.
				If Not value Then
					SetColumnValue(Columns.NumeroGuia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroGuia, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns have no HasValue companion. The value goes in and out as is, with no
		''' default substituted for null.
		''' </summary>
		<XmlAttribute("DataPagamento")> _
		Public Property DataPagamento() As String
			Get
				Return GetColumnValue(Of String)(Columns.DataPagamento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DataPagamento, value)
			End Set
		End Property

		''' <summary>
		''' Free-text log kind. Nothing in this class restricts which strings are accepted.
		''' </summary>
		<XmlAttribute("TipoLog")> _
		Public Property TipoLog() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoLog)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoLog, value)
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 mapping as NumeroGuia. A 0 here cannot be told apart from a missing link
		''' without Fk_GuiaVencimentoHasValue.
		''' </summary>
		<XmlAttribute("Fk_GuiaVencimento")> _
		Public Property Fk_GuiaVencimento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GuiaVencimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_GuiaVencimento, value)
			End Set
		End Property

		''' <summary>
		''' Same clear-or-initialise rules as NumeroGuiaHasValue: False clears to null, and True
		''' writes 0 only when the column is currently null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_GuiaVencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GuiaVencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GuiaVencimento)
				If Not value Then
					SetColumnValue(Columns.Fk_GuiaVencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_GuiaVencimento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null school link reads as 0. Use Fk_EscolaHasValue to tell the cases apart.
		''' </summary>
		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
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

		''' <summary>
		''' A missing year reads as 0. AnoCivilHasValue distinguishes it from a stored value.
		''' </summary>
		<XmlAttribute("AnoCivil")> _
		Public Property AnoCivil() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoCivil, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoCivilHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If Not value Then
					SetColumnValue(Columns.AnoCivil, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoCivil, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, as with the other integer columns.
		''' </summary>
		<XmlAttribute("FonteFinanciamento")> _
		Public Property FonteFinanciamento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FonteFinanciamento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FonteFinanciamento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FonteFinanciamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FonteFinanciamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FonteFinanciamento)
				If Not value Then
					SetColumnValue(Columns.FonteFinanciamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FonteFinanciamento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. Check Fk_DescontoHasValue before treating 0 as a real link.
		''' </summary>
		<XmlAttribute("Fk_Desconto")> _
		Public Property Fk_Desconto() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Desconto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Desconto, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DescontoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Desconto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Desconto)
				If Not value Then
					SetColumnValue(Columns.Fk_Desconto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Desconto, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Text column passed through unchanged in both directions.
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

		''' <summary>
		''' A null date reads as 1 January 1900, not DateTime.MinValue. Code comparing against that
		''' date cannot tell it from a stored 1900-01-01, so DataGuiaInicalHasValue is the reliable
		''' test.
		''' </summary>
		<XmlAttribute("DataGuiaInical")> _
		Public Property DataGuiaInical() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGuiaInical)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataGuiaInical, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column writes 1 January 1900, the same placeholder the getter
		''' returns for null. Setting it on a column that already holds a date leaves that date
		''' alone.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataGuiaInicalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGuiaInical) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGuiaInical)
				If Not value Then
					SetColumnValue(Columns.DataGuiaInical, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataGuiaInical, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, following the same pattern as NumeroGuia.
		''' </summary>
		<XmlAttribute("NumeroGuiaInicial")> _
		Public Property NumeroGuiaInicial() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroGuiaInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroGuiaInicial, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroGuiaInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroGuiaInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroGuiaInicial)
				If Not value Then
					SetColumnValue(Columns.NumeroGuiaInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroGuiaInicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0.0. Because the type is Double, values such as 0.1 are not stored
		''' exactly, and sums over many rows can differ from decimal arithmetic by tiny fractions.
		''' </summary>
		<XmlAttribute("ValorInicial")> _
		Public Property ValorInicial() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorInicial, value)
			End Set
		End Property

		''' <summary>
		''' True writes 0.0 only when the column is null. False clears it.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorInicial)
				If Not value Then
					SetColumnValue(Columns.ValorInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorInicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Kept as text, like DataPagamento, with no conversion.
		''' </summary>
		<XmlAttribute("DataPagamentoInicial")> _
		Public Property DataPagamentoInicial() As String
			Get
				Return GetColumnValue(Of String)(Columns.DataPagamentoInicial)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DataPagamentoInicial, value)
			End Set
		End Property

		''' <summary>
		''' Same 1 January 1900 placeholder for null as DataGuiaInical.
		''' </summary>
		<XmlAttribute("DataGuia")> _
		Public Property DataGuia() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGuia)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataGuia, value)
			End Set
		End Property

		''' <summary>
		''' True on a null column writes the 1900 placeholder date. False clears the column.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataGuiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGuia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGuia)
				If Not value Then
					SetColumnValue(Columns.DataGuia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataGuia, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0.0. Use ValorHasValue to distinguish a missing amount from a zero amount.
		''' </summary>
		<XmlAttribute("Valor")> _
		Public Property Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor)
				If Not value Then
					SetColumnValue(Columns.Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null flag reads as False, the same as a stored False.
		''' </summary>
		<XmlAttribute("RegistoManual")> _
		Public Property RegistoManual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RegistoManual, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null flag writes False, not True. It only makes the column non-null,
		''' so set RegistoManual itself to record a manual entry.
		''' </summary>
		<XmlIgnore()> _
		Public Property RegistoManualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If Not value Then
					SetColumnValue(Columns.RegistoManual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RegistoManual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Text column with no default for null.
		''' </summary>
		<XmlAttribute("TipoRendimentoIRS")> _
		Public Property TipoRendimentoIRS() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoRendimentoIRS)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoRendimentoIRS, value)
			End Set
		End Property

		''' <summary>
		''' Text column holding whatever string the caller sets. Nothing here fills it
		''' automatically.
		''' </summary>
		<XmlAttribute("Utilizador")> _
		Public Property Utilizador() As String
			Get
				Return GetColumnValue(Of String)(Columns.Utilizador)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Utilizador, value)
			End Set
		End Property

		''' <summary>
		''' The key is read as a plain Integer rather than a Nullable one. It has no HasValue
		''' companion because the schema declares it non-nullable.
		''' </summary>
		<XmlAttribute("Pk_GuiasVencimentosLOG")> _
		Public Property Pk_GuiasVencimentosLOG() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_GuiasVencimentosLOG)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_GuiasVencimentosLOG, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Fetches by position, so index 0 must remain the first column added in GetTableSchema.
		''' Going through Schema also triggers the lazy build if needed.
		''' </summary>
		Public Shared ReadOnly Property NumeroGuiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataPagamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property TipoLogColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 corresponds to FK_GuiaVencimento, the fourth column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_GuiaVencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property AnoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property FonteFinanciamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 is DataGuiaInical, the tenth column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property DataGuiaInicalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroGuiaInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property ValorInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property DataPagamentoInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13 is DataGuia, which comes after DataPagamentoInicial in the build order.
		''' </summary>
		Public Shared ReadOnly Property DataGuiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property RegistoManualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property TipoRendimentoIRSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property UtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		''' <summary>
		''' Index 18 is the nineteenth and last column added, the primary key.
		''' </summary>
		Public Shared ReadOnly Property Pk_GuiasVencimentosLOGColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the exact database column names used with GetColumnValue, SetColumnValue and
		''' LoadByParam. Some differ in case from the property names: Fk_GuiaVencimento maps to
		''' FK_GuiaVencimento, and the key maps to PK_GuiasVencimentosLOG.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared NumeroGuia As String = "NumeroGuia"
			Public Shared DataPagamento As String = "DataPagamento"
			Public Shared TipoLog As String = "TipoLog"
			''' <summary>
			''' The upper-case FK_ prefix matches the column name in the schema, while the field
			''' keeps the Fk_ spelling of the property.
			''' </summary>
			Public Shared Fk_GuiaVencimento As String = "FK_GuiaVencimento"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared AnoCivil As String = "AnoCivil"
			Public Shared FonteFinanciamento As String = "FonteFinanciamento"
			Public Shared Fk_Desconto As String = "FK_Desconto"
			Public Shared Descricao As String = "Descricao"
			Public Shared DataGuiaInical As String = "DataGuiaInical"
			Public Shared NumeroGuiaInicial As String = "NumeroGuiaInicial"
			Public Shared ValorInicial As String = "ValorInicial"
			Public Shared DataPagamentoInicial As String = "DataPagamentoInicial"
			Public Shared DataGuia As String = "DataGuia"
			Public Shared Valor As String = "Valor"
			Public Shared RegistoManual As String = "RegistoManual"
			Public Shared TipoRendimentoIRS As String = "TipoRendimentoIRS"
			Public Shared Utilizador As String = "Utilizador"
			''' <summary>
			''' Matches the key column declared last in GetTableSchema.
			''' </summary>
			Public Shared Pk_GuiasVencimentosLOG As String = "PK_GuiasVencimentosLOG"
		End Structure
#End Region
	End Class
End Namespace
