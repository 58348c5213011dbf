Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Encargo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Encargo
		Inherits ActiveRecord(Of Encargo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a record bound for M_Encargo. The shared 38-column definition is built or
		''' reused, defaults are applied, and MarkNew flags the instance as not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False no default step runs. With True ForceDefaults runs in place of SetDefaults,
		''' which only the other three constructors reach, through InitSetDefaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the three constructors that apply defaults a single call to make. Changing how
		''' defaults are applied means changing only this method.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' SetSQLProps runs first so the M_Encargo definition is registered before LoadByKey looks
		''' up the row whose PK_Encargo equals keyID. The instance is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. Pass a Columns string such as Columns.NumeroFatura; a name that
		''' differs from the registered ColumnName, for example in the case of a PK_ or FK_ prefix,
		''' does not match the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every path that needs the table definition calls this. GetTableSchema does the real work
		''' only the first time and returns immediately once the schema is initialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Returns the single cached definition and builds it if BaseSchema is still Nothing.
		''' CreateQuery and all 38 typed column properties go through here.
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
		''' Builds the M_Encargo definition under the dbo schema from 38 columns, with PK_Encargo at
		''' index 0 and ValorTotalSemIvaInicial at index 37, then caches it and registers it with
		''' the provider.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_Encargo", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Index 0. PK_Encargo is the only primary key, the only AutoIncrement column and
				' the only non-nullable column; every column added after it accepts NULL.
				Dim colvarPk_Encargo As New TableSchema.TableColumn(schema)
				colvarPk_Encargo.ColumnName = "PK_Encargo"
				colvarPk_Encargo.DataType = DbType.Int32
				colvarPk_Encargo.MaxLength = 0
				colvarPk_Encargo.AutoIncrement = True
				colvarPk_Encargo.IsNullable = False
				colvarPk_Encargo.IsPrimaryKey = True
				colvarPk_Encargo.IsForeignKey = False
				colvarPk_Encargo.IsReadOnly = False
				schema.Columns.Add(colvarPk_Encargo)

				' Index 1, a nullable Int32. Its property reads NULL as 0.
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

				' Indices 2 to 5 are strings. MaxLength is set to 0 here, as it is for every
				' column in this table whatever its type.
				Dim colvarAtividade As New TableSchema.TableColumn(schema)
				colvarAtividade.ColumnName = "Atividade"
				colvarAtividade.DataType = DbType.String
				colvarAtividade.MaxLength = 0
				colvarAtividade.AutoIncrement = False
				colvarAtividade.IsNullable = True
				colvarAtividade.IsPrimaryKey = False
				colvarAtividade.IsForeignKey = False
				colvarAtividade.IsReadOnly = False
				schema.Columns.Add(colvarAtividade)

				Dim colvarClEconomica As New TableSchema.TableColumn(schema)
				colvarClEconomica.ColumnName = "ClEconomica"
				colvarClEconomica.DataType = DbType.String
				colvarClEconomica.MaxLength = 0
				colvarClEconomica.AutoIncrement = False
				colvarClEconomica.IsNullable = True
				colvarClEconomica.IsPrimaryKey = False
				colvarClEconomica.IsForeignKey = False
				colvarClEconomica.IsReadOnly = False
				schema.Columns.Add(colvarClEconomica)

				' Index 4. CodigoRDF is a string, while NumeroRDF at index 28 and DataRDF at index
				' 10 are Int32 and DateTime.
				Dim colvarCodigoRDF As New TableSchema.TableColumn(schema)
				colvarCodigoRDF.ColumnName = "CodigoRDF"
				colvarCodigoRDF.DataType = DbType.String
				colvarCodigoRDF.MaxLength = 0
				colvarCodigoRDF.AutoIncrement = False
				colvarCodigoRDF.IsNullable = True
				colvarCodigoRDF.IsPrimaryKey = False
				colvarCodigoRDF.IsForeignKey = False
				colvarCodigoRDF.IsReadOnly = False
				schema.Columns.Add(colvarCodigoRDF)

				Dim colvarCodigoRequisicao As New TableSchema.TableColumn(schema)
				colvarCodigoRequisicao.ColumnName = "CodigoRequisicao"
				colvarCodigoRequisicao.DataType = DbType.String
				colvarCodigoRequisicao.MaxLength = 0
				colvarCodigoRequisicao.AutoIncrement = False
				colvarCodigoRequisicao.IsNullable = True
				colvarCodigoRequisicao.IsPrimaryKey = False
				colvarCodigoRequisicao.IsForeignKey = False
				colvarCodigoRequisicao.IsReadOnly = False
				schema.Columns.Add(colvarCodigoRequisicao)

				' Indices 6 to 11 are the six DateTime columns. Each of their properties maps NULL
				' to 1 January 1900.
				Dim colvarDataAutorizacaoPagam As New TableSchema.TableColumn(schema)
				colvarDataAutorizacaoPagam.ColumnName = "DataAutorizacaoPagam"
				colvarDataAutorizacaoPagam.DataType = DbType.DateTime
				colvarDataAutorizacaoPagam.MaxLength = 0
				colvarDataAutorizacaoPagam.AutoIncrement = False
				colvarDataAutorizacaoPagam.IsNullable = True
				colvarDataAutorizacaoPagam.IsPrimaryKey = False
				colvarDataAutorizacaoPagam.IsForeignKey = False
				colvarDataAutorizacaoPagam.IsReadOnly = False
				schema.Columns.Add(colvarDataAutorizacaoPagam)

				Dim colvarDataDeCompromisso As New TableSchema.TableColumn(schema)
				colvarDataDeCompromisso.ColumnName = "DataDeCompromisso"
				colvarDataDeCompromisso.DataType = DbType.DateTime
				colvarDataDeCompromisso.MaxLength = 0
				colvarDataDeCompromisso.AutoIncrement = False
				colvarDataDeCompromisso.IsNullable = True
				colvarDataDeCompromisso.IsPrimaryKey = False
				colvarDataDeCompromisso.IsForeignKey = False
				colvarDataDeCompromisso.IsReadOnly = False
				schema.Columns.Add(colvarDataDeCompromisso)

				Dim colvarDataFatura As New TableSchema.TableColumn(schema)
				colvarDataFatura.ColumnName = "DataFatura"
				colvarDataFatura.DataType = DbType.DateTime
				colvarDataFatura.MaxLength = 0
				colvarDataFatura.AutoIncrement = False
				colvarDataFatura.IsNullable = True
				colvarDataFatura.IsPrimaryKey = False
				colvarDataFatura.IsForeignKey = False
				colvarDataFatura.IsReadOnly = False
				schema.Columns.Add(colvarDataFatura)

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

				Dim colvarDataRDF As New TableSchema.TableColumn(schema)
				colvarDataRDF.ColumnName = "DataRDF"
				colvarDataRDF.DataType = DbType.DateTime
				colvarDataRDF.MaxLength = 0
				colvarDataRDF.AutoIncrement = False
				colvarDataRDF.IsNullable = True
				colvarDataRDF.IsPrimaryKey = False
				colvarDataRDF.IsForeignKey = False
				colvarDataRDF.IsReadOnly = False
				schema.Columns.Add(colvarDataRDF)

				Dim colvarDataRequisicao As New TableSchema.TableColumn(schema)
				colvarDataRequisicao.ColumnName = "DataRequisicao"
				colvarDataRequisicao.DataType = DbType.DateTime
				colvarDataRequisicao.MaxLength = 0
				colvarDataRequisicao.AutoIncrement = False
				colvarDataRequisicao.IsNullable = True
				colvarDataRequisicao.IsPrimaryKey = False
				colvarDataRequisicao.IsForeignKey = False
				colvarDataRequisicao.IsReadOnly = False
				schema.Columns.Add(colvarDataRequisicao)

				' Index 12, a string. It is the last column before the single Boolean.
				Dim colvarDescrClEconomica As New TableSchema.TableColumn(schema)
				colvarDescrClEconomica.ColumnName = "DescrClEconomica"
				colvarDescrClEconomica.DataType = DbType.String
				colvarDescrClEconomica.MaxLength = 0
				colvarDescrClEconomica.AutoIncrement = False
				colvarDescrClEconomica.IsNullable = True
				colvarDescrClEconomica.IsPrimaryKey = False
				colvarDescrClEconomica.IsForeignKey = False
				colvarDescrClEconomica.IsReadOnly = False
				schema.Columns.Add(colvarDescrClEconomica)

				' Index 13 is the only Boolean column in this table. Its property reads NULL as
				' False.
				Dim colvarExtraOrcamental As New TableSchema.TableColumn(schema)
				colvarExtraOrcamental.ColumnName = "ExtraOrcamental"
				colvarExtraOrcamental.DataType = DbType.Boolean
				colvarExtraOrcamental.MaxLength = 0
				colvarExtraOrcamental.AutoIncrement = False
				colvarExtraOrcamental.IsNullable = True
				colvarExtraOrcamental.IsPrimaryKey = False
				colvarExtraOrcamental.IsForeignKey = False
				colvarExtraOrcamental.IsReadOnly = False
				schema.Columns.Add(colvarExtraOrcamental)

				' Index 14, a string column named Ff. The property and the Columns entry use the
				' same spelling.
				Dim colvarFf As New TableSchema.TableColumn(schema)
				colvarFf.ColumnName = "Ff"
				colvarFf.DataType = DbType.String
				colvarFf.MaxLength = 0
				colvarFf.AutoIncrement = False
				colvarFf.IsNullable = True
				colvarFf.IsPrimaryKey = False
				colvarFf.IsForeignKey = False
				colvarFf.IsReadOnly = False
				schema.Columns.Add(colvarFf)

				' Indices 15 to 24 are the ten foreign keys. Each names its related table through
				' ForeignKeyTableName and stays nullable, so each has a HasValue companion.
				Dim colvarFk_ClEconomica As New TableSchema.TableColumn(schema)
				colvarFk_ClEconomica.ColumnName = "FK_ClEconomica"
				colvarFk_ClEconomica.DataType = DbType.Int32
				colvarFk_ClEconomica.MaxLength = 0
				colvarFk_ClEconomica.AutoIncrement = False
				colvarFk_ClEconomica.IsNullable = True
				colvarFk_ClEconomica.IsPrimaryKey = False
				colvarFk_ClEconomica.IsForeignKey = True
				colvarFk_ClEconomica.IsReadOnly = False
				colvarFk_ClEconomica.ForeignKeyTableName = "S_ClEconomica"
				schema.Columns.Add(colvarFk_ClEconomica)

				' Index 16. Its ForeignKeyTableName is S_EncargoEstornado, a different table from
				' M_Encargo.
				Dim colvarFk_EncargoEstornado As New TableSchema.TableColumn(schema)
				colvarFk_EncargoEstornado.ColumnName = "FK_EncargoEstornado"
				colvarFk_EncargoEstornado.DataType = DbType.Int32
				colvarFk_EncargoEstornado.MaxLength = 0
				colvarFk_EncargoEstornado.AutoIncrement = False
				colvarFk_EncargoEstornado.IsNullable = True
				colvarFk_EncargoEstornado.IsPrimaryKey = False
				colvarFk_EncargoEstornado.IsForeignKey = True
				colvarFk_EncargoEstornado.IsReadOnly = False
				colvarFk_EncargoEstornado.ForeignKeyTableName = "S_EncargoEstornado"
				schema.Columns.Add(colvarFk_EncargoEstornado)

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

				' Index 18. The related table is named S_FolhaCofres, plural, while the column is
				' FK_FolhaCofre.
				Dim colvarFk_FolhaCofre As New TableSchema.TableColumn(schema)
				colvarFk_FolhaCofre.ColumnName = "FK_FolhaCofre"
				colvarFk_FolhaCofre.DataType = DbType.Int32
				colvarFk_FolhaCofre.MaxLength = 0
				colvarFk_FolhaCofre.AutoIncrement = False
				colvarFk_FolhaCofre.IsNullable = True
				colvarFk_FolhaCofre.IsPrimaryKey = False
				colvarFk_FolhaCofre.IsForeignKey = True
				colvarFk_FolhaCofre.IsReadOnly = False
				colvarFk_FolhaCofre.ForeignKeyTableName = "S_FolhaCofres"
				schema.Columns.Add(colvarFk_FolhaCofre)

				' Index 19. F_FolhaCofreMovimento is the only related table here with an F_
				' prefix; the other nine use S_.
				Dim colvarFk_FolhaCofreMovimento As New TableSchema.TableColumn(schema)
				colvarFk_FolhaCofreMovimento.ColumnName = "FK_FolhaCofreMovimento"
				colvarFk_FolhaCofreMovimento.DataType = DbType.Int32
				colvarFk_FolhaCofreMovimento.MaxLength = 0
				colvarFk_FolhaCofreMovimento.AutoIncrement = False
				colvarFk_FolhaCofreMovimento.IsNullable = True
				colvarFk_FolhaCofreMovimento.IsPrimaryKey = False
				colvarFk_FolhaCofreMovimento.IsForeignKey = True
				colvarFk_FolhaCofreMovimento.IsReadOnly = False
				colvarFk_FolhaCofreMovimento.ForeignKeyTableName = "F_FolhaCofreMovimento"
				schema.Columns.Add(colvarFk_FolhaCofreMovimento)

				Dim colvarFk_Folio As New TableSchema.TableColumn(schema)
				colvarFk_Folio.ColumnName = "FK_Folio"
				colvarFk_Folio.DataType = DbType.Int32
				colvarFk_Folio.MaxLength = 0
				colvarFk_Folio.AutoIncrement = False
				colvarFk_Folio.IsNullable = True
				colvarFk_Folio.IsPrimaryKey = False
				colvarFk_Folio.IsForeignKey = True
				colvarFk_Folio.IsReadOnly = False
				colvarFk_Folio.ForeignKeyTableName = "S_Folio"
				schema.Columns.Add(colvarFk_Folio)

				Dim colvarFk_FormaPagamento As New TableSchema.TableColumn(schema)
				colvarFk_FormaPagamento.ColumnName = "FK_FormaPagamento"
				colvarFk_FormaPagamento.DataType = DbType.Int32
				colvarFk_FormaPagamento.MaxLength = 0
				colvarFk_FormaPagamento.AutoIncrement = False
				colvarFk_FormaPagamento.IsNullable = True
				colvarFk_FormaPagamento.IsPrimaryKey = False
				colvarFk_FormaPagamento.IsForeignKey = True
				colvarFk_FormaPagamento.IsReadOnly = False
				colvarFk_FormaPagamento.ForeignKeyTableName = "S_FormaPagamento"
				schema.Columns.Add(colvarFk_FormaPagamento)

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

				Dim colvarFk_RubricaColuna6 As New TableSchema.TableColumn(schema)
				colvarFk_RubricaColuna6.ColumnName = "FK_RubricaColuna6"
				colvarFk_RubricaColuna6.DataType = DbType.Int32
				colvarFk_RubricaColuna6.MaxLength = 0
				colvarFk_RubricaColuna6.AutoIncrement = False
				colvarFk_RubricaColuna6.IsNullable = True
				colvarFk_RubricaColuna6.IsPrimaryKey = False
				colvarFk_RubricaColuna6.IsForeignKey = True
				colvarFk_RubricaColuna6.IsReadOnly = False
				colvarFk_RubricaColuna6.ForeignKeyTableName = "S_RubricaColuna6"
				schema.Columns.Add(colvarFk_RubricaColuna6)

				' Index 24 closes the foreign key block. The column is spelled FK_Setor, and it
				' links to S_Setor.
				Dim colvarFk_Setor As New TableSchema.TableColumn(schema)
				colvarFk_Setor.ColumnName = "FK_Setor"
				colvarFk_Setor.DataType = DbType.Int32
				colvarFk_Setor.MaxLength = 0
				colvarFk_Setor.AutoIncrement = False
				colvarFk_Setor.IsNullable = True
				colvarFk_Setor.IsPrimaryKey = False
				colvarFk_Setor.IsForeignKey = True
				colvarFk_Setor.IsReadOnly = False
				colvarFk_Setor.ForeignKeyTableName = "S_Setor"
				schema.Columns.Add(colvarFk_Setor)

				' Indices 25, 26, 28, 29 and 30 are plain nullable Int32 columns with IsForeignKey
				' False. NumeroFatura at 27 sits between them as a string.
				Dim colvarNumAutorizacao As New TableSchema.TableColumn(schema)
				colvarNumAutorizacao.ColumnName = "NumAutorizacao"
				colvarNumAutorizacao.DataType = DbType.Int32
				colvarNumAutorizacao.MaxLength = 0
				colvarNumAutorizacao.AutoIncrement = False
				colvarNumAutorizacao.IsNullable = True
				colvarNumAutorizacao.IsPrimaryKey = False
				colvarNumAutorizacao.IsForeignKey = False
				colvarNumAutorizacao.IsReadOnly = False
				schema.Columns.Add(colvarNumAutorizacao)

				Dim colvarNumeroDeCompromisso As New TableSchema.TableColumn(schema)
				colvarNumeroDeCompromisso.ColumnName = "NumeroDeCompromisso"
				colvarNumeroDeCompromisso.DataType = DbType.Int32
				colvarNumeroDeCompromisso.MaxLength = 0
				colvarNumeroDeCompromisso.AutoIncrement = False
				colvarNumeroDeCompromisso.IsNullable = True
				colvarNumeroDeCompromisso.IsPrimaryKey = False
				colvarNumeroDeCompromisso.IsForeignKey = False
				colvarNumeroDeCompromisso.IsReadOnly = False
				schema.Columns.Add(colvarNumeroDeCompromisso)

				' Index 27 is a String, unlike the Int32 Numero columns around it, so its property
				' has no HasValue companion.
				Dim colvarNumeroFatura As New TableSchema.TableColumn(schema)
				colvarNumeroFatura.ColumnName = "NumeroFatura"
				colvarNumeroFatura.DataType = DbType.String
				colvarNumeroFatura.MaxLength = 0
				colvarNumeroFatura.AutoIncrement = False
				colvarNumeroFatura.IsNullable = True
				colvarNumeroFatura.IsPrimaryKey = False
				colvarNumeroFatura.IsForeignKey = False
				colvarNumeroFatura.IsReadOnly = False
				schema.Columns.Add(colvarNumeroFatura)

				Dim colvarNumeroRDF As New TableSchema.TableColumn(schema)
				colvarNumeroRDF.ColumnName = "NumeroRDF"
				colvarNumeroRDF.DataType = DbType.Int32
				colvarNumeroRDF.MaxLength = 0
				colvarNumeroRDF.AutoIncrement = False
				colvarNumeroRDF.IsNullable = True
				colvarNumeroRDF.IsPrimaryKey = False
				colvarNumeroRDF.IsForeignKey = False
				colvarNumeroRDF.IsReadOnly = False
				schema.Columns.Add(colvarNumeroRDF)

				Dim colvarNumeroRequisicao As New TableSchema.TableColumn(schema)
				colvarNumeroRequisicao.ColumnName = "NumeroRequisicao"
				colvarNumeroRequisicao.DataType = DbType.Int32
				colvarNumeroRequisicao.MaxLength = 0
				colvarNumeroRequisicao.AutoIncrement = False
				colvarNumeroRequisicao.IsNullable = True
				colvarNumeroRequisicao.IsPrimaryKey = False
				colvarNumeroRequisicao.IsForeignKey = False
				colvarNumeroRequisicao.IsReadOnly = False
				schema.Columns.Add(colvarNumeroRequisicao)

				Dim colvarNumExtraO As New TableSchema.TableColumn(schema)
				colvarNumExtraO.ColumnName = "NumExtraO"
				colvarNumExtraO.DataType = DbType.Int32
				colvarNumExtraO.MaxLength = 0
				colvarNumExtraO.AutoIncrement = False
				colvarNumExtraO.IsNullable = True
				colvarNumExtraO.IsPrimaryKey = False
				colvarNumExtraO.IsForeignKey = False
				colvarNumExtraO.IsReadOnly = False
				schema.Columns.Add(colvarNumExtraO)

				' Index 31, a string. It is the last non-numeric column.
				Dim colvarObservacoes As New TableSchema.TableColumn(schema)
				colvarObservacoes.ColumnName = "Observacoes"
				colvarObservacoes.DataType = DbType.String
				colvarObservacoes.MaxLength = 0
				colvarObservacoes.AutoIncrement = False
				colvarObservacoes.IsNullable = True
				colvarObservacoes.IsPrimaryKey = False
				colvarObservacoes.IsForeignKey = False
				colvarObservacoes.IsReadOnly = False
				schema.Columns.Add(colvarObservacoes)

				' Indices 32 to 37 are the six Decimal columns. Each value is followed by its
				' Inicial counterpart: ValorTotalComIva at 32, ValorTotalComIvaInicial at 33,
				' ValorTotalIva at 34, and so on.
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

				Dim colvarValorTotalComIvaInicial As New TableSchema.TableColumn(schema)
				colvarValorTotalComIvaInicial.ColumnName = "ValorTotalComIvaInicial"
				colvarValorTotalComIvaInicial.DataType = DbType.Decimal
				colvarValorTotalComIvaInicial.MaxLength = 0
				colvarValorTotalComIvaInicial.AutoIncrement = False
				colvarValorTotalComIvaInicial.IsNullable = True
				colvarValorTotalComIvaInicial.IsPrimaryKey = False
				colvarValorTotalComIvaInicial.IsForeignKey = False
				colvarValorTotalComIvaInicial.IsReadOnly = False
				schema.Columns.Add(colvarValorTotalComIvaInicial)

				Dim colvarValorTotalIva As New TableSchema.TableColumn(schema)
				colvarValorTotalIva.ColumnName = "ValorTotalIva"
				colvarValorTotalIva.DataType = DbType.Decimal
				colvarValorTotalIva.MaxLength = 0
				colvarValorTotalIva.AutoIncrement = False
				colvarValorTotalIva.IsNullable = True
				colvarValorTotalIva.IsPrimaryKey = False
				colvarValorTotalIva.IsForeignKey = False
				colvarValorTotalIva.IsReadOnly = False
				schema.Columns.Add(colvarValorTotalIva)

				Dim colvarValorTotalIvaInicial As New TableSchema.TableColumn(schema)
				colvarValorTotalIvaInicial.ColumnName = "ValorTotalIvaInicial"
				colvarValorTotalIvaInicial.DataType = DbType.Decimal
				colvarValorTotalIvaInicial.MaxLength = 0
				colvarValorTotalIvaInicial.AutoIncrement = False
				colvarValorTotalIvaInicial.IsNullable = True
				colvarValorTotalIvaInicial.IsPrimaryKey = False
				colvarValorTotalIvaInicial.IsForeignKey = False
				colvarValorTotalIvaInicial.IsReadOnly = False
				schema.Columns.Add(colvarValorTotalIvaInicial)

				Dim colvarValorTotalSemIva As New TableSchema.TableColumn(schema)
				colvarValorTotalSemIva.ColumnName = "ValorTotalSemIva"
				colvarValorTotalSemIva.DataType = DbType.Decimal
				colvarValorTotalSemIva.MaxLength = 0
				colvarValorTotalSemIva.AutoIncrement = False
				colvarValorTotalSemIva.IsNullable = True
				colvarValorTotalSemIva.IsPrimaryKey = False
				colvarValorTotalSemIva.IsForeignKey = False
				colvarValorTotalSemIva.IsReadOnly = False
				schema.Columns.Add(colvarValorTotalSemIva)

				Dim colvarValorTotalSemIvaInicial As New TableSchema.TableColumn(schema)
				colvarValorTotalSemIvaInicial.ColumnName = "ValorTotalSemIvaInicial"
				colvarValorTotalSemIvaInicial.DataType = DbType.Decimal
				colvarValorTotalSemIvaInicial.MaxLength = 0
				colvarValorTotalSemIvaInicial.AutoIncrement = False
				colvarValorTotalSemIvaInicial.IsNullable = True
				colvarValorTotalSemIvaInicial.IsPrimaryKey = False
				colvarValorTotalSemIvaInicial.IsForeignKey = False
				colvarValorTotalSemIvaInicial.IsReadOnly = False
				schema.Columns.Add(colvarValorTotalSemIvaInicial)

				' Caches the definition on the class, then registers it under "M_Encargo" with the
				' provider named SubSonicProviderSase, the same name that DB.Provider looks up.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("M_Encargo", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a Query over this table. Reading Schema builds the definition if no instance or
		''' static accessor has done so yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read with GetColumnValue(Of Integer) directly, with no NULL-to-0 branch and
		''' no HasValue companion, since the schema declares it non-nullable.
		''' </summary>
		<XmlAttribute("Pk_Encargo")> _
		Public Property Pk_Encargo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Encargo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Encargo, value)
			End Set
		End Property

		<XmlAttribute("AnoEconomico")> _
		Public Property AnoEconomico() As Integer
			Get
				' NULL reads as 0, so a row with AnoEconomico NULL and a row with 0 give the same
				' result here. AnoEconomicoHasValue tells them apart.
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

		<XmlIgnore()> _
		Public Property AnoEconomicoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEconomico) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False always stores NULL. True on a NULL column stores 0. True on a column
				' holding, say, 2020 leaves 2020 unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEconomico)
				If Not value Then
					SetColumnValue(Columns.AnoEconomico, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoEconomico, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns such as Atividade are passed straight through the column store. There is
		''' no default mapping and no HasValue companion.
		''' </summary>
		<XmlAttribute("Atividade")> _
		Public Property Atividade() As String
			Get
				Return GetColumnValue(Of String)(Columns.Atividade)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Atividade, value)
			End Set
		End Property

		<XmlAttribute("ClEconomica")> _
		Public Property ClEconomica() As String
			Get
				Return GetColumnValue(Of String)(Columns.ClEconomica)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ClEconomica, value)
			End Set
		End Property

		''' <summary>
		''' CodigoRDF is a string pass-through, separate from the integer NumeroRDF and the date
		''' DataRDF.
		''' </summary>
		<XmlAttribute("CodigoRDF")> _
		Public Property CodigoRDF() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoRDF)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoRDF, value)
			End Set
		End Property

		<XmlAttribute("CodigoRequisicao")> _
		Public Property CodigoRequisicao() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoRequisicao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoRequisicao, value)
			End Set
		End Property

		<XmlAttribute("DataAutorizacaoPagam")> _
		Public Property DataAutorizacaoPagam() As DateTime
			Get
				' NULL reads as 1 January 1900 at midnight. Writing that value back through the
				' setter stores the date itself, so copying DataAutorizacaoPagam from a record
				' where it is NULL to another record stores 1900-01-01 there instead of NULL.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAutorizacaoPagam)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataAutorizacaoPagam, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataAutorizacaoPagamHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAutorizacaoPagam) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a NULL date stores 1900-01-01, the value the getter already reported for
				' NULL. DataAutorizacaoPagam therefore reads the same before and after, and only
				' HasValue changes from False to True.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAutorizacaoPagam)
				If Not value Then
					SetColumnValue(Columns.DataAutorizacaoPagam, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataAutorizacaoPagam, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataDeCompromisso")> _
		Public Property DataDeCompromisso() As DateTime
			Get
				' Same NULL-to-1900 mapping as DataAutorizacaoPagam. Check
				' DataDeCompromissoHasValue before treating 1900-01-01 as a stored date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDeCompromisso)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataDeCompromisso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataDeCompromissoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDeCompromisso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the date to NULL. True on a NULL date stores 1900-01-01, and an
				' existing date is left untouched.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDeCompromisso)
				If Not value Then
					SetColumnValue(Columns.DataDeCompromisso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataDeCompromisso, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataFatura")> _
		Public Property DataFatura() As DateTime
			Get
				' A NULL DataFatura comes back as 1900-01-01, the same as a row that really stores
				' that date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFatura)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataFatura, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataFaturaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFatura) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True fills a NULL DataFatura with 1900-01-01, the same value the getter returns
				' for NULL.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFatura)
				If Not value Then
					SetColumnValue(Columns.DataFatura, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataFatura, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataPagamento")> _
		Public Property DataPagamento() As DateTime
			Get
				' NULL maps to 1900-01-01. Comparisons such as DataPagamento < some cutoff
				' therefore count unpaid NULL rows as the earliest date.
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

		<XmlIgnore()> _
		Public Property DataPagamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPagamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clearing with False writes NULL. Setting True on an existing payment date does
				' nothing.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPagamento)
				If Not value Then
					SetColumnValue(Columns.DataPagamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataPagamento, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataRDF")> _
		Public Property DataRDF() As DateTime
			Get
				' Same 1900-01-01 fallback. DataRDFHasValue is the only way to tell NULL from a
				' stored date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRDF)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataRDF, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataRDFHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRDF) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a NULL DataRDF stores 1900-01-01. False stores NULL whatever the current
				' value.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRDF)
				If Not value Then
					SetColumnValue(Columns.DataRDF, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataRDF, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataRequisicao")> _
		Public Property DataRequisicao() As DateTime
			Get
				' DataRequisicao is the last of the six date properties, with the same 1900-01-01
				' fallback for NULL.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRequisicao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataRequisicao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataRequisicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRequisicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' As with the other dates, True only fills a NULL and never overwrites an existing
				' DataRequisicao.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRequisicao)
				If Not value Then
					SetColumnValue(Columns.DataRequisicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataRequisicao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Plain string pass-through for index 12.
		''' </summary>
		<XmlAttribute("DescrClEconomica")> _
		Public Property DescrClEconomica() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescrClEconomica)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescrClEconomica, value)
			End Set
		End Property

		<XmlAttribute("ExtraOrcamental")> _
		Public Property ExtraOrcamental() As Boolean
			Get
				' NULL reads as False, the same as a stored False. Only ExtraOrcamentalHasValue
				' tells them apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExtraOrcamental)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ExtraOrcamental, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ExtraOrcamentalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ExtraOrcamental) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a NULL column stores False. The getter keeps returning False, while
				' ExtraOrcamentalHasValue becomes True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExtraOrcamental)
				If Not value Then
					SetColumnValue(Columns.ExtraOrcamental, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ExtraOrcamental, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String pass-through for Ff, with no HasValue companion.
		''' </summary>
		<XmlAttribute("Ff")> _
		Public Property Ff() As String
			Get
				Return GetColumnValue(Of String)(Columns.Ff)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ff, value)
			End Set
		End Property

		<XmlAttribute("Fk_ClEconomica")> _
		Public Property Fk_ClEconomica() As Integer
			Get
				' A NULL link reads as 0. Use Fk_ClEconomicaHasValue to tell an absent link from a
				' stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ClEconomica)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ClEconomica, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ClEconomicaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ClEconomica) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a NULL foreign key stores 0 in FK_ClEconomica as a real value.
				' Setting False puts NULL back.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ClEconomica)
				If Not value Then
					SetColumnValue(Columns.Fk_ClEconomica, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ClEconomica, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_EncargoEstornado")> _
		Public Property Fk_EncargoEstornado() As Integer
			Get
				' NULL reads as 0, as with every nullable integer here. The related table for this
				' column is S_EncargoEstornado.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncargoEstornado)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EncargoEstornado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EncargoEstornadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncargoEstornado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears FK_EncargoEstornado to NULL. True fills it with 0 only if it was
				' NULL, so a stored value such as 57 survives.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncargoEstornado)
				If Not value Then
					SetColumnValue(Columns.Fk_EncargoEstornado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EncargoEstornado, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' Fk_Escola falls back to 0 when FK_Escola is NULL.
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
				' The HasValue setter follows the same rule as every foreign key here: it stores
				' NULL on False, and on True it stores 0 only if the column was NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_FolhaCofre")> _
		Public Property Fk_FolhaCofre() As Integer
			Get
				' Reads FK_FolhaCofre, whose related table is S_FolhaCofres, and returns 0 for
				' NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaCofre)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FolhaCofre, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_FolhaCofreHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaCofre) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaCofre)
				If Not value Then
					SetColumnValue(Columns.Fk_FolhaCofre, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FolhaCofre, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_FolhaCofreMovimento")> _
		Public Property Fk_FolhaCofreMovimento() As Integer
			Get
				' NULL reads as 0 for the link to F_FolhaCofreMovimento.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaCofreMovimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FolhaCofreMovimento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_FolhaCofreMovimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaCofreMovimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaCofreMovimento)
				If Not value Then
					SetColumnValue(Columns.Fk_FolhaCofreMovimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FolhaCofreMovimento, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Folio")> _
		Public Property Fk_Folio() As Integer
			Get
				' Fk_Folio returns 0 when FK_Folio is NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Folio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Folio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_FolioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Folio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Folio)
				If Not value Then
					SetColumnValue(Columns.Fk_Folio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Folio, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_FormaPagamento")> _
		Public Property Fk_FormaPagamento() As Integer
			Get
				' Fk_FormaPagamento returns 0 when FK_FormaPagamento is NULL. Its HasValue
				' companion tells the two cases apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FormaPagamento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FormaPagamento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_FormaPagamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FormaPagamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FormaPagamento)
				If Not value Then
					SetColumnValue(Columns.Fk_FormaPagamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FormaPagamento, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Fornecedor")> _
		Public Property Fk_Fornecedor() As Integer
			Get
				' NULL reads as 0 for the link to S_Fornecedor.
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

		<XmlAttribute("Fk_RubricaColuna6")> _
		Public Property Fk_RubricaColuna6() As Integer
			Get
				' Fk_RubricaColuna6 falls back to 0 when the column is NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RubricaColuna6)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_RubricaColuna6, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_RubricaColuna6HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RubricaColuna6) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RubricaColuna6)
				If Not value Then
					SetColumnValue(Columns.Fk_RubricaColuna6, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_RubricaColuna6, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Setor")> _
		Public Property Fk_Setor() As Integer
			Get
				' Last foreign key property. It reads FK_Setor, the column name used by both the
				' schema and Columns.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Setor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Setor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SetorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Setor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Setor)
				If Not value Then
					SetColumnValue(Columns.Fk_Setor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Setor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NumAutorizacao")> _
		Public Property NumAutorizacao() As Integer
			Get
				' NumAutorizacao is a plain integer, not a foreign key, but it is nullable and so
				' uses the same NULL-to-0 read.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumAutorizacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumAutorizacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumAutorizacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumAutorizacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True stores 0 only when NumAutorizacao is currently NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumAutorizacao)
				If Not value Then
					SetColumnValue(Columns.NumAutorizacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumAutorizacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NumeroDeCompromisso")> _
		Public Property NumeroDeCompromisso() As Integer
			Get
				' NULL reads as 0. NumeroDeCompromissoHasValue tells a missing number from a
				' stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDeCompromisso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroDeCompromisso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroDeCompromissoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDeCompromisso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDeCompromisso)
				If Not value Then
					SetColumnValue(Columns.NumeroDeCompromisso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroDeCompromisso, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NumeroFatura")> _
		Public Property NumeroFatura() As String
			Get
				' Unlike the neighbouring Numero properties, NumeroFatura is a string with no
				' NULL-to-0 mapping.
				Return GetColumnValue(Of String)(Columns.NumeroFatura)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumeroFatura, value)
			End Set
		End Property

		<XmlAttribute("NumeroRDF")> _
		Public Property NumeroRDF() As Integer
			Get
				' NumeroRDF is an integer; NULL reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroRDF)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroRDF, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroRDFHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroRDF) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroRDF)
				If Not value Then
					SetColumnValue(Columns.NumeroRDF, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroRDF, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NumeroRequisicao")> _
		Public Property NumeroRequisicao() As Integer
			Get
				' NULL reads as 0. Pair it with NumeroRequisicaoHasValue when 0 could be a real
				' value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroRequisicao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroRequisicao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroRequisicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroRequisicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroRequisicao)
				If Not value Then
					SetColumnValue(Columns.NumeroRequisicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroRequisicao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NumExtraO")> _
		Public Property NumExtraO() As Integer
			Get
				' NumExtraO falls back to 0 when the column is NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumExtraO)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumExtraO, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumExtraOHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumExtraO) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumExtraO)
				If Not value Then
					SetColumnValue(Columns.NumExtraO, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumExtraO, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				' String pass-through for Observacoes, the last string column.
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property

		<XmlAttribute("ValorTotalComIva")> _
		Public Property ValorTotalComIva() As Decimal
			Get
				' NULL reads as 0D. A ValorTotalComIva of 0 and a NULL one return the same value
				' here.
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

		<XmlIgnore()> _
		Public Property ValorTotalComIvaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalComIva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True stores 0 only if the column is NULL, so an amount such
				' as 123.45 is kept.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalComIva)
				If Not value Then
					SetColumnValue(Columns.ValorTotalComIva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorTotalComIva, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ValorTotalComIvaInicial")> _
		Public Property ValorTotalComIvaInicial() As Decimal
			Get
				' ValorTotalComIvaInicial is stored separately from ValorTotalComIva and is not
				' derived from it; NULL reads as 0.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalComIvaInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorTotalComIvaInicial, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorTotalComIvaInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalComIvaInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalComIvaInicial)
				If Not value Then
					SetColumnValue(Columns.ValorTotalComIvaInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorTotalComIvaInicial, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ValorTotalIva")> _
		Public Property ValorTotalIva() As Decimal
			Get
				' NULL reads as 0 for ValorTotalIva.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalIva)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorTotalIva, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorTotalIvaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalIva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalIva)
				If Not value Then
					SetColumnValue(Columns.ValorTotalIva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorTotalIva, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ValorTotalIvaInicial")> _
		Public Property ValorTotalIvaInicial() As Decimal
			Get
				' ValorTotalIvaInicial has the same 0 fallback. Its HasValue companion
				' distinguishes NULL.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalIvaInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorTotalIvaInicial, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorTotalIvaInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalIvaInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalIvaInicial)
				If Not value Then
					SetColumnValue(Columns.ValorTotalIvaInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorTotalIvaInicial, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ValorTotalSemIva")> _
		Public Property ValorTotalSemIva() As Decimal
			Get
				' NULL reads as 0. None of the six amount properties computes one amount from
				' another; each one reads its own column.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalSemIva)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorTotalSemIva, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorTotalSemIvaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalSemIva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalSemIva)
				If Not value Then
					SetColumnValue(Columns.ValorTotalSemIva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorTotalSemIva, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ValorTotalSemIvaInicial")> _
		Public Property ValorTotalSemIvaInicial() As Decimal
			Get
				' Last property. ValorTotalSemIvaInicial falls back to 0 when NULL, like the other
				' five amounts.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalSemIvaInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorTotalSemIvaInicial, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorTotalSemIvaInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalSemIvaInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' As for every nullable amount, True fills a NULL with 0 and False writes NULL.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalSemIvaInicial)
				If Not value Then
					SetColumnValue(Columns.ValorTotalSemIvaInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorTotalSemIvaInicial, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each accessor in this region hard-codes a position in Schema.Columns. The Add order in
		''' GetTableSchema therefore decides which column each one returns.
		''' </summary>
		Public Shared ReadOnly Property Pk_EncargoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 is AnoEconomico because it is the second column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property AnoEconomicoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AtividadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ClEconomicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoRDFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoRequisicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property DataAutorizacaoPagamColumn() As TableSchema.TableColumn
			Get
				' Index 6, the first of the six DateTime columns.
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DataDeCompromissoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property DataFaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property DataPagamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property DataRDFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property DataRequisicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property DescrClEconomicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property ExtraOrcamentalColumn() As TableSchema.TableColumn
			Get
				' Index 13, the only Boolean column.
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property FfColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ClEconomicaColumn() As TableSchema.TableColumn
			Get
				' Index 15, the first of the ten foreign key columns, which run to index 24.
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EncargoEstornadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FolhaCofreColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FolhaCofreMovimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FolioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FormaPagamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FornecedorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RubricaColuna6Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SetorColumn() As TableSchema.TableColumn
			Get
				' Index 24, the last foreign key column.
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property NumAutorizacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroDeCompromissoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroFaturaColumn() As TableSchema.TableColumn
			Get
				' Index 27, a string that sits between the integer columns at 26 and 28.
				Return Schema.Columns(27)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroRDFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroRequisicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		Public Shared ReadOnly Property NumExtraOColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(31)
			End Get
		End Property

		Public Shared ReadOnly Property ValorTotalComIvaColumn() As TableSchema.TableColumn
			Get
				' Index 32, the first of the six Decimal columns.
				Return Schema.Columns(32)
			End Get
		End Property

		Public Shared ReadOnly Property ValorTotalComIvaInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(33)
			End Get
		End Property

		Public Shared ReadOnly Property ValorTotalIvaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(34)
			End Get
		End Property

		Public Shared ReadOnly Property ValorTotalIvaInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(35)
			End Get
		End Property

		Public Shared ReadOnly Property ValorTotalSemIvaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(36)
			End Get
		End Property

		Public Shared ReadOnly Property ValorTotalSemIvaInicialColumn() As TableSchema.TableColumn
			Get
				' Index 37 is the last position. With 38 columns, adding a column after
				' ValorTotalSemIvaInicial leaves every index here valid, while adding one earlier
				' shifts all the indices after it.
				Return Schema.Columns(37)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Exact database column names, used as keys for GetColumnValue and SetColumnValue. Each
		''' string must equal a ColumnName set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The string uses PK_ while the field and the property use Pk_; only the string is
			''' compared against the schema.
			''' </summary>
			Public Shared Pk_Encargo As String = "PK_Encargo"
			Public Shared AnoEconomico As String = "AnoEconomico"
			Public Shared Atividade As String = "Atividade"
			Public Shared ClEconomica As String = "ClEconomica"
			Public Shared CodigoRDF As String = "CodigoRDF"
			Public Shared CodigoRequisicao As String = "CodigoRequisicao"
			Public Shared DataAutorizacaoPagam As String = "DataAutorizacaoPagam"
			Public Shared DataDeCompromisso As String = "DataDeCompromisso"
			Public Shared DataFatura As String = "DataFatura"
			Public Shared DataPagamento As String = "DataPagamento"
			Public Shared DataRDF As String = "DataRDF"
			Public Shared DataRequisicao As String = "DataRequisicao"
			Public Shared DescrClEconomica As String = "DescrClEconomica"
			Public Shared ExtraOrcamental As String = "ExtraOrcamental"
			Public Shared Ff As String = "Ff"
			''' <summary>
			''' From here to Fk_Setor the strings carry the upper-case FK_ prefix that the schema
			''' registered, even though the field names use Fk_.
			''' </summary>
			Public Shared Fk_ClEconomica As String = "FK_ClEconomica"
			Public Shared Fk_EncargoEstornado As String = "FK_EncargoEstornado"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_FolhaCofre As String = "FK_FolhaCofre"
			Public Shared Fk_FolhaCofreMovimento As String = "FK_FolhaCofreMovimento"
			Public Shared Fk_Folio As String = "FK_Folio"
			Public Shared Fk_FormaPagamento As String = "FK_FormaPagamento"
			Public Shared Fk_Fornecedor As String = "FK_Fornecedor"
			Public Shared Fk_RubricaColuna6 As String = "FK_RubricaColuna6"
			Public Shared Fk_Setor As String = "FK_Setor"
			Public Shared NumAutorizacao As String = "NumAutorizacao"
			Public Shared NumeroDeCompromisso As String = "NumeroDeCompromisso"
			Public Shared NumeroFatura As String = "NumeroFatura"
			Public Shared NumeroRDF As String = "NumeroRDF"
			Public Shared NumeroRequisicao As String = "NumeroRequisicao"
			Public Shared NumExtraO As String = "NumExtraO"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared ValorTotalComIva As String = "ValorTotalComIva"
			Public Shared ValorTotalComIvaInicial As String = "ValorTotalComIvaInicial"
			Public Shared ValorTotalIva As String = "ValorTotalIva"
			Public Shared ValorTotalIvaInicial As String = "ValorTotalIvaInicial"
			Public Shared ValorTotalSemIva As String = "ValorTotalSemIva"
			''' <summary>
			''' Last entry. It corresponds to index 37 in the schema and in
			''' ValorTotalSemIvaInicialColumn.
			''' </summary>
			Public Shared ValorTotalSemIvaInicial As String = "ValorTotalSemIvaInicial"
		End Structure
#End Region
	End Class
End Namespace
