Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_ProdutoSaida table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProdutoSaida
		Inherits ActiveRecord(Of ProdutoSaida)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds an empty row for insertion. The schema is prepared first so SetDefaults has
		''' column definitions to work from. MarkNew then flags the object as new, so a later save
		''' inserts a row rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. Passing True
		''' applies ForceDefaults instead. Passing False leaves the columns with neither kind of
		''' default before MarkNew flags the object as new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared step for the parameterless, key and column constructors. It always runs right
		''' after SetSQLProps, so the schema exists before defaults are applied.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value. MarkNew is not called here, so the
		''' object is not flagged for insertion the way the parameterless constructor's object is.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column against a value. columnName should be one of the Columns
		''' field values, which carry the database spelling such as "FK_Armazem" rather than the
		''' property spelling.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property go through here. This guarantees the table
		''' description exists before any defaults, loads or column lookups use it.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use when BaseSchema is still Nothing. Because of this, shared
		''' members such as CreateQuery and the typed column accessors work even before any instance
		''' has been constructed.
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
			' The IsSchemaInitialized guard limits the build to one pass. Later calls from
			' constructors skip it and reuse the shared definition.
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named "SubSonicProviderSase". The
				' registration at the end of this method uses the same provider name, so the two
				' must change together.
				Dim schema As New TableSchema.Table("S_ProdutoSaida", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and the typed column accessors further down
				' read them back by position. The order of the Add calls therefore defines indexes
				' 0 through 11.
				Dim colvarPk_ProdutoSaida As New TableSchema.TableColumn(schema)
				colvarPk_ProdutoSaida.ColumnName = "PK_ProdutoSaida"
				colvarPk_ProdutoSaida.DataType = DbType.Int32
				colvarPk_ProdutoSaida.MaxLength = 0
				' Auto-increment and not nullable, so the database supplies the key on insert.
				' This is why the Pk_ProdutoSaida getter reads a plain Integer rather than a
				' nullable one.
				colvarPk_ProdutoSaida.AutoIncrement = True
				colvarPk_ProdutoSaida.IsNullable = False
				colvarPk_ProdutoSaida.IsPrimaryKey = True
				colvarPk_ProdutoSaida.IsForeignKey = False
				colvarPk_ProdutoSaida.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProdutoSaida)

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

				Dim colvarDataSaida As New TableSchema.TableColumn(schema)
				colvarDataSaida.ColumnName = "DataSaida"
				colvarDataSaida.DataType = DbType.DateTime
				colvarDataSaida.MaxLength = 0
				colvarDataSaida.AutoIncrement = False
				colvarDataSaida.IsNullable = True
				colvarDataSaida.IsPrimaryKey = False
				colvarDataSaida.IsForeignKey = False
				colvarDataSaida.IsReadOnly = False
				schema.Columns.Add(colvarDataSaida)

				' Each foreign key column records only the name of the referenced table through
				' ForeignKeyTableName. No other relation data is set here.
				Dim colvarFk_Armazem As New TableSchema.TableColumn(schema)
				colvarFk_Armazem.ColumnName = "FK_Armazem"
				colvarFk_Armazem.DataType = DbType.Int32
				colvarFk_Armazem.MaxLength = 0
				colvarFk_Armazem.AutoIncrement = False
				colvarFk_Armazem.IsNullable = True
				colvarFk_Armazem.IsPrimaryKey = False
				colvarFk_Armazem.IsForeignKey = True
				colvarFk_Armazem.IsReadOnly = False
				colvarFk_Armazem.ForeignKeyTableName = "S_Armazem"
				schema.Columns.Add(colvarFk_Armazem)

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

				Dim colvarFk_MovimentoProgramaExterno As New TableSchema.TableColumn(schema)
				colvarFk_MovimentoProgramaExterno.ColumnName = "FK_MovimentoProgramaExterno"
				colvarFk_MovimentoProgramaExterno.DataType = DbType.Int32
				colvarFk_MovimentoProgramaExterno.MaxLength = 0
				colvarFk_MovimentoProgramaExterno.AutoIncrement = False
				colvarFk_MovimentoProgramaExterno.IsNullable = True
				colvarFk_MovimentoProgramaExterno.IsPrimaryKey = False
				colvarFk_MovimentoProgramaExterno.IsForeignKey = True
				colvarFk_MovimentoProgramaExterno.IsReadOnly = False
				colvarFk_MovimentoProgramaExterno.ForeignKeyTableName = "S_MovimentoProgramaExterno"
				schema.Columns.Add(colvarFk_MovimentoProgramaExterno)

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

				Dim colvarFk_TipoSaida As New TableSchema.TableColumn(schema)
				colvarFk_TipoSaida.ColumnName = "FK_TipoSaida"
				colvarFk_TipoSaida.DataType = DbType.Int32
				colvarFk_TipoSaida.MaxLength = 0
				colvarFk_TipoSaida.AutoIncrement = False
				colvarFk_TipoSaida.IsNullable = True
				colvarFk_TipoSaida.IsPrimaryKey = False
				colvarFk_TipoSaida.IsForeignKey = True
				colvarFk_TipoSaida.IsReadOnly = False
				colvarFk_TipoSaida.ForeignKeyTableName = "S_TipoSaida"
				schema.Columns.Add(colvarFk_TipoSaida)

				' Quantity, stock and total are nullable Decimal columns. Their properties report
				' 0 when the stored value is null.
				Dim colvarQuantidadeSaida As New TableSchema.TableColumn(schema)
				colvarQuantidadeSaida.ColumnName = "QuantidadeSaida"
				colvarQuantidadeSaida.DataType = DbType.Decimal
				colvarQuantidadeSaida.MaxLength = 0
				colvarQuantidadeSaida.AutoIncrement = False
				colvarQuantidadeSaida.IsNullable = True
				colvarQuantidadeSaida.IsPrimaryKey = False
				colvarQuantidadeSaida.IsForeignKey = False
				colvarQuantidadeSaida.IsReadOnly = False
				schema.Columns.Add(colvarQuantidadeSaida)

				Dim colvarSaidaManual As New TableSchema.TableColumn(schema)
				colvarSaidaManual.ColumnName = "SaidaManual"
				colvarSaidaManual.DataType = DbType.Boolean
				colvarSaidaManual.MaxLength = 0
				colvarSaidaManual.AutoIncrement = False
				colvarSaidaManual.IsNullable = True
				colvarSaidaManual.IsPrimaryKey = False
				colvarSaidaManual.IsForeignKey = False
				colvarSaidaManual.IsReadOnly = False
				schema.Columns.Add(colvarSaidaManual)

				Dim colvarStockAtual As New TableSchema.TableColumn(schema)
				colvarStockAtual.ColumnName = "StockAtual"
				colvarStockAtual.DataType = DbType.Decimal
				colvarStockAtual.MaxLength = 0
				colvarStockAtual.AutoIncrement = False
				colvarStockAtual.IsNullable = True
				colvarStockAtual.IsPrimaryKey = False
				colvarStockAtual.IsForeignKey = False
				colvarStockAtual.IsReadOnly = False
				schema.Columns.Add(colvarStockAtual)

				Dim colvarValorTotalSaida As New TableSchema.TableColumn(schema)
				colvarValorTotalSaida.ColumnName = "ValorTotalSaida"
				colvarValorTotalSaida.DataType = DbType.Decimal
				colvarValorTotalSaida.MaxLength = 0
				colvarValorTotalSaida.AutoIncrement = False
				colvarValorTotalSaida.IsNullable = True
				colvarValorTotalSaida.IsPrimaryKey = False
				colvarValorTotalSaida.IsForeignKey = False
				colvarValorTotalSaida.IsReadOnly = False
				schema.Columns.Add(colvarValorTotalSaida)

				' BaseSchema is assigned before registration, so the Schema property sees a
				' non-Nothing value from here on. AddSchema then makes the table known to the
				' provider under its table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_ProdutoSaida", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query bound to this table on each call. Reading Schema builds the schema
		''' first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ProdutoSaida")> _
		Public Property Pk_ProdutoSaida() As Integer
			Get
				' Read as a non-nullable Integer, because the column is a non-null identity key.
				Return GetColumnValue(Of Integer)(Columns.Pk_ProdutoSaida)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProdutoSaida, value)
			End Set
		End Property

		<XmlAttribute("AnoEconomico")> _
		Public Property AnoEconomico() As Integer
			Get
				' A null AnoEconomico is returned as 0, so this getter cannot tell null from a
				' stored 0. Use AnoEconomicoHasValue to tell them apart.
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
		''' XmlIgnore keeps this flag out of XML output. Only the value attribute above is
		''' serialized, so a null column is written with its substitute value, 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoEconomicoHasValue() As Boolean
			Get
				' True whenever the column holds any non-null value; a stored 0 still gives True.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEconomico) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEconomico)
				' Setting False writes null. Setting True writes 0 only when the column is
				' currently null, so a value already present is never overwritten.
				If Not value Then
					SetColumnValue(Columns.AnoEconomico, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoEconomico, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataSaida")> _
		Public Property DataSaida() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSaida)
				If columnValue Is Nothing Then
					' A null date is returned as 1 January 1900. DataSaidaHasValue writes the same
					' date when switched on, so a real stored 1900-01-01 reads the same as null
					' here.
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataSaida, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataSaidaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSaida) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSaida)
				If Not value Then
					SetColumnValue(Columns.DataSaida, Nothing)
				ElseIf columnValue Is Nothing Then
					' Switching the flag on from null stores the 1900-01-01 sentinel, not the
					' current date.
					SetColumnValue(Columns.DataSaida, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Armazem")> _
		Public Property Fk_Armazem() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Armazem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Armazem, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ArmazemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Armazem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Worked case: if Fk_Armazem holds 5, setting the flag True keeps 5. If the column
				' is null, setting True stores 0, and the getter then returns 0 with the flag
				' True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Armazem)
				If Not value Then
					SetColumnValue(Columns.Fk_Armazem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Armazem, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Fornecedor")> _
		Public Property Fk_Fornecedor() As Integer
			Get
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

		<XmlAttribute("Fk_MovimentoProgramaExterno")> _
		Public Property Fk_MovimentoProgramaExterno() As Integer
			Get
				' Same null-to-0 substitution as the other foreign key getters. A returned 0 does
				' not prove that a referenced row exists.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MovimentoProgramaExterno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MovimentoProgramaExterno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MovimentoProgramaExternoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MovimentoProgramaExterno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MovimentoProgramaExterno)
				If Not value Then
					SetColumnValue(Columns.Fk_MovimentoProgramaExterno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MovimentoProgramaExterno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProdutoConfiguracao")> _
		Public Property Fk_ProdutoConfiguracao() As Integer
			Get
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

		<XmlIgnore()> _
		Public Property Fk_ProdutoConfiguracaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProdutoConfiguracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProdutoConfiguracao)
				If Not value Then
					SetColumnValue(Columns.Fk_ProdutoConfiguracao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProdutoConfiguracao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoSaida")> _
		Public Property Fk_TipoSaida() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoSaida)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoSaida, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoSaidaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoSaida) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoSaida)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoSaida, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoSaida, 0)
				End If
			End Set
		End Property

		<XmlAttribute("QuantidadeSaida")> _
		Public Property QuantidadeSaida() As Decimal
			Get
				' Null quantity reads as 0. QuantidadeSaidaHasValue separates a missing quantity
				' from a recorded zero.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeSaida)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.QuantidadeSaida, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property QuantidadeSaidaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeSaida) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeSaida)
				If Not value Then
					SetColumnValue(Columns.QuantidadeSaida, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.QuantidadeSaida, 0)
				End If
			End Set
		End Property

		<XmlAttribute("SaidaManual")> _
		Public Property SaidaManual() As Boolean
			Get
				' A null SaidaManual reads as False, the same as a stored False.
				' SaidaManualHasValue separates the two cases.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SaidaManual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SaidaManual, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SaidaManualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SaidaManual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SaidaManual)
				If Not value Then
					SetColumnValue(Columns.SaidaManual, Nothing)
				ElseIf columnValue Is Nothing Then
					' When switched on from null, the flag column is stored as False.
					SetColumnValue(Columns.SaidaManual, False)
				End If
			End Set
		End Property

		<XmlAttribute("StockAtual")> _
		Public Property StockAtual() As Decimal
			Get
				' Null stock reads as 0, with the same HasValue pairing as the other decimal
				' columns.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.StockAtual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.StockAtual, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property StockAtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.StockAtual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.StockAtual)
				If Not value Then
					SetColumnValue(Columns.StockAtual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.StockAtual, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ValorTotalSaida")> _
		Public Property ValorTotalSaida() As Decimal
			Get
				' Null total reads as 0. Clearing ValorTotalSaidaHasValue writes null back to the
				' column.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalSaida)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorTotalSaida, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorTotalSaidaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalSaida) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalSaida)
				If Not value Then
					SetColumnValue(Columns.ValorTotalSaida, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorTotalSaida, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the first column added in GetTableSchema. Reading Schema here builds the
		''' schema on demand.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProdutoSaidaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoEconomicoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataSaidaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ArmazemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FornecedorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MovimentoProgramaExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProdutoConfiguracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoSaidaColumn() As TableSchema.TableColumn
			Get
				' Index 7 matches FK_TipoSaida, the eighth Add call. Inserting a column earlier in
				' GetTableSchema would shift this index and the ones after it, and these accessors
				' would then return the wrong column.
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property QuantidadeSaidaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property SaidaManualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property StockAtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property ValorTotalSaidaColumn() As TableSchema.TableColumn
			Get
				' Index 11 is the last of the twelve columns added.
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names as shared strings. Every property passes these to
		''' GetColumnValue and SetColumnValue, so each must match the ColumnName set in
		''' GetTableSchema exactly.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ProdutoSaida As String = "PK_ProdutoSaida"
			Public Shared AnoEconomico As String = "AnoEconomico"
			Public Shared DataSaida As String = "DataSaida"
			''' <summary>
			''' The database spells the prefix "FK_" in capitals, which differs from the field name
			''' "Fk_Armazem". The string value, not the field name, is what reaches the record.
			''' </summary>
			Public Shared Fk_Armazem As String = "FK_Armazem"
			Public Shared Fk_Fornecedor As String = "FK_Fornecedor"
			Public Shared Fk_MovimentoProgramaExterno As String = "FK_MovimentoProgramaExterno"
			Public Shared Fk_ProdutoConfiguracao As String = "FK_ProdutoConfiguracao"
			Public Shared Fk_TipoSaida As String = "FK_TipoSaida"
			Public Shared QuantidadeSaida As String = "QuantidadeSaida"
			Public Shared SaidaManual As String = "SaidaManual"
			Public Shared StockAtual As String = "StockAtual"
			Public Shared ValorTotalSaida As String = "ValorTotalSaida"
		End Structure
#End Region
	End Class
End Namespace
