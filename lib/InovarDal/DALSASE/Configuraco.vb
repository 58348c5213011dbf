Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_Configuracoes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Configuraco
		Inherits ActiveRecord(Of Configuraco)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record. SetSQLProps runs first, so the shared schema of 33 columns exists
		''' before the base-class defaults are applied. MarkNew then flags the record as not yet in
		''' the table, so a later save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Alternative blank constructor. Unlike the parameterless one, it never calls
		''' InitSetDefaults. With False, no defaults of any kind are applied. With True, defaulting
		''' is left to the base class's ForceDefaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			' Only this branch applies any defaults in this constructor. Every column of a record
			' built with False starts with whatever the base class holds before defaulting.
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			' Runs in both branches, so a record from this constructor is always marked new,
			' whatever defaults it ended up with.
			MarkNew()
		End Sub

		''' <summary>
		''' One wrapper gives the parameterless, key and column-value constructors the same
		''' defaulting step. Each of them calls it only after SetSQLProps has built the schema.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its key value. The schema marks PK_Configuracoes (position 0)
		''' as the only primary key, so the key refers to that column and not to PK_Configuracao.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			' Defaults are applied before this call, so the loaded values are written over them.
			' There is no MarkNew here, unlike the blank constructors; the record's new-or-loaded
			' state is left to the load.
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. columnName should be one of the strings in the Columns
		''' structure, such as Columns.NIFEscola. Those strings equal the ColumnName values set in
		''' GetTableSchema, so the lookup names a real column.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			' Same order as the key constructor: schema, then defaults, then the load, which
			' overwrites the defaults with the stored values.
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, so it prepares one schema for the whole type rather than one per instance. Every
		''' constructor calls it first, so lookups of columns by name or index never run against a
		''' schema that has not been built.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor used by CreateQuery and by every typed-column property. If BaseSchema is
		''' still Nothing it triggers the build, so static callers can use the schema without
		''' constructing a record first.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' This Nothing check and the IsSchemaInitialized guard in GetTableSchema together
				' keep the build to one run in normal single-threaded use.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Describes the S_Configuracoes table once: it adds 33 columns in a fixed order, stores
		''' the result as BaseSchema and registers it with the provider. The order is a contract.
		''' The typed-column properties read Schema.Columns by index 0 to 32, so inserting, removing
		''' or reordering a block here shifts every later index and points those properties at the
		''' wrong column with no error.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' Makes repeated calls cheap. Only a call made while the schema is uninitialised
			' builds and registers it; later calls from constructors and from the Schema property
			' do nothing.
			If Not IsSchemaInitialized Then
				' The provider name here must match the one in the AddSchema call at the end of
				' this method. Otherwise the table would be described for one provider and
				' registered on another.
				Dim schema As New TableSchema.Table("S_Configuracoes", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				' The owner schema is recorded with the table name, so the table is addressed as
				' dbo.S_Configuracoes.
				schema.SchemaName = "dbo"

				' Position 0: the only primary key. It is a non-null Int32 marked AutoIncrement,
				' so its value comes from the database when a row is inserted, not from the
				' caller.
				Dim colvarPk_Configuracoes As New TableSchema.TableColumn(schema)
				colvarPk_Configuracoes.ColumnName = "PK_Configuracoes"
				colvarPk_Configuracoes.DataType = DbType.Int32
				' Every column in this method has MaxLength 0, text and numeric alike, so the
				' schema records no length limit for any string column.
				colvarPk_Configuracoes.MaxLength = 0
				colvarPk_Configuracoes.AutoIncrement = True
				colvarPk_Configuracoes.IsNullable = False
				colvarPk_Configuracoes.IsPrimaryKey = True
				colvarPk_Configuracoes.IsForeignKey = False
				colvarPk_Configuracoes.IsReadOnly = False
				schema.Columns.Add(colvarPk_Configuracoes)

				' Position 1. From here through position 32 every column is nullable and not
				' read-only, and none is a key except FK_Escola. The data type alone decides how
				' the matching property exposes the value.
				Dim colvarBIEscola As New TableSchema.TableColumn(schema)
				colvarBIEscola.ColumnName = "BIEscola"
				colvarBIEscola.DataType = DbType.String
				colvarBIEscola.MaxLength = 0
				colvarBIEscola.AutoIncrement = False
				colvarBIEscola.IsNullable = True
				colvarBIEscola.IsPrimaryKey = False
				colvarBIEscola.IsForeignKey = False
				colvarBIEscola.IsReadOnly = False
				schema.Columns.Add(colvarBIEscola)

				' Position 2, Boolean. Because it is nullable, its property pairs a getter that
				' returns False for NULL with a HasValue companion.
				Dim colvarCalculoMapa7ASenhasPorFolhaCofre As New TableSchema.TableColumn(schema)
				colvarCalculoMapa7ASenhasPorFolhaCofre.ColumnName = "CalculoMapa7ASenhasPorFolhaCofre"
				colvarCalculoMapa7ASenhasPorFolhaCofre.DataType = DbType.Boolean
				colvarCalculoMapa7ASenhasPorFolhaCofre.MaxLength = 0
				colvarCalculoMapa7ASenhasPorFolhaCofre.AutoIncrement = False
				colvarCalculoMapa7ASenhasPorFolhaCofre.IsNullable = True
				colvarCalculoMapa7ASenhasPorFolhaCofre.IsPrimaryKey = False
				colvarCalculoMapa7ASenhasPorFolhaCofre.IsForeignKey = False
				colvarCalculoMapa7ASenhasPorFolhaCofre.IsReadOnly = False
				schema.Columns.Add(colvarCalculoMapa7ASenhasPorFolhaCofre)

				' Position 3, text column, passed through its property unchanged.
				Dim colvarCodEscolaMISI As New TableSchema.TableColumn(schema)
				colvarCodEscolaMISI.ColumnName = "CodEscolaMISI"
				colvarCodEscolaMISI.DataType = DbType.String
				colvarCodEscolaMISI.MaxLength = 0
				colvarCodEscolaMISI.AutoIncrement = False
				colvarCodEscolaMISI.IsNullable = True
				colvarCodEscolaMISI.IsPrimaryKey = False
				colvarCodEscolaMISI.IsForeignKey = False
				colvarCodEscolaMISI.IsReadOnly = False
				schema.Columns.Add(colvarCodEscolaMISI)

				' Position 4, Boolean. Like position 2, NULL reads as False and a HasValue
				' companion reports the real state.
				Dim colvarColocaNCompromissoDocBolsaMerito As New TableSchema.TableColumn(schema)
				colvarColocaNCompromissoDocBolsaMerito.ColumnName = "ColocaNCompromissoDocBolsaMerito"
				colvarColocaNCompromissoDocBolsaMerito.DataType = DbType.Boolean
				colvarColocaNCompromissoDocBolsaMerito.MaxLength = 0
				colvarColocaNCompromissoDocBolsaMerito.AutoIncrement = False
				colvarColocaNCompromissoDocBolsaMerito.IsNullable = True
				colvarColocaNCompromissoDocBolsaMerito.IsPrimaryKey = False
				colvarColocaNCompromissoDocBolsaMerito.IsForeignKey = False
				colvarColocaNCompromissoDocBolsaMerito.IsReadOnly = False
				schema.Columns.Add(colvarColocaNCompromissoDocBolsaMerito)

				' Position 5, DateTime. Through its property a NULL reads back as 1 January 1900.
				Dim colvarDataDevolverComunicadoSASE As New TableSchema.TableColumn(schema)
				colvarDataDevolverComunicadoSASE.ColumnName = "DataDevolverComunicadoSASE"
				colvarDataDevolverComunicadoSASE.DataType = DbType.DateTime
				colvarDataDevolverComunicadoSASE.MaxLength = 0
				colvarDataDevolverComunicadoSASE.AutoIncrement = False
				colvarDataDevolverComunicadoSASE.IsNullable = True
				colvarDataDevolverComunicadoSASE.IsPrimaryKey = False
				colvarDataDevolverComunicadoSASE.IsForeignKey = False
				colvarDataDevolverComunicadoSASE.IsReadOnly = False
				schema.Columns.Add(colvarDataDevolverComunicadoSASE)

				' Position 6, text.
				Dim colvarDecretoLeiBolsaMerito As New TableSchema.TableColumn(schema)
				colvarDecretoLeiBolsaMerito.ColumnName = "DecretoLeiBolsaMerito"
				colvarDecretoLeiBolsaMerito.DataType = DbType.String
				colvarDecretoLeiBolsaMerito.MaxLength = 0
				colvarDecretoLeiBolsaMerito.AutoIncrement = False
				colvarDecretoLeiBolsaMerito.IsNullable = True
				colvarDecretoLeiBolsaMerito.IsPrimaryKey = False
				colvarDecretoLeiBolsaMerito.IsForeignKey = False
				colvarDecretoLeiBolsaMerito.IsReadOnly = False
				schema.Columns.Add(colvarDecretoLeiBolsaMerito)

				' Position 7, text.
				Dim colvarDescricaoDRE As New TableSchema.TableColumn(schema)
				colvarDescricaoDRE.ColumnName = "DescricaoDRE"
				colvarDescricaoDRE.DataType = DbType.String
				colvarDescricaoDRE.MaxLength = 0
				colvarDescricaoDRE.AutoIncrement = False
				colvarDescricaoDRE.IsNullable = True
				colvarDescricaoDRE.IsPrimaryKey = False
				colvarDescricaoDRE.IsForeignKey = False
				colvarDescricaoDRE.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoDRE)

				' Position 8, text.
				Dim colvarDiretorBI As New TableSchema.TableColumn(schema)
				colvarDiretorBI.ColumnName = "DiretorBI"
				colvarDiretorBI.DataType = DbType.String
				colvarDiretorBI.MaxLength = 0
				colvarDiretorBI.AutoIncrement = False
				colvarDiretorBI.IsNullable = True
				colvarDiretorBI.IsPrimaryKey = False
				colvarDiretorBI.IsForeignKey = False
				colvarDiretorBI.IsReadOnly = False
				schema.Columns.Add(colvarDiretorBI)

				' Position 9, text.
				Dim colvarDiretorConcelhoDe As New TableSchema.TableColumn(schema)
				colvarDiretorConcelhoDe.ColumnName = "DiretorConcelhoDe"
				colvarDiretorConcelhoDe.DataType = DbType.String
				colvarDiretorConcelhoDe.MaxLength = 0
				colvarDiretorConcelhoDe.AutoIncrement = False
				colvarDiretorConcelhoDe.IsNullable = True
				colvarDiretorConcelhoDe.IsPrimaryKey = False
				colvarDiretorConcelhoDe.IsForeignKey = False
				colvarDiretorConcelhoDe.IsReadOnly = False
				schema.Columns.Add(colvarDiretorConcelhoDe)

				' Position 10, text.
				Dim colvarDiretorMorada As New TableSchema.TableColumn(schema)
				colvarDiretorMorada.ColumnName = "DiretorMorada"
				colvarDiretorMorada.DataType = DbType.String
				colvarDiretorMorada.MaxLength = 0
				colvarDiretorMorada.AutoIncrement = False
				colvarDiretorMorada.IsNullable = True
				colvarDiretorMorada.IsPrimaryKey = False
				colvarDiretorMorada.IsForeignKey = False
				colvarDiretorMorada.IsReadOnly = False
				schema.Columns.Add(colvarDiretorMorada)

				' Position 11, text.
				Dim colvarDiretorNaturalDe As New TableSchema.TableColumn(schema)
				colvarDiretorNaturalDe.ColumnName = "DiretorNaturalDe"
				colvarDiretorNaturalDe.DataType = DbType.String
				colvarDiretorNaturalDe.MaxLength = 0
				colvarDiretorNaturalDe.AutoIncrement = False
				colvarDiretorNaturalDe.IsNullable = True
				colvarDiretorNaturalDe.IsPrimaryKey = False
				colvarDiretorNaturalDe.IsForeignKey = False
				colvarDiretorNaturalDe.IsReadOnly = False
				schema.Columns.Add(colvarDiretorNaturalDe)

				' Position 12, text.
				Dim colvarDiretorNIF As New TableSchema.TableColumn(schema)
				colvarDiretorNIF.ColumnName = "DiretorNIF"
				colvarDiretorNIF.DataType = DbType.String
				colvarDiretorNIF.MaxLength = 0
				colvarDiretorNIF.AutoIncrement = False
				colvarDiretorNIF.IsNullable = True
				colvarDiretorNIF.IsPrimaryKey = False
				colvarDiretorNIF.IsForeignKey = False
				colvarDiretorNIF.IsReadOnly = False
				schema.Columns.Add(colvarDiretorNIF)

				' Position 13, DateTime. As with position 5, NULL surfaces as 1 January 1900
				' through the property.
				Dim colvarDiretorValidadeBI As New TableSchema.TableColumn(schema)
				colvarDiretorValidadeBI.ColumnName = "DiretorValidadeBI"
				colvarDiretorValidadeBI.DataType = DbType.DateTime
				colvarDiretorValidadeBI.MaxLength = 0
				colvarDiretorValidadeBI.AutoIncrement = False
				colvarDiretorValidadeBI.IsNullable = True
				colvarDiretorValidadeBI.IsPrimaryKey = False
				colvarDiretorValidadeBI.IsForeignKey = False
				colvarDiretorValidadeBI.IsReadOnly = False
				schema.Columns.Add(colvarDiretorValidadeBI)

				' Position 14, text.
				Dim colvarEnderecoE360 As New TableSchema.TableColumn(schema)
				colvarEnderecoE360.ColumnName = "EnderecoE360"
				colvarEnderecoE360.DataType = DbType.String
				colvarEnderecoE360.MaxLength = 0
				colvarEnderecoE360.AutoIncrement = False
				colvarEnderecoE360.IsNullable = True
				colvarEnderecoE360.IsPrimaryKey = False
				colvarEnderecoE360.IsForeignKey = False
				colvarEnderecoE360.IsReadOnly = False
				schema.Columns.Add(colvarEnderecoE360)

				' Position 15, Boolean with the NULL-as-False pattern.
				Dim colvarEntradaManualProdutos As New TableSchema.TableColumn(schema)
				colvarEntradaManualProdutos.ColumnName = "EntradaManualProdutos"
				colvarEntradaManualProdutos.DataType = DbType.Boolean
				colvarEntradaManualProdutos.MaxLength = 0
				colvarEntradaManualProdutos.AutoIncrement = False
				colvarEntradaManualProdutos.IsNullable = True
				colvarEntradaManualProdutos.IsPrimaryKey = False
				colvarEntradaManualProdutos.IsForeignKey = False
				colvarEntradaManualProdutos.IsReadOnly = False
				schema.Columns.Add(colvarEntradaManualProdutos)

				' Position 16, the only foreign key: an Int32 that points at table S_Escola. It
				' stays nullable, so a row may have no school. Its property then returns 0, and
				' only Fk_EscolaHasValue tells NULL apart from a stored 0.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				' Only the referenced table name is recorded; no target column is named in this
				' schema.
				colvarFk_Escola.ForeignKeyTableName = "S_Escola"
				schema.Columns.Add(colvarFk_Escola)

				' Position 17, Boolean.
				Dim colvarImprimeDataRelatorios As New TableSchema.TableColumn(schema)
				colvarImprimeDataRelatorios.ColumnName = "ImprimeDataRelatorios"
				colvarImprimeDataRelatorios.DataType = DbType.Boolean
				colvarImprimeDataRelatorios.MaxLength = 0
				colvarImprimeDataRelatorios.AutoIncrement = False
				colvarImprimeDataRelatorios.IsNullable = True
				colvarImprimeDataRelatorios.IsPrimaryKey = False
				colvarImprimeDataRelatorios.IsForeignKey = False
				colvarImprimeDataRelatorios.IsReadOnly = False
				schema.Columns.Add(colvarImprimeDataRelatorios)

				' Position 18, text.
				Dim colvarLoginE360 As New TableSchema.TableColumn(schema)
				colvarLoginE360.ColumnName = "LoginE360"
				colvarLoginE360.DataType = DbType.String
				colvarLoginE360.MaxLength = 0
				colvarLoginE360.AutoIncrement = False
				colvarLoginE360.IsNullable = True
				colvarLoginE360.IsPrimaryKey = False
				colvarLoginE360.IsForeignKey = False
				colvarLoginE360.IsReadOnly = False
				schema.Columns.Add(colvarLoginE360)

				' Position 19, Boolean.
				Dim colvarNaoImportaEmentasSIGE As New TableSchema.TableColumn(schema)
				colvarNaoImportaEmentasSIGE.ColumnName = "NaoImportaEmentasSIGE"
				colvarNaoImportaEmentasSIGE.DataType = DbType.Boolean
				colvarNaoImportaEmentasSIGE.MaxLength = 0
				colvarNaoImportaEmentasSIGE.AutoIncrement = False
				colvarNaoImportaEmentasSIGE.IsNullable = True
				colvarNaoImportaEmentasSIGE.IsPrimaryKey = False
				colvarNaoImportaEmentasSIGE.IsForeignKey = False
				colvarNaoImportaEmentasSIGE.IsReadOnly = False
				schema.Columns.Add(colvarNaoImportaEmentasSIGE)

				' Position 20, text.
				Dim colvarNIFEscola As New TableSchema.TableColumn(schema)
				colvarNIFEscola.ColumnName = "NIFEscola"
				colvarNIFEscola.DataType = DbType.String
				colvarNIFEscola.MaxLength = 0
				colvarNIFEscola.AutoIncrement = False
				colvarNIFEscola.IsNullable = True
				colvarNIFEscola.IsPrimaryKey = False
				colvarNIFEscola.IsForeignKey = False
				colvarNIFEscola.IsReadOnly = False
				schema.Columns.Add(colvarNIFEscola)

				' Position 21, text.
				Dim colvarNomeAgrupamentoImpressao As New TableSchema.TableColumn(schema)
				colvarNomeAgrupamentoImpressao.ColumnName = "NomeAgrupamentoImpressao"
				colvarNomeAgrupamentoImpressao.DataType = DbType.String
				colvarNomeAgrupamentoImpressao.MaxLength = 0
				colvarNomeAgrupamentoImpressao.AutoIncrement = False
				colvarNomeAgrupamentoImpressao.IsNullable = True
				colvarNomeAgrupamentoImpressao.IsPrimaryKey = False
				colvarNomeAgrupamentoImpressao.IsForeignKey = False
				colvarNomeAgrupamentoImpressao.IsReadOnly = False
				schema.Columns.Add(colvarNomeAgrupamentoImpressao)

				' Position 22, text.
				Dim colvarNomeEscolaImpressao As New TableSchema.TableColumn(schema)
				colvarNomeEscolaImpressao.ColumnName = "NomeEscolaImpressao"
				colvarNomeEscolaImpressao.DataType = DbType.String
				colvarNomeEscolaImpressao.MaxLength = 0
				colvarNomeEscolaImpressao.AutoIncrement = False
				colvarNomeEscolaImpressao.IsNullable = True
				colvarNomeEscolaImpressao.IsPrimaryKey = False
				colvarNomeEscolaImpressao.IsForeignKey = False
				colvarNomeEscolaImpressao.IsReadOnly = False
				schema.Columns.Add(colvarNomeEscolaImpressao)

				' Position 23, text.
				Dim colvarNomeEscolaSedeAgrupamentoImpressao As New TableSchema.TableColumn(schema)
				colvarNomeEscolaSedeAgrupamentoImpressao.ColumnName = "NomeEscolaSedeAgrupamentoImpressao"
				colvarNomeEscolaSedeAgrupamentoImpressao.DataType = DbType.String
				colvarNomeEscolaSedeAgrupamentoImpressao.MaxLength = 0
				colvarNomeEscolaSedeAgrupamentoImpressao.AutoIncrement = False
				colvarNomeEscolaSedeAgrupamentoImpressao.IsNullable = True
				colvarNomeEscolaSedeAgrupamentoImpressao.IsPrimaryKey = False
				colvarNomeEscolaSedeAgrupamentoImpressao.IsForeignKey = False
				colvarNomeEscolaSedeAgrupamentoImpressao.IsReadOnly = False
				schema.Columns.Add(colvarNomeEscolaSedeAgrupamentoImpressao)

				' Position 24, text.
				Dim colvarNomeResponsavelSase As New TableSchema.TableColumn(schema)
				colvarNomeResponsavelSase.ColumnName = "NomeResponsavelSase"
				colvarNomeResponsavelSase.DataType = DbType.String
				colvarNomeResponsavelSase.MaxLength = 0
				colvarNomeResponsavelSase.AutoIncrement = False
				colvarNomeResponsavelSase.IsNullable = True
				colvarNomeResponsavelSase.IsPrimaryKey = False
				colvarNomeResponsavelSase.IsForeignKey = False
				colvarNomeResponsavelSase.IsReadOnly = False
				schema.Columns.Add(colvarNomeResponsavelSase)

				' Position 25, text.
				Dim colvarNomeTesoureiro As New TableSchema.TableColumn(schema)
				colvarNomeTesoureiro.ColumnName = "NomeTesoureiro"
				colvarNomeTesoureiro.DataType = DbType.String
				colvarNomeTesoureiro.MaxLength = 0
				colvarNomeTesoureiro.AutoIncrement = False
				colvarNomeTesoureiro.IsNullable = True
				colvarNomeTesoureiro.IsPrimaryKey = False
				colvarNomeTesoureiro.IsForeignKey = False
				colvarNomeTesoureiro.IsReadOnly = False
				schema.Columns.Add(colvarNomeTesoureiro)

				' Position 26, text, declared the same way as every other text column.
				Dim colvarPasswordE360 As New TableSchema.TableColumn(schema)
				colvarPasswordE360.ColumnName = "PasswordE360"
				colvarPasswordE360.DataType = DbType.String
				colvarPasswordE360.MaxLength = 0
				colvarPasswordE360.AutoIncrement = False
				colvarPasswordE360.IsNullable = True
				colvarPasswordE360.IsPrimaryKey = False
				colvarPasswordE360.IsForeignKey = False
				colvarPasswordE360.IsReadOnly = False
				schema.Columns.Add(colvarPasswordE360)

				' Position 27 is an ordinary value column, not the key. Its name resembles the key
				' at position 0, but it is nullable, not auto-incremented and not a primary key.
				' Lookups by key therefore always go through PK_Configuracoes.
				Dim colvarPk_Configuracao As New TableSchema.TableColumn(schema)
				colvarPk_Configuracao.ColumnName = "PK_Configuracao"
				colvarPk_Configuracao.DataType = DbType.Int32
				colvarPk_Configuracao.MaxLength = 0
				colvarPk_Configuracao.AutoIncrement = False
				colvarPk_Configuracao.IsNullable = True
				colvarPk_Configuracao.IsPrimaryKey = False
				colvarPk_Configuracao.IsForeignKey = False
				colvarPk_Configuracao.IsReadOnly = False
				schema.Columns.Add(colvarPk_Configuracao)

				' Position 28, Boolean.
				Dim colvarReqSegurosPorAnoCivil As New TableSchema.TableColumn(schema)
				colvarReqSegurosPorAnoCivil.ColumnName = "ReqSegurosPorAnoCivil"
				colvarReqSegurosPorAnoCivil.DataType = DbType.Boolean
				colvarReqSegurosPorAnoCivil.MaxLength = 0
				colvarReqSegurosPorAnoCivil.AutoIncrement = False
				colvarReqSegurosPorAnoCivil.IsNullable = True
				colvarReqSegurosPorAnoCivil.IsPrimaryKey = False
				colvarReqSegurosPorAnoCivil.IsForeignKey = False
				colvarReqSegurosPorAnoCivil.IsReadOnly = False
				schema.Columns.Add(colvarReqSegurosPorAnoCivil)

				' Position 29, Boolean.
				Dim colvarUsaSige2 As New TableSchema.TableColumn(schema)
				colvarUsaSige2.ColumnName = "UsaSige2"
				colvarUsaSige2.DataType = DbType.Boolean
				colvarUsaSige2.MaxLength = 0
				colvarUsaSige2.AutoIncrement = False
				colvarUsaSige2.IsNullable = True
				colvarUsaSige2.IsPrimaryKey = False
				colvarUsaSige2.IsForeignKey = False
				colvarUsaSige2.IsReadOnly = False
				schema.Columns.Add(colvarUsaSige2)

				' Position 30, Boolean.
				Dim colvarUsaSige3 As New TableSchema.TableColumn(schema)
				colvarUsaSige3.ColumnName = "UsaSige3"
				colvarUsaSige3.DataType = DbType.Boolean
				colvarUsaSige3.MaxLength = 0
				colvarUsaSige3.AutoIncrement = False
				colvarUsaSige3.IsNullable = True
				colvarUsaSige3.IsPrimaryKey = False
				colvarUsaSige3.IsForeignKey = False
				colvarUsaSige3.IsReadOnly = False
				schema.Columns.Add(colvarUsaSige3)

				' Position 31, Decimal. Through its property a NULL reads as 0.
				Dim colvarValorSenhaAlimentacao As New TableSchema.TableColumn(schema)
				colvarValorSenhaAlimentacao.ColumnName = "ValorSenhaAlimentacao"
				colvarValorSenhaAlimentacao.DataType = DbType.Decimal
				colvarValorSenhaAlimentacao.MaxLength = 0
				colvarValorSenhaAlimentacao.AutoIncrement = False
				colvarValorSenhaAlimentacao.IsNullable = True
				colvarValorSenhaAlimentacao.IsPrimaryKey = False
				colvarValorSenhaAlimentacao.IsForeignKey = False
				colvarValorSenhaAlimentacao.IsReadOnly = False
				schema.Columns.Add(colvarValorSenhaAlimentacao)

				' Position 32, the last column. A column appended after this block would take
				' index 33 and leave the existing typed-column indices valid.
				Dim colvarWebServiceSigeMunicipio As New TableSchema.TableColumn(schema)
				colvarWebServiceSigeMunicipio.ColumnName = "WebServiceSigeMunicipio"
				colvarWebServiceSigeMunicipio.DataType = DbType.String
				colvarWebServiceSigeMunicipio.MaxLength = 0
				colvarWebServiceSigeMunicipio.AutoIncrement = False
				colvarWebServiceSigeMunicipio.IsNullable = True
				colvarWebServiceSigeMunicipio.IsPrimaryKey = False
				colvarWebServiceSigeMunicipio.IsForeignKey = False
				colvarWebServiceSigeMunicipio.IsReadOnly = False
				schema.Columns.Add(colvarWebServiceSigeMunicipio)

				' Once this is set, the Schema property stops rebuilding and returns this table
				' definition.
				BaseSchema = schema
				' Registers the finished definition under the table name with the same provider
				' used above, so provider-side lookups of "S_Configuracoes" find these 33 columns.
				DataService.Providers("SubSonicProviderSase").AddSchema("S_Configuracoes", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the Schema property rather than BaseSchema, so a query can be created
		''' before any record has been constructed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Key property. The XML attribute follows the property spelling "Pk_Configuracoes", while
		''' the database column is "PK_Configuracoes"; Columns.Pk_Configuracoes holds the database
		''' spelling. It is read as a plain Integer with no HasValue companion, because the column
		''' is not nullable.
		''' </summary>
		<XmlAttribute("Pk_Configuracoes")> _
		Public Property Pk_Configuracoes() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Configuracoes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Configuracoes, value)
			End Set
		End Property

		''' <summary>
		''' Text properties like this one read and write the stored value with no substitute for
		''' NULL, unlike the Boolean, DateTime, Integer and Decimal properties.
		''' </summary>
		<XmlAttribute("BIEscola")> _
		Public Property BIEscola() As String
			Get
				Return GetColumnValue(Of String)(Columns.BIEscola)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.BIEscola, value)
			End Set
		End Property

		''' <summary>
		''' Exposes a nullable Boolean as a plain Boolean. NULL reads as False, so a False result
		''' cannot tell NULL from a stored False; CalculoMapa7ASenhasPorFolhaCofreHasValue makes
		''' that distinction.
		''' </summary>
		<XmlAttribute("CalculoMapa7ASenhasPorFolhaCofre")> _
		Public Property CalculoMapa7ASenhasPorFolhaCofre() As Boolean
			Get
				' Read as Nullable(Of Boolean) so the NULL case can be detected before a result is
				' chosen.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.CalculoMapa7ASenhasPorFolhaCofre)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				' The setter always stores a non-null value. Returning the column to NULL is
				' possible only through the HasValue property below.
				SetColumnValue(Columns.CalculoMapa7ASenhasPorFolhaCofre, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this companion out of serialized XML. The XML therefore carries only the
		''' main attribute, in which a NULL column already appears as False.
		''' </summary>
		<XmlIgnore()> _
		Public Property CalculoMapa7ASenhasPorFolhaCofreHasValue() As Boolean
			Get
				' True exactly when the column holds a non-null value, whether that value is True
				' or False.
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.CalculoMapa7ASenhasPorFolhaCofre) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first so that setting True can leave an existing value
				' untouched.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.CalculoMapa7ASenhasPorFolhaCofre)
				' Setting False clears the column to NULL, whatever it held.
				If Not value Then
					SetColumnValue(Columns.CalculoMapa7ASenhasPorFolhaCofre, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CalculoMapa7ASenhasPorFolhaCofre, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Text, passed straight through to and from the CodEscolaMISI column.
		''' </summary>
		<XmlAttribute("CodEscolaMISI")> _
		Public Property CodEscolaMISI() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodEscolaMISI)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodEscolaMISI, value)
			End Set
		End Property

		''' <summary>
		''' Same pattern as CalculoMapa7ASenhasPorFolhaCofre: NULL reads as False, and the companion
		''' below reports whether a value is really stored.
		''' </summary>
		<XmlAttribute("ColocaNCompromissoDocBolsaMerito")> _
		Public Property ColocaNCompromissoDocBolsaMerito() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ColocaNCompromissoDocBolsaMerito)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ColocaNCompromissoDocBolsaMerito, value)
			End Set
		End Property

		''' <summary>
		''' Companion for position 4. False clears the column to NULL, True fills a NULL with False,
		''' and an existing value is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property ColocaNCompromissoDocBolsaMeritoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ColocaNCompromissoDocBolsaMerito) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ColocaNCompromissoDocBolsaMerito)
				If Not value Then
					SetColumnValue(Columns.ColocaNCompromissoDocBolsaMerito, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ColocaNCompromissoDocBolsaMerito, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Exposes a nullable DateTime as a plain DateTime. NULL reads as 1 January 1900, so that
		''' date doubles as the no-value marker; use DataDevolverComunicadoSASEHasValue when a
		''' stored 1900-01-01 must be told apart from NULL.
		''' </summary>
		<XmlAttribute("DataDevolverComunicadoSASE")> _
		Public Property DataDevolverComunicadoSASE() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDevolverComunicadoSASE)
				If columnValue Is Nothing Then
					' The HasValue setter below uses the same 1900-01-01 to fill a NULL column, so
					' the getter's answer does not change when a NULL is filled.
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Any DateTime is stored as given, including 1900-01-01, which afterwards reads
				' the same as NULL.
				SetColumnValue(Columns.DataDevolverComunicadoSASE, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML. The serialized DateTime attribute carries 1900-01-01 for a NULL column,
		''' not the NULL itself.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataDevolverComunicadoSASEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDevolverComunicadoSASE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDevolverComunicadoSASE)
				' False always clears the column to NULL, even when a real date is stored.
				If Not value Then
					SetColumnValue(Columns.DataDevolverComunicadoSASE, Nothing)
				ElseIf columnValue Is Nothing Then
					' Example: a NULL column set to True now stores 1900-01-01. The getter still
					' returns 1900-01-01, but HasValue now returns True.
					SetColumnValue(Columns.DataDevolverComunicadoSASE, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Text column at position 6, no NULL substitution.
		''' </summary>
		<XmlAttribute("DecretoLeiBolsaMerito")> _
		Public Property DecretoLeiBolsaMerito() As String
			Get
				Return GetColumnValue(Of String)(Columns.DecretoLeiBolsaMerito)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DecretoLeiBolsaMerito, value)
			End Set
		End Property

		''' <summary>
		''' Text column at position 7.
		''' </summary>
		<XmlAttribute("DescricaoDRE")> _
		Public Property DescricaoDRE() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoDRE)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoDRE, value)
			End Set
		End Property

		''' <summary>
		''' Text column at position 8.
		''' </summary>
		<XmlAttribute("DiretorBI")> _
		Public Property DiretorBI() As String
			Get
				Return GetColumnValue(Of String)(Columns.DiretorBI)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DiretorBI, value)
			End Set
		End Property

		''' <summary>
		''' Text column at position 9.
		''' </summary>
		<XmlAttribute("DiretorConcelhoDe")> _
		Public Property DiretorConcelhoDe() As String
			Get
				Return GetColumnValue(Of String)(Columns.DiretorConcelhoDe)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DiretorConcelhoDe, value)
			End Set
		End Property

		''' <summary>
		''' Text column at position 10.
		''' </summary>
		<XmlAttribute("DiretorMorada")> _
		Public Property DiretorMorada() As String
			Get
				Return GetColumnValue(Of String)(Columns.DiretorMorada)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DiretorMorada, value)
			End Set
		End Property

		''' <summary>
		''' Text column at position 11.
		''' </summary>
		<XmlAttribute("DiretorNaturalDe")> _
		Public Property DiretorNaturalDe() As String
			Get
				Return GetColumnValue(Of String)(Columns.DiretorNaturalDe)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DiretorNaturalDe, value)
			End Set
		End Property

		''' <summary>
		''' Text column at position 12.
		''' </summary>
		<XmlAttribute("DiretorNIF")> _
		Public Property DiretorNIF() As String
			Get
				Return GetColumnValue(Of String)(Columns.DiretorNIF)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DiretorNIF, value)
			End Set
		End Property

		''' <summary>
		''' Same date pattern as DataDevolverComunicadoSASE: NULL reads as 1 January 1900 and the
		''' companion below reports the real state.
		''' </summary>
		<XmlAttribute("DiretorValidadeBI")> _
		Public Property DiretorValidadeBI() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DiretorValidadeBI)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DiretorValidadeBI, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiretorValidadeBIHasValue() As Boolean
			Get
				' Only this companion separates a NULL date from a stored 1900-01-01.
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DiretorValidadeBI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DiretorValidadeBI)
				If Not value Then
					SetColumnValue(Columns.DiretorValidadeBI, Nothing)
				ElseIf columnValue Is Nothing Then
					' Filling a NULL column writes 1900-01-01, matching what the getter already
					' returned.
					SetColumnValue(Columns.DiretorValidadeBI, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Text column at position 14.
		''' </summary>
		<XmlAttribute("EnderecoE360")> _
		Public Property EnderecoE360() As String
			Get
				Return GetColumnValue(Of String)(Columns.EnderecoE360)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EnderecoE360, value)
			End Set
		End Property

		''' <summary>
		''' Boolean at position 15 with the NULL-as-False pattern.
		''' </summary>
		<XmlAttribute("EntradaManualProdutos")> _
		Public Property EntradaManualProdutos() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EntradaManualProdutos)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EntradaManualProdutos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property EntradaManualProdutosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EntradaManualProdutos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EntradaManualProdutos)
				If Not value Then
					' False clears the column to NULL; True, handled next, fills only a NULL.
					SetColumnValue(Columns.EntradaManualProdutos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EntradaManualProdutos, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Foreign key to S_Escola, exposed as a plain Integer. NULL reads as 0, and this property
		''' checks nothing about whether a matching school row exists.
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
				' Writing 0 stores a real 0, not NULL. To remove the school link, set
				' Fk_EscolaHasValue to False.
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				' True when the column holds any integer, 0 included; False only for NULL.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					' Filling a NULL column with True stores 0, so the column now holds a real
					' value of 0 rather than NULL.
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean at position 17, NULL read as False.
		''' </summary>
		<XmlAttribute("ImprimeDataRelatorios")> _
		Public Property ImprimeDataRelatorios() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ImprimeDataRelatorios)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ImprimeDataRelatorios, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ImprimeDataRelatoriosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ImprimeDataRelatorios) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ImprimeDataRelatorios)
				If Not value Then
					' False clears to NULL; a NULL column set to True becomes False.
					SetColumnValue(Columns.ImprimeDataRelatorios, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ImprimeDataRelatorios, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Text column at position 18.
		''' </summary>
		<XmlAttribute("LoginE360")> _
		Public Property LoginE360() As String
			Get
				Return GetColumnValue(Of String)(Columns.LoginE360)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.LoginE360, value)
			End Set
		End Property

		''' <summary>
		''' Boolean at position 19, NULL read as False.
		''' </summary>
		<XmlAttribute("NaoImportaEmentasSIGE")> _
		Public Property NaoImportaEmentasSIGE() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NaoImportaEmentasSIGE)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NaoImportaEmentasSIGE, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NaoImportaEmentasSIGEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NaoImportaEmentasSIGE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NaoImportaEmentasSIGE)
				If Not value Then
					' Clearing and filling follow the same rules as the other Boolean companions.
					SetColumnValue(Columns.NaoImportaEmentasSIGE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NaoImportaEmentasSIGE, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Text column at position 20.
		''' </summary>
		<XmlAttribute("NIFEscola")> _
		Public Property NIFEscola() As String
			Get
				Return GetColumnValue(Of String)(Columns.NIFEscola)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NIFEscola, value)
			End Set
		End Property

		''' <summary>
		''' Text column at position 21.
		''' </summary>
		<XmlAttribute("NomeAgrupamentoImpressao")> _
		Public Property NomeAgrupamentoImpressao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeAgrupamentoImpressao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeAgrupamentoImpressao, value)
			End Set
		End Property

		''' <summary>
		''' Text column at position 22.
		''' </summary>
		<XmlAttribute("NomeEscolaImpressao")> _
		Public Property NomeEscolaImpressao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeEscolaImpressao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeEscolaImpressao, value)
			End Set
		End Property

		''' <summary>
		''' Text column at position 23.
		''' </summary>
		<XmlAttribute("NomeEscolaSedeAgrupamentoImpressao")> _
		Public Property NomeEscolaSedeAgrupamentoImpressao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeEscolaSedeAgrupamentoImpressao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeEscolaSedeAgrupamentoImpressao, value)
			End Set
		End Property

		''' <summary>
		''' Text column at position 24.
		''' </summary>
		<XmlAttribute("NomeResponsavelSase")> _
		Public Property NomeResponsavelSase() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeResponsavelSase)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeResponsavelSase, value)
			End Set
		End Property

		''' <summary>
		''' Text column at position 25.
		''' </summary>
		<XmlAttribute("NomeTesoureiro")> _
		Public Property NomeTesoureiro() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeTesoureiro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeTesoureiro, value)
			End Set
		End Property

		''' <summary>
		''' Text column at position 26, read and written like the other text properties.
		''' </summary>
		<XmlAttribute("PasswordE360")> _
		Public Property PasswordE360() As String
			Get
				Return GetColumnValue(Of String)(Columns.PasswordE360)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PasswordE360, value)
			End Set
		End Property

		''' <summary>
		''' An ordinary nullable integer, separate from the Pk_Configuracoes key. NULL reads as 0,
		''' so 0 alone does not show whether the column is set.
		''' </summary>
		<XmlAttribute("Pk_Configuracao")> _
		Public Property Pk_Configuracao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Configuracao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Configuracao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Pk_ConfiguracaoHasValue() As Boolean
			Get
				' Tells a NULL apart from a stored 0 for PK_Configuracao.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Configuracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Configuracao)
				If Not value Then
					SetColumnValue(Columns.Pk_Configuracao, Nothing)
				ElseIf columnValue Is Nothing Then
					' Filling a NULL column with True stores 0.
					SetColumnValue(Columns.Pk_Configuracao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean at position 28, NULL read as False.
		''' </summary>
		<XmlAttribute("ReqSegurosPorAnoCivil")> _
		Public Property ReqSegurosPorAnoCivil() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ReqSegurosPorAnoCivil)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ReqSegurosPorAnoCivil, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ReqSegurosPorAnoCivilHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ReqSegurosPorAnoCivil) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ReqSegurosPorAnoCivil)
				If Not value Then
					SetColumnValue(Columns.ReqSegurosPorAnoCivil, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ReqSegurosPorAnoCivil, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean at position 29, NULL read as False.
		''' </summary>
		<XmlAttribute("UsaSige2")> _
		Public Property UsaSige2() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSige2)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.UsaSige2, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property UsaSige2HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSige2) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSige2)
				If Not value Then
					SetColumnValue(Columns.UsaSige2, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.UsaSige2, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean at position 30, NULL read as False. It is stored independently of UsaSige2;
		''' nothing here ties the two columns together.
		''' </summary>
		<XmlAttribute("UsaSige3")> _
		Public Property UsaSige3() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSige3)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.UsaSige3, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property UsaSige3HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSige3) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSige3)
				If Not value Then
					SetColumnValue(Columns.UsaSige3, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.UsaSige3, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Exposes a nullable Decimal as a plain Decimal. NULL reads as 0, so a zero amount and a
		''' missing amount look the same here.
		''' </summary>
		<XmlAttribute("ValorSenhaAlimentacao")> _
		Public Property ValorSenhaAlimentacao() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorSenhaAlimentacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorSenhaAlimentacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorSenhaAlimentacaoHasValue() As Boolean
			Get
				' The only way to tell a NULL ValorSenhaAlimentacao from a stored 0.
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorSenhaAlimentacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorSenhaAlimentacao)
				If Not value Then
					SetColumnValue(Columns.ValorSenhaAlimentacao, Nothing)
				ElseIf columnValue Is Nothing Then
					' Filling a NULL column with True stores 0, matching what the getter already
					' returned.
					SetColumnValue(Columns.ValorSenhaAlimentacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Text column at position 32, the last property and the last schema column.
		''' </summary>
		<XmlAttribute("WebServiceSigeMunicipio")> _
		Public Property WebServiceSigeMunicipio() As String
			Get
				Return GetColumnValue(Of String)(Columns.WebServiceSigeMunicipio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.WebServiceSigeMunicipio, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed-column accessors return Schema.Columns at the position where GetTableSchema added
		''' each column; 0 here is PK_Configuracoes. Because they go through Schema, the first call
		''' builds the schema if needed.
		''' </summary>
		Public Shared ReadOnly Property Pk_ConfiguracoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property BIEscolaColumn() As TableSchema.TableColumn
			Get
				' Index 1 must remain BIEscola. Each index in this region has to follow the add
				' order in GetTableSchema.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CalculoMapa7ASenhasPorFolhaCofreColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CodEscolaMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ColocaNCompromissoDocBolsaMeritoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DataDevolverComunicadoSASEColumn() As TableSchema.TableColumn
			Get
				' Index 5 is the DateTime column DataDevolverComunicadoSASE.
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property DecretoLeiBolsaMeritoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoDREColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property DiretorBIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property DiretorConcelhoDeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property DiretorMoradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property DiretorNaturalDeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property DiretorNIFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property DiretorValidadeBIColumn() As TableSchema.TableColumn
			Get
				' Index 13 is the DateTime column DiretorValidadeBI.
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property EnderecoE360Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property EntradaManualProdutosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				' Index 16 is FK_Escola, the only column carrying the foreign-key flag and the
				' S_Escola table name.
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property ImprimeDataRelatoriosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property LoginE360Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property NaoImportaEmentasSIGEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property NIFEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property NomeAgrupamentoImpressaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property NomeEscolaImpressaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property NomeEscolaSedeAgrupamentoImpressaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property NomeResponsavelSaseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property NomeTesoureiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property PasswordE360Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_ConfiguracaoColumn() As TableSchema.TableColumn
			Get
				' Index 27 is the ordinary column PK_Configuracao, not the primary key at index 0.
				Return Schema.Columns(27)
			End Get
		End Property

		Public Shared ReadOnly Property ReqSegurosPorAnoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		Public Shared ReadOnly Property UsaSige2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		Public Shared ReadOnly Property UsaSige3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		Public Shared ReadOnly Property ValorSenhaAlimentacaoColumn() As TableSchema.TableColumn
			Get
				' Index 31 is the Decimal column ValorSenhaAlimentacao.
				Return Schema.Columns(31)
			End Get
		End Property

		Public Shared ReadOnly Property WebServiceSigeMunicipioColumn() As TableSchema.TableColumn
			Get
				' Index 32 is the last column added. An index beyond this points past the 33
				' columns defined.
				Return Schema.Columns(32)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings used by every property's GetColumnValue and SetColumnValue call, and
		''' usable as the columnName argument of the loading constructor. Each value must equal the
		''' ColumnName set in GetTableSchema, including case where that differs from the field name.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member. Every other
			''' member here is Shared, so this field meets that rule.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The field is spelled Pk_ but the value keeps the database spelling PK_, matching the
			''' schema.
			''' </summary>
			Public Shared Pk_Configuracoes As String = "PK_Configuracoes"
			Public Shared BIEscola As String = "BIEscola"
			Public Shared CalculoMapa7ASenhasPorFolhaCofre As String = "CalculoMapa7ASenhasPorFolhaCofre"
			Public Shared CodEscolaMISI As String = "CodEscolaMISI"
			Public Shared ColocaNCompromissoDocBolsaMerito As String = "ColocaNCompromissoDocBolsaMerito"
			Public Shared DataDevolverComunicadoSASE As String = "DataDevolverComunicadoSASE"
			Public Shared DecretoLeiBolsaMerito As String = "DecretoLeiBolsaMerito"
			Public Shared DescricaoDRE As String = "DescricaoDRE"
			Public Shared DiretorBI As String = "DiretorBI"
			Public Shared DiretorConcelhoDe As String = "DiretorConcelhoDe"
			Public Shared DiretorMorada As String = "DiretorMorada"
			Public Shared DiretorNaturalDe As String = "DiretorNaturalDe"
			Public Shared DiretorNIF As String = "DiretorNIF"
			Public Shared DiretorValidadeBI As String = "DiretorValidadeBI"
			Public Shared EnderecoE360 As String = "EnderecoE360"
			Public Shared EntradaManualProdutos As String = "EntradaManualProdutos"
			''' <summary>
			''' The field is spelled Fk_ while the value is FK_Escola, as declared in the schema.
			''' </summary>
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared ImprimeDataRelatorios As String = "ImprimeDataRelatorios"
			Public Shared LoginE360 As String = "LoginE360"
			Public Shared NaoImportaEmentasSIGE As String = "NaoImportaEmentasSIGE"
			Public Shared NIFEscola As String = "NIFEscola"
			Public Shared NomeAgrupamentoImpressao As String = "NomeAgrupamentoImpressao"
			Public Shared NomeEscolaImpressao As String = "NomeEscolaImpressao"
			Public Shared NomeEscolaSedeAgrupamentoImpressao As String = "NomeEscolaSedeAgrupamentoImpressao"
			Public Shared NomeResponsavelSase As String = "NomeResponsavelSase"
			Public Shared NomeTesoureiro As String = "NomeTesoureiro"
			Public Shared PasswordE360 As String = "PasswordE360"
			''' <summary>
			''' The value is PK_Configuracao, a different column from PK_Configuracoes above; mixing
			''' up the two names silently targets the other column.
			''' </summary>
			Public Shared Pk_Configuracao As String = "PK_Configuracao"
			Public Shared ReqSegurosPorAnoCivil As String = "ReqSegurosPorAnoCivil"
			Public Shared UsaSige2 As String = "UsaSige2"
			Public Shared UsaSige3 As String = "UsaSige3"
			Public Shared ValorSenhaAlimentacao As String = "ValorSenhaAlimentacao"
			''' <summary>
			''' The last name, matching the column at index 32.
			''' </summary>
			Public Shared WebServiceSigeMunicipio As String = "WebServiceSigeMunicipio"
		End Structure
#End Region
	End Class
End Namespace
