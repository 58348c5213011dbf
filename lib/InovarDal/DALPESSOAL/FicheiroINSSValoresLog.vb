Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the FicheiroINSSValoresLog table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FicheiroINSSValoresLog
		Inherits ActiveRecord(Of FicheiroINSSValoresLog)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Constructor for a new, unsaved row. The shared table definition is built first, so that
		''' SetDefaults and any later column read or write find it. Defaults are applied next.
		''' MarkNew is called last, which sets this instance up as a row that does not yet exist in
		''' the database.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Alternative constructor for a new row that never calls SetDefaults. When
		''' useDatabaseDefaults is True, ForceDefaults runs in its place. When it is False, no
		''' defaults are applied at all before MarkNew. A caller who wants the same starting state
		''' as the parameterless constructor must therefore use that constructor and not pass False
		''' here.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps SetDefaults so that the three constructors that apply defaults all go through one
		''' call. The Boolean constructor is the only one that bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row whose primary key PK_FicheiroINSSValoresLog equals keyID. The
		''' schema is ensured and defaults are set before LoadByKey runs. Unlike the two new-row
		''' constructors, this one does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching a single column against a value. columnName is expected to be a
		''' database column name such as the strings held in Columns. For example,
		''' Columns.Fk_Pessoal holds "FK_Pessoal", not the member name "Fk_Pessoal". Defaults are
		''' set before LoadByParam runs, and MarkNew is not called.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point that every constructor calls and that Schema calls when BaseSchema is
		''' Nothing. It only delegates to GetTableSchema, whose IsSchemaInitialized guard keeps
		''' later calls from rebuilding the definition.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Exposes the table definition to shared callers. If BaseSchema has not been set yet, it
		''' is built on demand. As a result, CreateQuery and every typed column accessor work even
		''' when no instance of the class has been constructed.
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
		''' Builds the in-memory definition of the FicheiroINSSValoresLog table in schema dbo, only
		''' while IsSchemaInitialized is False. The order of the Columns.Add calls fixes each
		''' column's position, from 0 for ModifiedOn to 35 for the key. The typed column accessors
		''' read those positions, so inserting, removing or reordering an Add here shifts every
		''' accessor index after it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name SubSonicProviderPessoal appears twice: here, where the table
				' is created against the provider instance, and in the AddSchema call at the end.
				' Both must name the same provider, or the definition is built for one provider
				' and registered with another.
				Dim schema As New TableSchema.Table("FicheiroINSSValoresLog", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				' The collection starts empty and is filled below with 36 columns. The first 35
				' are nullable data columns and the last is the auto-incremented key.
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Position 0. The non-key columns all share this pattern: nullable, not
				' auto-incremented, not a key, not a foreign key, not read-only. Only ColumnName
				' and DataType vary from one to the next.
				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				' Position 1. Despite the FK prefix in its name, the column is declared with
				' IsForeignKey False, so the schema carries no relation for it. To this class it
				' is a plain nullable Int32.
				Dim colvarFk_FicheiroINSS As New TableSchema.TableColumn(schema)
				colvarFk_FicheiroINSS.ColumnName = "FK_FicheiroINSS"
				colvarFk_FicheiroINSS.DataType = DbType.Int32
				colvarFk_FicheiroINSS.MaxLength = 0
				colvarFk_FicheiroINSS.AutoIncrement = False
				colvarFk_FicheiroINSS.IsNullable = True
				colvarFk_FicheiroINSS.IsPrimaryKey = False
				colvarFk_FicheiroINSS.IsForeignKey = False
				colvarFk_FicheiroINSS.IsReadOnly = False
				schema.Columns.Add(colvarFk_FicheiroINSS)

				' Position 2, a String. MaxLength is 0 here as on every column, strings included,
				' so the schema records no length for TipoLog.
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

				' Position 3, another FK-prefixed nullable Int32 with IsForeignKey False, like
				' FK_FicheiroINSS.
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

				' Position 4. Ano and Mes at position 5 are plain nullable Int32 columns. Nothing
				' in this schema limits the range of values they may hold.
				Dim colvarAno As New TableSchema.TableColumn(schema)
				colvarAno.ColumnName = "Ano"
				colvarAno.DataType = DbType.Int32
				colvarAno.MaxLength = 0
				colvarAno.AutoIncrement = False
				colvarAno.IsNullable = True
				colvarAno.IsPrimaryKey = False
				colvarAno.IsForeignKey = False
				colvarAno.IsReadOnly = False
				schema.Columns.Add(colvarAno)

				Dim colvarMes As New TableSchema.TableColumn(schema)
				colvarMes.ColumnName = "Mes"
				colvarMes.DataType = DbType.Int32
				colvarMes.MaxLength = 0
				colvarMes.AutoIncrement = False
				colvarMes.IsNullable = True
				colvarMes.IsPrimaryKey = False
				colvarMes.IsForeignKey = False
				colvarMes.IsReadOnly = False
				schema.Columns.Add(colvarMes)

				' Position 6, a nullable Int32 with IsForeignKey False.
				Dim colvarFk_FicheiroINSSValores As New TableSchema.TableColumn(schema)
				colvarFk_FicheiroINSSValores.ColumnName = "FK_FicheiroINSSValores"
				colvarFk_FicheiroINSSValores.DataType = DbType.Int32
				colvarFk_FicheiroINSSValores.MaxLength = 0
				colvarFk_FicheiroINSSValores.AutoIncrement = False
				colvarFk_FicheiroINSSValores.IsNullable = True
				colvarFk_FicheiroINSSValores.IsPrimaryKey = False
				colvarFk_FicheiroINSSValores.IsForeignKey = False
				colvarFk_FicheiroINSSValores.IsReadOnly = False
				schema.Columns.Add(colvarFk_FicheiroINSSValores)

				' Position 7, a nullable Int32 with IsForeignKey False, like the other FK-prefixed
				' columns.
				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

				' Positions 8 and 9 are Strings. Position 10, NumeroProcesso, is an Int32 even
				' though NumeroINSS beside it is a String.
				Dim colvarNomeBeneficiario As New TableSchema.TableColumn(schema)
				colvarNomeBeneficiario.ColumnName = "NomeBeneficiario"
				colvarNomeBeneficiario.DataType = DbType.String
				colvarNomeBeneficiario.MaxLength = 0
				colvarNomeBeneficiario.AutoIncrement = False
				colvarNomeBeneficiario.IsNullable = True
				colvarNomeBeneficiario.IsPrimaryKey = False
				colvarNomeBeneficiario.IsForeignKey = False
				colvarNomeBeneficiario.IsReadOnly = False
				schema.Columns.Add(colvarNomeBeneficiario)

				Dim colvarNumeroINSS As New TableSchema.TableColumn(schema)
				colvarNumeroINSS.ColumnName = "NumeroINSS"
				colvarNumeroINSS.DataType = DbType.String
				colvarNumeroINSS.MaxLength = 0
				colvarNumeroINSS.AutoIncrement = False
				colvarNumeroINSS.IsNullable = True
				colvarNumeroINSS.IsPrimaryKey = False
				colvarNumeroINSS.IsForeignKey = False
				colvarNumeroINSS.IsReadOnly = False
				schema.Columns.Add(colvarNumeroINSS)

				' Position 10. Its Int32 type means the property below maps NULL to 0, unlike the
				' two String columns before it, which pass NULL through as Nothing.
				Dim colvarNumeroProcesso As New TableSchema.TableColumn(schema)
				colvarNumeroProcesso.ColumnName = "NumeroProcesso"
				colvarNumeroProcesso.DataType = DbType.Int32
				colvarNumeroProcesso.MaxLength = 0
				colvarNumeroProcesso.AutoIncrement = False
				colvarNumeroProcesso.IsNullable = True
				colvarNumeroProcesso.IsPrimaryKey = False
				colvarNumeroProcesso.IsForeignKey = False
				colvarNumeroProcesso.IsReadOnly = False
				schema.Columns.Add(colvarNumeroProcesso)

				' Position 11 opens a block of twelve columns suffixed Inicial, covering positions
				' 11 to 22. Positions 23 to 34 repeat the same twelve data types in the same order
				' without the suffix. For example, NumeroDiasInicial at 11 and NumeroDias at 23
				' are both Double.
				Dim colvarNumeroDiasInicial As New TableSchema.TableColumn(schema)
				colvarNumeroDiasInicial.ColumnName = "NumeroDiasInicial"
				colvarNumeroDiasInicial.DataType = DbType.Double
				colvarNumeroDiasInicial.MaxLength = 0
				colvarNumeroDiasInicial.AutoIncrement = False
				colvarNumeroDiasInicial.IsNullable = True
				colvarNumeroDiasInicial.IsPrimaryKey = False
				colvarNumeroDiasInicial.IsForeignKey = False
				colvarNumeroDiasInicial.IsReadOnly = False
				schema.Columns.Add(colvarNumeroDiasInicial)

				' Position 12, a Double, paired by type and position with ValorRemuneracao at 24.
				Dim colvarValorRemuneracaoInicial As New TableSchema.TableColumn(schema)
				colvarValorRemuneracaoInicial.ColumnName = "ValorRemuneracaoInicial"
				colvarValorRemuneracaoInicial.DataType = DbType.Double
				colvarValorRemuneracaoInicial.MaxLength = 0
				colvarValorRemuneracaoInicial.AutoIncrement = False
				colvarValorRemuneracaoInicial.IsNullable = True
				colvarValorRemuneracaoInicial.IsPrimaryKey = False
				colvarValorRemuneracaoInicial.IsForeignKey = False
				colvarValorRemuneracaoInicial.IsReadOnly = False
				schema.Columns.Add(colvarValorRemuneracaoInicial)

				' Position 13, a Double, paired with ValorComisaoBonus at 25. The name is spelled
				' Comisao in both the column and the property.
				Dim colvarValorComisaoBonusInicial As New TableSchema.TableColumn(schema)
				colvarValorComisaoBonusInicial.ColumnName = "ValorComisaoBonusInicial"
				colvarValorComisaoBonusInicial.DataType = DbType.Double
				colvarValorComisaoBonusInicial.MaxLength = 0
				colvarValorComisaoBonusInicial.AutoIncrement = False
				colvarValorComisaoBonusInicial.IsNullable = True
				colvarValorComisaoBonusInicial.IsPrimaryKey = False
				colvarValorComisaoBonusInicial.IsForeignKey = False
				colvarValorComisaoBonusInicial.IsReadOnly = False
				schema.Columns.Add(colvarValorComisaoBonusInicial)

				' Position 14, a Double, paired with ValorSubFerias at 26.
				Dim colvarValorSubFeriasInicial As New TableSchema.TableColumn(schema)
				colvarValorSubFeriasInicial.ColumnName = "ValorSubFeriasInicial"
				colvarValorSubFeriasInicial.DataType = DbType.Double
				colvarValorSubFeriasInicial.MaxLength = 0
				colvarValorSubFeriasInicial.AutoIncrement = False
				colvarValorSubFeriasInicial.IsNullable = True
				colvarValorSubFeriasInicial.IsPrimaryKey = False
				colvarValorSubFeriasInicial.IsForeignKey = False
				colvarValorSubFeriasInicial.IsReadOnly = False
				schema.Columns.Add(colvarValorSubFeriasInicial)

				' Position 15, an Int32. It is followed by a DateTime at 16; their unsuffixed
				' counterparts sit at 27 and 28 with the same types.
				Dim colvarTipoEventoInicial As New TableSchema.TableColumn(schema)
				colvarTipoEventoInicial.ColumnName = "TipoEventoInicial"
				colvarTipoEventoInicial.DataType = DbType.Int32
				colvarTipoEventoInicial.MaxLength = 0
				colvarTipoEventoInicial.AutoIncrement = False
				colvarTipoEventoInicial.IsNullable = True
				colvarTipoEventoInicial.IsPrimaryKey = False
				colvarTipoEventoInicial.IsForeignKey = False
				colvarTipoEventoInicial.IsReadOnly = False
				schema.Columns.Add(colvarTipoEventoInicial)

				Dim colvarDataEventoInicial As New TableSchema.TableColumn(schema)
				colvarDataEventoInicial.ColumnName = "DataEventoInicial"
				colvarDataEventoInicial.DataType = DbType.DateTime
				colvarDataEventoInicial.MaxLength = 0
				colvarDataEventoInicial.AutoIncrement = False
				colvarDataEventoInicial.IsNullable = True
				colvarDataEventoInicial.IsPrimaryKey = False
				colvarDataEventoInicial.IsForeignKey = False
				colvarDataEventoInicial.IsReadOnly = False
				schema.Columns.Add(colvarDataEventoInicial)

				' Positions 17 and 18 are the only two Strings in the Inicial block. Their
				' counterparts Observacoes and Categoria sit at 29 and 30.
				Dim colvarObservacoesInicial As New TableSchema.TableColumn(schema)
				colvarObservacoesInicial.ColumnName = "ObservacoesInicial"
				colvarObservacoesInicial.DataType = DbType.String
				colvarObservacoesInicial.MaxLength = 0
				colvarObservacoesInicial.AutoIncrement = False
				colvarObservacoesInicial.IsNullable = True
				colvarObservacoesInicial.IsPrimaryKey = False
				colvarObservacoesInicial.IsForeignKey = False
				colvarObservacoesInicial.IsReadOnly = False
				schema.Columns.Add(colvarObservacoesInicial)

				Dim colvarCategoriaInicial As New TableSchema.TableColumn(schema)
				colvarCategoriaInicial.ColumnName = "CategoriaInicial"
				colvarCategoriaInicial.DataType = DbType.String
				colvarCategoriaInicial.MaxLength = 0
				colvarCategoriaInicial.AutoIncrement = False
				colvarCategoriaInicial.IsNullable = True
				colvarCategoriaInicial.IsPrimaryKey = False
				colvarCategoriaInicial.IsForeignKey = False
				colvarCategoriaInicial.IsReadOnly = False
				schema.Columns.Add(colvarCategoriaInicial)

				' Positions 19 and 20 are Doubles, paired with TaxaFuncionario at 31 and
				' TaxaEntidade at 32.
				Dim colvarTaxaFuncionarioInicial As New TableSchema.TableColumn(schema)
				colvarTaxaFuncionarioInicial.ColumnName = "TaxaFuncionarioInicial"
				colvarTaxaFuncionarioInicial.DataType = DbType.Double
				colvarTaxaFuncionarioInicial.MaxLength = 0
				colvarTaxaFuncionarioInicial.AutoIncrement = False
				colvarTaxaFuncionarioInicial.IsNullable = True
				colvarTaxaFuncionarioInicial.IsPrimaryKey = False
				colvarTaxaFuncionarioInicial.IsForeignKey = False
				colvarTaxaFuncionarioInicial.IsReadOnly = False
				schema.Columns.Add(colvarTaxaFuncionarioInicial)

				Dim colvarTaxaEntidadeInicial As New TableSchema.TableColumn(schema)
				colvarTaxaEntidadeInicial.ColumnName = "TaxaEntidadeInicial"
				colvarTaxaEntidadeInicial.DataType = DbType.Double
				colvarTaxaEntidadeInicial.MaxLength = 0
				colvarTaxaEntidadeInicial.AutoIncrement = False
				colvarTaxaEntidadeInicial.IsNullable = True
				colvarTaxaEntidadeInicial.IsPrimaryKey = False
				colvarTaxaEntidadeInicial.IsForeignKey = False
				colvarTaxaEntidadeInicial.IsReadOnly = False
				schema.Columns.Add(colvarTaxaEntidadeInicial)

				' Positions 21 and 22 use the shortened names ValorDescontoFuncInicial and
				' ValorDescontoEntInicial. Their counterparts at 33 and 34 are spelled
				' ValorDescontoFuncionario and ValorDescontoEntidade. Code that derives one name
				' from the other by adding or removing Inicial will not find these two pairs.
				Dim colvarValorDescontoFuncInicial As New TableSchema.TableColumn(schema)
				colvarValorDescontoFuncInicial.ColumnName = "ValorDescontoFuncInicial"
				colvarValorDescontoFuncInicial.DataType = DbType.Double
				colvarValorDescontoFuncInicial.MaxLength = 0
				colvarValorDescontoFuncInicial.AutoIncrement = False
				colvarValorDescontoFuncInicial.IsNullable = True
				colvarValorDescontoFuncInicial.IsPrimaryKey = False
				colvarValorDescontoFuncInicial.IsForeignKey = False
				colvarValorDescontoFuncInicial.IsReadOnly = False
				schema.Columns.Add(colvarValorDescontoFuncInicial)

				Dim colvarValorDescontoEntInicial As New TableSchema.TableColumn(schema)
				colvarValorDescontoEntInicial.ColumnName = "ValorDescontoEntInicial"
				colvarValorDescontoEntInicial.DataType = DbType.Double
				colvarValorDescontoEntInicial.MaxLength = 0
				colvarValorDescontoEntInicial.AutoIncrement = False
				colvarValorDescontoEntInicial.IsNullable = True
				colvarValorDescontoEntInicial.IsPrimaryKey = False
				colvarValorDescontoEntInicial.IsForeignKey = False
				colvarValorDescontoEntInicial.IsReadOnly = False
				schema.Columns.Add(colvarValorDescontoEntInicial)

				' Position 23 opens the unsuffixed block. It mirrors positions 11 to 22 one for
				' one in data type.
				Dim colvarNumeroDias As New TableSchema.TableColumn(schema)
				colvarNumeroDias.ColumnName = "NumeroDias"
				colvarNumeroDias.DataType = DbType.Double
				colvarNumeroDias.MaxLength = 0
				colvarNumeroDias.AutoIncrement = False
				colvarNumeroDias.IsNullable = True
				colvarNumeroDias.IsPrimaryKey = False
				colvarNumeroDias.IsForeignKey = False
				colvarNumeroDias.IsReadOnly = False
				schema.Columns.Add(colvarNumeroDias)

				Dim colvarValorRemuneracao As New TableSchema.TableColumn(schema)
				colvarValorRemuneracao.ColumnName = "ValorRemuneracao"
				colvarValorRemuneracao.DataType = DbType.Double
				colvarValorRemuneracao.MaxLength = 0
				colvarValorRemuneracao.AutoIncrement = False
				colvarValorRemuneracao.IsNullable = True
				colvarValorRemuneracao.IsPrimaryKey = False
				colvarValorRemuneracao.IsForeignKey = False
				colvarValorRemuneracao.IsReadOnly = False
				schema.Columns.Add(colvarValorRemuneracao)

				Dim colvarValorComisaoBonus As New TableSchema.TableColumn(schema)
				colvarValorComisaoBonus.ColumnName = "ValorComisaoBonus"
				colvarValorComisaoBonus.DataType = DbType.Double
				colvarValorComisaoBonus.MaxLength = 0
				colvarValorComisaoBonus.AutoIncrement = False
				colvarValorComisaoBonus.IsNullable = True
				colvarValorComisaoBonus.IsPrimaryKey = False
				colvarValorComisaoBonus.IsForeignKey = False
				colvarValorComisaoBonus.IsReadOnly = False
				schema.Columns.Add(colvarValorComisaoBonus)

				Dim colvarValorSubFerias As New TableSchema.TableColumn(schema)
				colvarValorSubFerias.ColumnName = "ValorSubFerias"
				colvarValorSubFerias.DataType = DbType.Double
				colvarValorSubFerias.MaxLength = 0
				colvarValorSubFerias.AutoIncrement = False
				colvarValorSubFerias.IsNullable = True
				colvarValorSubFerias.IsPrimaryKey = False
				colvarValorSubFerias.IsForeignKey = False
				colvarValorSubFerias.IsReadOnly = False
				schema.Columns.Add(colvarValorSubFerias)

				' Position 27, an Int32, mirroring TipoEventoInicial at 15.
				Dim colvarTipoEvento As New TableSchema.TableColumn(schema)
				colvarTipoEvento.ColumnName = "TipoEvento"
				colvarTipoEvento.DataType = DbType.Int32
				colvarTipoEvento.MaxLength = 0
				colvarTipoEvento.AutoIncrement = False
				colvarTipoEvento.IsNullable = True
				colvarTipoEvento.IsPrimaryKey = False
				colvarTipoEvento.IsForeignKey = False
				colvarTipoEvento.IsReadOnly = False
				schema.Columns.Add(colvarTipoEvento)

				' Position 28, a DateTime, mirroring DataEventoInicial at 16. Its property uses
				' the same 1900-01-01 sentinel.
				Dim colvarDataEvento As New TableSchema.TableColumn(schema)
				colvarDataEvento.ColumnName = "DataEvento"
				colvarDataEvento.DataType = DbType.DateTime
				colvarDataEvento.MaxLength = 0
				colvarDataEvento.AutoIncrement = False
				colvarDataEvento.IsNullable = True
				colvarDataEvento.IsPrimaryKey = False
				colvarDataEvento.IsForeignKey = False
				colvarDataEvento.IsReadOnly = False
				schema.Columns.Add(colvarDataEvento)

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

				Dim colvarCategoria As New TableSchema.TableColumn(schema)
				colvarCategoria.ColumnName = "Categoria"
				colvarCategoria.DataType = DbType.String
				colvarCategoria.MaxLength = 0
				colvarCategoria.AutoIncrement = False
				colvarCategoria.IsNullable = True
				colvarCategoria.IsPrimaryKey = False
				colvarCategoria.IsForeignKey = False
				colvarCategoria.IsReadOnly = False
				schema.Columns.Add(colvarCategoria)

				Dim colvarTaxaFuncionario As New TableSchema.TableColumn(schema)
				colvarTaxaFuncionario.ColumnName = "TaxaFuncionario"
				colvarTaxaFuncionario.DataType = DbType.Double
				colvarTaxaFuncionario.MaxLength = 0
				colvarTaxaFuncionario.AutoIncrement = False
				colvarTaxaFuncionario.IsNullable = True
				colvarTaxaFuncionario.IsPrimaryKey = False
				colvarTaxaFuncionario.IsForeignKey = False
				colvarTaxaFuncionario.IsReadOnly = False
				schema.Columns.Add(colvarTaxaFuncionario)

				Dim colvarTaxaEntidade As New TableSchema.TableColumn(schema)
				colvarTaxaEntidade.ColumnName = "TaxaEntidade"
				colvarTaxaEntidade.DataType = DbType.Double
				colvarTaxaEntidade.MaxLength = 0
				colvarTaxaEntidade.AutoIncrement = False
				colvarTaxaEntidade.IsNullable = True
				colvarTaxaEntidade.IsPrimaryKey = False
				colvarTaxaEntidade.IsForeignKey = False
				colvarTaxaEntidade.IsReadOnly = False
				schema.Columns.Add(colvarTaxaEntidade)

				' Positions 33 and 34 are Doubles that close the data columns. The key is added
				' after them.
				Dim colvarValorDescontoFuncionario As New TableSchema.TableColumn(schema)
				colvarValorDescontoFuncionario.ColumnName = "ValorDescontoFuncionario"
				colvarValorDescontoFuncionario.DataType = DbType.Double
				colvarValorDescontoFuncionario.MaxLength = 0
				colvarValorDescontoFuncionario.AutoIncrement = False
				colvarValorDescontoFuncionario.IsNullable = True
				colvarValorDescontoFuncionario.IsPrimaryKey = False
				colvarValorDescontoFuncionario.IsForeignKey = False
				colvarValorDescontoFuncionario.IsReadOnly = False
				schema.Columns.Add(colvarValorDescontoFuncionario)

				Dim colvarValorDescontoEntidade As New TableSchema.TableColumn(schema)
				colvarValorDescontoEntidade.ColumnName = "ValorDescontoEntidade"
				colvarValorDescontoEntidade.DataType = DbType.Double
				colvarValorDescontoEntidade.MaxLength = 0
				colvarValorDescontoEntidade.AutoIncrement = False
				colvarValorDescontoEntidade.IsNullable = True
				colvarValorDescontoEntidade.IsPrimaryKey = False
				colvarValorDescontoEntidade.IsForeignKey = False
				colvarValorDescontoEntidade.IsReadOnly = False
				schema.Columns.Add(colvarValorDescontoEntidade)

				' Position 35, the last column added. It is the only non-nullable column and the
				' only primary key, and it is marked auto-increment, so its value is expected to
				' come from the database on insert. LoadByKey in the keyID constructor matches
				' against this column.
				Dim colvarPk_FicheiroINSSValoresLog As New TableSchema.TableColumn(schema)
				colvarPk_FicheiroINSSValoresLog.ColumnName = "PK_FicheiroINSSValoresLog"
				colvarPk_FicheiroINSSValoresLog.DataType = DbType.Int32
				colvarPk_FicheiroINSSValoresLog.MaxLength = 0
				colvarPk_FicheiroINSSValoresLog.AutoIncrement = True
				colvarPk_FicheiroINSSValoresLog.IsNullable = False
				colvarPk_FicheiroINSSValoresLog.IsPrimaryKey = True
				colvarPk_FicheiroINSSValoresLog.IsForeignKey = False
				colvarPk_FicheiroINSSValoresLog.IsReadOnly = False
				schema.Columns.Add(colvarPk_FicheiroINSSValoresLog)

				' BaseSchema is the value Schema returns and the value Schema tests for Nothing
				' before it rebuilds. The definition is also registered with the provider under
				' the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("FicheiroINSSValoresLog", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new query bound to this table. Reading Schema here builds the definition first
		''' if it has not been built yet, so no instance is needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Maps a nullable DateTime column to a non-nullable DateTime. A NULL in the column is
		''' returned as 1 January 1900, so through this getter a NULL cannot be told apart from a
		''' stored 1900-01-01; ModifiedOnHasValue makes that distinction. The setter always stores a
		''' real DateTime, so after any assignment ModifiedOnHasValue reads True.
		''' </summary>
		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		''' <summary>
		''' Companion flag for ModifiedOn, excluded from XML. Reading it checks the raw column for
		''' NULL. Setting False writes NULL. Setting True writes 1900-01-01 only when the column is
		''' currently NULL and leaves an existing date untouched. Setting True therefore never
		''' overwrites a real value.
		''' </summary>
		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-sentinel rule as ModifiedOn, with 0 as the sentinel. The XML attribute name
		''' is the member name Fk_FicheiroINSS, while the database column name, held in
		''' Columns.Fk_FicheiroINSS, is FK_FicheiroINSS.
		''' </summary>
		<XmlAttribute("Fk_FicheiroINSS")> _
		Public Property Fk_FicheiroINSS() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroINSS)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FicheiroINSS, value)
			End Set
		End Property

		''' <summary>
		''' Worked case: with the column NULL, Fk_FicheiroINSS reads 0 and this flag reads False.
		''' Setting the flag True stores 0, after which the property still reads 0 but the flag
		''' reads True. Setting it True a second time leaves that 0 in place. Setting it False
		''' restores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FicheiroINSSHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroINSS) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroINSS)
				If Not value Then
					SetColumnValue(Columns.Fk_FicheiroINSS, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FicheiroINSS, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns get neither a sentinel nor a HasValue companion. The getter passes the
		''' stored value through unchanged, so a NULL column reads as Nothing and callers must check
		''' for that themselves.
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
		''' Nullable Int32 exposed as Integer with 0 for NULL. A stored 0 and a NULL both read as 0
		''' here; Fk_EscolaHasValue tells them apart.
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

		''' <summary>
		''' XmlIgnore keeps this flag out of serialized output. Writing False clears the column to
		''' NULL; writing True fills in 0 only when the column was NULL.
		''' </summary>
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
		''' Integer view of the nullable Ano column, returning 0 for NULL. Assigning any value, 0
		''' included, stores it as non-NULL.
		''' </summary>
		<XmlAttribute("Ano")> _
		Public Property Ano() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ano, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ano. True reports a stored value, even a stored 0. Setting it True on a NULL
		''' column makes the stored value 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If Not value Then
					SetColumnValue(Columns.Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ano, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same pattern as Ano: NULL reads as 0 and the setter always writes a non-NULL Integer.
		''' </summary>
		<XmlAttribute("Mes")> _
		Public Property Mes() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Mes, value)
			End Set
		End Property

		''' <summary>
		''' Distinguishes a NULL Mes from a stored 0. Setting False writes NULL and setting True on
		''' a NULL column writes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property MesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Mes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If Not value Then
					SetColumnValue(Columns.Mes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of FK_FicheiroINSSValores, with 0 standing for NULL. Since the HasValue
		''' flags are excluded from XML, a NULL column is written out as 0, and reading that XML
		''' back assigns 0 through this setter, leaving the column non-NULL.
		''' </summary>
		<XmlAttribute("Fk_FicheiroINSSValores")> _
		Public Property Fk_FicheiroINSSValores() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroINSSValores)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FicheiroINSSValores, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Fk_FicheiroINSSValores. The read that precedes the branch is used only when the
		''' flag is being set True, to avoid replacing a value that is already stored.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FicheiroINSSValoresHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroINSSValores) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroINSSValores)
				If Not value Then
					SetColumnValue(Columns.Fk_FicheiroINSSValores, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FicheiroINSSValores, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of FK_Pessoal, returning 0 for NULL. Its column name string, "FK_Pessoal",
		''' is also usable with the columnName constructor.
		''' </summary>
		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Fk_Pessoal, following the same False-to-NULL and True-to-0-if-NULL rule as the
		''' other Integer flags.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough: NULL reads as Nothing, and assigning Nothing writes it back as is,
		''' with no conversion to an empty string in this class.
		''' </summary>
		<XmlAttribute("NomeBeneficiario")> _
		Public Property NomeBeneficiario() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeBeneficiario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeBeneficiario, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough like NomeBeneficiario. No HasValue flag exists; a Nothing result is
		''' the NULL check.
		''' </summary>
		<XmlAttribute("NumeroINSS")> _
		Public Property NumeroINSS() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumeroINSS)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumeroINSS, value)
			End Set
		End Property

		''' <summary>
		''' Integer view of NumeroProcesso, returning 0 for NULL. Unlike the neighbouring
		''' NumeroINSS, this column is numeric.
		''' </summary>
		<XmlAttribute("NumeroProcesso")> _
		Public Property NumeroProcesso() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroProcesso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroProcesso, value)
			End Set
		End Property

		''' <summary>
		''' Flag for NumeroProcesso. Setting True on a NULL column stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroProcessoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroProcesso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroProcesso)
				If Not value Then
					SetColumnValue(Columns.NumeroProcesso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroProcesso, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double columns use 0 as their sentinel. For example, a NULL NumeroDiasInicial and a
		''' stored 0.0 both read 0.0 here, and only NumeroDiasInicialHasValue separates them.
		''' </summary>
		<XmlAttribute("NumeroDiasInicial")> _
		Public Property NumeroDiasInicial() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDiasInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.NumeroDiasInicial, value)
			End Set
		End Property

		''' <summary>
		''' Flag for NumeroDiasInicial. Setting True on a NULL column stores 0, which the Double
		''' column receives as 0.0.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroDiasInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDiasInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDiasInicial)
				If Not value Then
					SetColumnValue(Columns.NumeroDiasInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroDiasInicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double view of ValorRemuneracaoInicial, returning 0 for NULL. It pairs by type with
		''' ValorRemuneracao.
		''' </summary>
		<XmlAttribute("ValorRemuneracaoInicial")> _
		Public Property ValorRemuneracaoInicial() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorRemuneracaoInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorRemuneracaoInicial, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ValorRemuneracaoInicial. Clearing it with False writes NULL, and the property
		''' then reads 0 again.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorRemuneracaoInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorRemuneracaoInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorRemuneracaoInicial)
				If Not value Then
					SetColumnValue(Columns.ValorRemuneracaoInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorRemuneracaoInicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double view of ValorComisaoBonusInicial, with 0 for NULL.
		''' </summary>
		<XmlAttribute("ValorComisaoBonusInicial")> _
		Public Property ValorComisaoBonusInicial() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorComisaoBonusInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorComisaoBonusInicial, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ValorComisaoBonusInicial, with the same set and clear rules as the other Double
		''' flags.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorComisaoBonusInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorComisaoBonusInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorComisaoBonusInicial)
				If Not value Then
					SetColumnValue(Columns.ValorComisaoBonusInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorComisaoBonusInicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double view of ValorSubFeriasInicial, with 0 for NULL.
		''' </summary>
		<XmlAttribute("ValorSubFeriasInicial")> _
		Public Property ValorSubFeriasInicial() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorSubFeriasInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorSubFeriasInicial, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ValorSubFeriasInicial. Setting True keeps a stored value and fills 0 only into
		''' a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorSubFeriasInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorSubFeriasInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorSubFeriasInicial)
				If Not value Then
					SetColumnValue(Columns.ValorSubFeriasInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorSubFeriasInicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of TipoEventoInicial, returning 0 for NULL. No value set is enforced here;
		''' any Integer can be stored.
		''' </summary>
		<XmlAttribute("TipoEventoInicial")> _
		Public Property TipoEventoInicial() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEventoInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TipoEventoInicial, value)
			End Set
		End Property

		''' <summary>
		''' Flag for TipoEventoInicial. Setting True on a NULL column stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoEventoInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEventoInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEventoInicial)
				If Not value Then
					SetColumnValue(Columns.TipoEventoInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoEventoInicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime view of DataEventoInicial using the 1900-01-01 sentinel, the same one
		''' ModifiedOn and DataEvento use.
		''' </summary>
		<XmlAttribute("DataEventoInicial")> _
		Public Property DataEventoInicial() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEventoInicial)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataEventoInicial, value)
			End Set
		End Property

		''' <summary>
		''' Flag for DataEventoInicial. Setting True on a NULL column stores 1900-01-01, not the
		''' current date.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataEventoInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEventoInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEventoInicial)
				If Not value Then
					SetColumnValue(Columns.DataEventoInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataEventoInicial, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough with no sentinel; NULL reads as Nothing.
		''' </summary>
		<XmlAttribute("ObservacoesInicial")> _
		Public Property ObservacoesInicial() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObservacoesInicial)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObservacoesInicial, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough paired with Categoria at the unsuffixed end of the table.
		''' </summary>
		<XmlAttribute("CategoriaInicial")> _
		Public Property CategoriaInicial() As String
			Get
				Return GetColumnValue(Of String)(Columns.CategoriaInicial)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CategoriaInicial, value)
			End Set
		End Property

		''' <summary>
		''' Double view of TaxaFuncionarioInicial, with 0 for NULL. No rate range is checked here.
		''' </summary>
		<XmlAttribute("TaxaFuncionarioInicial")> _
		Public Property TaxaFuncionarioInicial() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaFuncionarioInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaFuncionarioInicial, value)
			End Set
		End Property

		''' <summary>
		''' Flag for TaxaFuncionarioInicial. Setting False writes NULL; setting True stores 0 only
		''' if the column was NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property TaxaFuncionarioInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaFuncionarioInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaFuncionarioInicial)
				If Not value Then
					SetColumnValue(Columns.TaxaFuncionarioInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaFuncionarioInicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double view of TaxaEntidadeInicial, with 0 for NULL.
		''' </summary>
		<XmlAttribute("TaxaEntidadeInicial")> _
		Public Property TaxaEntidadeInicial() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidadeInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaEntidadeInicial, value)
			End Set
		End Property

		''' <summary>
		''' Flag for TaxaEntidadeInicial, following the same rules as
		''' TaxaFuncionarioInicialHasValue.
		''' </summary>
		<XmlIgnore()> _
		Public Property TaxaEntidadeInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidadeInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidadeInicial)
				If Not value Then
					SetColumnValue(Columns.TaxaEntidadeInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaEntidadeInicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double view of ValorDescontoFuncInicial, with 0 for NULL. Its counterpart property is
		''' named ValorDescontoFuncionario, not ValorDescontoFunc.
		''' </summary>
		<XmlAttribute("ValorDescontoFuncInicial")> _
		Public Property ValorDescontoFuncInicial() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoFuncInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDescontoFuncInicial, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ValorDescontoFuncInicial. Setting True on a NULL column stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorDescontoFuncInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoFuncInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoFuncInicial)
				If Not value Then
					SetColumnValue(Columns.ValorDescontoFuncInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDescontoFuncInicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double view of ValorDescontoEntInicial, with 0 for NULL. Its counterpart property is
		''' named ValorDescontoEntidade.
		''' </summary>
		<XmlAttribute("ValorDescontoEntInicial")> _
		Public Property ValorDescontoEntInicial() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoEntInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDescontoEntInicial, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ValorDescontoEntInicial, the last flag of the Inicial block.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorDescontoEntInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoEntInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoEntInicial)
				If Not value Then
					SetColumnValue(Columns.ValorDescontoEntInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDescontoEntInicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' First property of the unsuffixed block. It is a Double with 0 for NULL, mirroring
		''' NumeroDiasInicial.
		''' </summary>
		<XmlAttribute("NumeroDias")> _
		Public Property NumeroDias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.NumeroDias, value)
			End Set
		End Property

		''' <summary>
		''' Flag for NumeroDias. Setting True on a NULL column stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroDiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDias)
				If Not value Then
					SetColumnValue(Columns.NumeroDias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroDias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double view of ValorRemuneracao, with 0 for NULL.
		''' </summary>
		<XmlAttribute("ValorRemuneracao")> _
		Public Property ValorRemuneracao() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorRemuneracao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorRemuneracao, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ValorRemuneracao, with the same rules as ValorRemuneracaoInicialHasValue.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorRemuneracaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorRemuneracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorRemuneracao)
				If Not value Then
					SetColumnValue(Columns.ValorRemuneracao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorRemuneracao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double view of ValorComisaoBonus, with 0 for NULL.
		''' </summary>
		<XmlAttribute("ValorComisaoBonus")> _
		Public Property ValorComisaoBonus() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorComisaoBonus)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorComisaoBonus, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ValorComisaoBonus. Setting False writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorComisaoBonusHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorComisaoBonus) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorComisaoBonus)
				If Not value Then
					SetColumnValue(Columns.ValorComisaoBonus, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorComisaoBonus, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double view of ValorSubFerias, with 0 for NULL.
		''' </summary>
		<XmlAttribute("ValorSubFerias")> _
		Public Property ValorSubFerias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorSubFerias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorSubFerias, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ValorSubFerias. Setting True leaves an existing value unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorSubFeriasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorSubFerias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorSubFerias)
				If Not value Then
					SetColumnValue(Columns.ValorSubFerias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorSubFerias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of TipoEvento, returning 0 for NULL, so a stored code of 0 and a NULL look
		''' the same through this getter.
		''' </summary>
		<XmlAttribute("TipoEvento")> _
		Public Property TipoEvento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEvento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TipoEvento, value)
			End Set
		End Property

		''' <summary>
		''' Flag for TipoEvento, the only way to tell a NULL from a stored 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoEventoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEvento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEvento)
				If Not value Then
					SetColumnValue(Columns.TipoEvento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoEvento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime view of DataEvento, returning 1900-01-01 for NULL.
		''' </summary>
		<XmlAttribute("DataEvento")> _
		Public Property DataEvento() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEvento)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataEvento, value)
			End Set
		End Property

		''' <summary>
		''' Flag for DataEvento. Setting True on a NULL column stores 1900-01-01.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataEventoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEvento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEvento)
				If Not value Then
					SetColumnValue(Columns.DataEvento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataEvento, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough; NULL reads as Nothing.
		''' </summary>
		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough, paired with CategoriaInicial.
		''' </summary>
		<XmlAttribute("Categoria")> _
		Public Property Categoria() As String
			Get
				Return GetColumnValue(Of String)(Columns.Categoria)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Categoria, value)
			End Set
		End Property

		''' <summary>
		''' Double view of TaxaFuncionario, with 0 for NULL.
		''' </summary>
		<XmlAttribute("TaxaFuncionario")> _
		Public Property TaxaFuncionario() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaFuncionario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaFuncionario, value)
			End Set
		End Property

		''' <summary>
		''' Flag for TaxaFuncionario, following the standard False-to-NULL and True-to-0-if-NULL
		''' rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property TaxaFuncionarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaFuncionario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaFuncionario)
				If Not value Then
					SetColumnValue(Columns.TaxaFuncionario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaFuncionario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double view of TaxaEntidade, with 0 for NULL.
		''' </summary>
		<XmlAttribute("TaxaEntidade")> _
		Public Property TaxaEntidade() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaEntidade, value)
			End Set
		End Property

		''' <summary>
		''' Flag for TaxaEntidade.
		''' </summary>
		<XmlIgnore()> _
		Public Property TaxaEntidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidade)
				If Not value Then
					SetColumnValue(Columns.TaxaEntidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaEntidade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double view of ValorDescontoFuncionario, with 0 for NULL.
		''' </summary>
		<XmlAttribute("ValorDescontoFuncionario")> _
		Public Property ValorDescontoFuncionario() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoFuncionario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDescontoFuncionario, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ValorDescontoFuncionario.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorDescontoFuncionarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoFuncionario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoFuncionario)
				If Not value Then
					SetColumnValue(Columns.ValorDescontoFuncionario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDescontoFuncionario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double view of ValorDescontoEntidade, with 0 for NULL; this is the last nullable column.
		''' </summary>
		<XmlAttribute("ValorDescontoEntidade")> _
		Public Property ValorDescontoEntidade() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoEntidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDescontoEntidade, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ValorDescontoEntidade.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorDescontoEntidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoEntidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoEntidade)
				If Not value Then
					SetColumnValue(Columns.ValorDescontoEntidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDescontoEntidade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The key is read with GetColumnValue(Of Integer) directly, with no Nullable wrapper, no
		''' sentinel and no HasValue companion, unlike every other Integer column. Its XML attribute
		''' is named Pk_FicheiroINSSValoresLog, while the database column, held in Columns, is
		''' PK_FicheiroINSSValoresLog.
		''' </summary>
		<XmlAttribute("Pk_FicheiroINSSValoresLog")> _
		Public Property Pk_FicheiroINSSValoresLog() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FicheiroINSSValoresLog)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FicheiroINSSValoresLog, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor reads Schema, which builds the definition if needed, then picks a
		''' column by position. Positions match the Add order in GetTableSchema; here position 0 is
		''' ModifiedOn.
		''' </summary>
		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Position 1 is valid only while FK_FicheiroINSS stays the second Add. If TipoLog were
		''' moved before it, this accessor would return TipoLog.
		''' </summary>
		Public Shared ReadOnly Property Fk_FicheiroINSSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Position 2, TipoLog.
		''' </summary>
		Public Shared ReadOnly Property TipoLogColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Position 3, FK_Escola.
		''' </summary>
		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Positions 4 and 5 are Ano and Mes, in that order.
		''' </summary>
		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Position 6, FK_FicheiroINSSValores.
		''' </summary>
		Public Shared ReadOnly Property Fk_FicheiroINSSValoresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Position 7, FK_Pessoal.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Positions 8 to 10 are NomeBeneficiario, NumeroINSS and NumeroProcesso.
		''' </summary>
		Public Shared ReadOnly Property NomeBeneficiarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroINSSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroProcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Position 11 is the first Inicial column; the accessors for positions 11 to 22 follow the
		''' Inicial block in order.
		''' </summary>
		Public Shared ReadOnly Property NumeroDiasInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property ValorRemuneracaoInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property ValorComisaoBonusInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property ValorSubFeriasInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property TipoEventoInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		''' <summary>
		''' Position 16, the DateTime of the Inicial block.
		''' </summary>
		Public Shared ReadOnly Property DataEventoInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property CategoriaInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaFuncionarioInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaEntidadeInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		''' <summary>
		''' Position 21 pairs with ValorDescontoFuncionarioColumn at 33, twelve positions later, as
		''' every Inicial accessor pairs with the one twelve positions after it.
		''' </summary>
		Public Shared ReadOnly Property ValorDescontoFuncInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property ValorDescontoEntInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		''' <summary>
		''' Position 23 starts the unsuffixed block, which runs to 34.
		''' </summary>
		Public Shared ReadOnly Property NumeroDiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property ValorRemuneracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property ValorComisaoBonusColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property ValorSubFeriasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		Public Shared ReadOnly Property TipoEventoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		''' <summary>
		''' Position 28, DataEvento.
		''' </summary>
		Public Shared ReadOnly Property DataEventoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		Public Shared ReadOnly Property CategoriaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(31)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaEntidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(32)
			End Get
		End Property

		Public Shared ReadOnly Property ValorDescontoFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(33)
			End Get
		End Property

		''' <summary>
		''' Position 34, the last data column.
		''' </summary>
		Public Shared ReadOnly Property ValorDescontoEntidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(34)
			End Get
		End Property

		''' <summary>
		''' Position 35, the key, which is the final Add in GetTableSchema. Adding a column after
		''' the key would leave this index pointing at the new column and not at the key.
		''' </summary>
		Public Shared ReadOnly Property Pk_FicheiroINSSValoresLogColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(35)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used as keys by every GetColumnValue and SetColumnValue
		''' call in the properties. Each string must equal the ColumnName set in GetTableSchema,
		''' including the uppercase FK_ and PK_ prefixes that the member names write as Fk_ and Pk_.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member; every other
			''' member of this one is Shared.
			''' </summary>
			Dim x As Integer
			Public Shared ModifiedOn As String = "ModifiedOn"
			''' <summary>
			''' The member is named Fk_FicheiroINSS but its value is "FK_FicheiroINSS". The value is
			''' what reaches the column lookups.
			''' </summary>
			Public Shared Fk_FicheiroINSS As String = "FK_FicheiroINSS"
			Public Shared TipoLog As String = "TipoLog"
			''' <summary>
			''' Same Fk_ to FK_ mapping as Fk_FicheiroINSS.
			''' </summary>
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Ano As String = "Ano"
			Public Shared Mes As String = "Mes"
			''' <summary>
			''' Same Fk_ to FK_ mapping; these names are also the ones to pass as columnName to the
			''' loading constructor.
			''' </summary>
			Public Shared Fk_FicheiroINSSValores As String = "FK_FicheiroINSSValores"
			''' <summary>
			''' Maps to the FK_Pessoal column.
			''' </summary>
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared NomeBeneficiario As String = "NomeBeneficiario"
			Public Shared NumeroINSS As String = "NumeroINSS"
			Public Shared NumeroProcesso As String = "NumeroProcesso"
			''' <summary>
			''' The names from NumeroDiasInicial to ValorDescontoEntInicial form the Inicial block
			''' and follow the schema's Add order.
			''' </summary>
			Public Shared NumeroDiasInicial As String = "NumeroDiasInicial"
			Public Shared ValorRemuneracaoInicial As String = "ValorRemuneracaoInicial"
			Public Shared ValorComisaoBonusInicial As String = "ValorComisaoBonusInicial"
			Public Shared ValorSubFeriasInicial As String = "ValorSubFeriasInicial"
			Public Shared TipoEventoInicial As String = "TipoEventoInicial"
			Public Shared DataEventoInicial As String = "DataEventoInicial"
			Public Shared ObservacoesInicial As String = "ObservacoesInicial"
			Public Shared CategoriaInicial As String = "CategoriaInicial"
			Public Shared TaxaFuncionarioInicial As String = "TaxaFuncionarioInicial"
			Public Shared TaxaEntidadeInicial As String = "TaxaEntidadeInicial"
			''' <summary>
			''' Shortened spelling that matches the schema column name ValorDescontoFuncInicial
			''' exactly.
			''' </summary>
			Public Shared ValorDescontoFuncInicial As String = "ValorDescontoFuncInicial"
			Public Shared ValorDescontoEntInicial As String = "ValorDescontoEntInicial"
			''' <summary>
			''' The unsuffixed block starts here and runs to ValorDescontoEntidade.
			''' </summary>
			Public Shared NumeroDias As String = "NumeroDias"
			Public Shared ValorRemuneracao As String = "ValorRemuneracao"
			Public Shared ValorComisaoBonus As String = "ValorComisaoBonus"
			Public Shared ValorSubFerias As String = "ValorSubFerias"
			Public Shared TipoEvento As String = "TipoEvento"
			Public Shared DataEvento As String = "DataEvento"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared Categoria As String = "Categoria"
			Public Shared TaxaFuncionario As String = "TaxaFuncionario"
			Public Shared TaxaEntidade As String = "TaxaEntidade"
			''' <summary>
			''' Full spelling that matches the schema column name ValorDescontoFuncionario exactly.
			''' </summary>
			Public Shared ValorDescontoFuncionario As String = "ValorDescontoFuncionario"
			Public Shared ValorDescontoEntidade As String = "ValorDescontoEntidade"
			''' <summary>
			''' Name of the auto-incremented primary key column, the one LoadByKey targets.
			''' </summary>
			Public Shared Pk_FicheiroINSSValoresLog As String = "PK_FicheiroINSSValoresLog"
		End Structure
#End Region
	End Class
End Namespace
