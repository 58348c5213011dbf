Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the Vencimentos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Vencimento
		Inherits ActiveRecord(Of Vencimento)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank record. The schema is ensured first, then SetDefaults runs through
		''' InitSetDefaults, then the instance is flagged new so a save inserts rather than updates.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips InitSetDefaults entirely. False leaves every column without defaults; True runs
		''' only ForceDefaults before the record is flagged new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the parameterless, key and column/value constructors; the Boolean constructor
		''' bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_Vencimento equals keyID. Defaults are applied before the load,
		''' never after it.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column and value. For example, Columns.Fk_Pessoal with a person id matches
		''' on the FK_Pessoal column. Using the Columns strings keeps columnName equal to a
		''' registered ColumnName.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' First call in every constructor. Repeat calls only hit the IsSchemaInitialized guard in
		''' GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand. This lets CreateQuery and the 39 typed column accessors
		''' work before any Vencimento instance exists.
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
		''' Defines all 39 columns once, skipping the work when IsSchemaInitialized already holds.
		''' It then stores the definition in BaseSchema and registers it with
		''' "SubSonicProviderPessoal". The Add order fixes each column's position, from 0 for
		''' PK_Vencimento to 38 for CreatedBy. The typed column accessors hard-code these positions,
		''' so a new column must be appended or every later index shifted.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name is the plural "Vencimentos" while the class is singular. The same
				' plural string is passed to AddSchema below, so the two must change together.
				Dim schema As New TableSchema.Table("Vencimentos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Added first, so the key sits at index 0. It is the only non-nullable column and
				' is flagged auto-increment.
				Dim colvarPk_Vencimento As New TableSchema.TableColumn(schema)
				colvarPk_Vencimento.ColumnName = "PK_Vencimento"
				colvarPk_Vencimento.DataType = DbType.Int32
				colvarPk_Vencimento.MaxLength = 0
				colvarPk_Vencimento.AutoIncrement = True
				colvarPk_Vencimento.IsNullable = False
				colvarPk_Vencimento.IsPrimaryKey = True
				colvarPk_Vencimento.IsForeignKey = False
				colvarPk_Vencimento.IsReadOnly = False
				schema.Columns.Add(colvarPk_Vencimento)

				' FK_Pessoal is declared as a plain nullable integer with IsForeignKey False, so
				' the schema itself records no relation to another table.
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

				' Mes and Ano are separate nullable integers. The schema imposes no range, so a
				' month of 13 or a year of 0 is stored as given.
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

				' FK_Escola, FonteFinanciamento and Actividade are nullable integers like
				' FK_Pessoal. Each one gets a value property plus a HasValue flag.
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

				' Nome, at index 6, is the first of the eight string columns. String columns get a
				' plain property with no HasValue pair.
				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 0
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				Dim colvarActividade As New TableSchema.TableColumn(schema)
				colvarActividade.ColumnName = "Actividade"
				colvarActividade.DataType = DbType.Int32
				colvarActividade.MaxLength = 0
				colvarActividade.AutoIncrement = False
				colvarActividade.IsNullable = True
				colvarActividade.IsPrimaryKey = False
				colvarActividade.IsForeignKey = False
				colvarActividade.IsReadOnly = False
				schema.Columns.Add(colvarActividade)

				' Indice begins the run of Double columns: rates, hours and amounts such as
				' VencimentoBase and TotalReceber. Each one reads as 0 when null.
				Dim colvarIndice As New TableSchema.TableColumn(schema)
				colvarIndice.ColumnName = "Indice"
				colvarIndice.DataType = DbType.Double
				colvarIndice.MaxLength = 0
				colvarIndice.AutoIncrement = False
				colvarIndice.IsNullable = True
				colvarIndice.IsPrimaryKey = False
				colvarIndice.IsForeignKey = False
				colvarIndice.IsReadOnly = False
				schema.Columns.Add(colvarIndice)

				Dim colvarVencimentoBase As New TableSchema.TableColumn(schema)
				colvarVencimentoBase.ColumnName = "VencimentoBase"
				colvarVencimentoBase.DataType = DbType.Double
				colvarVencimentoBase.MaxLength = 0
				colvarVencimentoBase.AutoIncrement = False
				colvarVencimentoBase.IsNullable = True
				colvarVencimentoBase.IsPrimaryKey = False
				colvarVencimentoBase.IsForeignKey = False
				colvarVencimentoBase.IsReadOnly = False
				schema.Columns.Add(colvarVencimentoBase)

				Dim colvarTotalReceber As New TableSchema.TableColumn(schema)
				colvarTotalReceber.ColumnName = "TotalReceber"
				colvarTotalReceber.DataType = DbType.Double
				colvarTotalReceber.MaxLength = 0
				colvarTotalReceber.AutoIncrement = False
				colvarTotalReceber.IsNullable = True
				colvarTotalReceber.IsPrimaryKey = False
				colvarTotalReceber.IsForeignKey = False
				colvarTotalReceber.IsReadOnly = False
				schema.Columns.Add(colvarTotalReceber)

				' FK_Vinculo, at index 11, is distinct from the later Vinculo column at index 32.
				' Both are nullable integers and are read and written independently.
				Dim colvarFk_Vinculo As New TableSchema.TableColumn(schema)
				colvarFk_Vinculo.ColumnName = "FK_Vinculo"
				colvarFk_Vinculo.DataType = DbType.Int32
				colvarFk_Vinculo.MaxLength = 0
				colvarFk_Vinculo.AutoIncrement = False
				colvarFk_Vinculo.IsNullable = True
				colvarFk_Vinculo.IsPrimaryKey = False
				colvarFk_Vinculo.IsForeignKey = False
				colvarFk_Vinculo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Vinculo)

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

				Dim colvarTotalAbonos As New TableSchema.TableColumn(schema)
				colvarTotalAbonos.ColumnName = "TotalAbonos"
				colvarTotalAbonos.DataType = DbType.Double
				colvarTotalAbonos.MaxLength = 0
				colvarTotalAbonos.AutoIncrement = False
				colvarTotalAbonos.IsNullable = True
				colvarTotalAbonos.IsPrimaryKey = False
				colvarTotalAbonos.IsForeignKey = False
				colvarTotalAbonos.IsReadOnly = False
				schema.Columns.Add(colvarTotalAbonos)

				Dim colvarCategoriaProfissionalVenc As New TableSchema.TableColumn(schema)
				colvarCategoriaProfissionalVenc.ColumnName = "CategoriaProfissionalVenc"
				colvarCategoriaProfissionalVenc.DataType = DbType.String
				colvarCategoriaProfissionalVenc.MaxLength = 0
				colvarCategoriaProfissionalVenc.AutoIncrement = False
				colvarCategoriaProfissionalVenc.IsNullable = True
				colvarCategoriaProfissionalVenc.IsPrimaryKey = False
				colvarCategoriaProfissionalVenc.IsForeignKey = False
				colvarCategoriaProfissionalVenc.IsReadOnly = False
				schema.Columns.Add(colvarCategoriaProfissionalVenc)

				Dim colvarVencimentoHorario As New TableSchema.TableColumn(schema)
				colvarVencimentoHorario.ColumnName = "VencimentoHorario"
				colvarVencimentoHorario.DataType = DbType.Double
				colvarVencimentoHorario.MaxLength = 0
				colvarVencimentoHorario.AutoIncrement = False
				colvarVencimentoHorario.IsNullable = True
				colvarVencimentoHorario.IsPrimaryKey = False
				colvarVencimentoHorario.IsForeignKey = False
				colvarVencimentoHorario.IsReadOnly = False
				schema.Columns.Add(colvarVencimentoHorario)

				' ModifiedOn is one of exactly two DateTime columns, the other being CreatedOn.
				' Their getters replace null with a fixed DateTime built in code, not with
				' Nothing.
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

				Dim colvarHorarioSemanal As New TableSchema.TableColumn(schema)
				colvarHorarioSemanal.ColumnName = "HorarioSemanal"
				colvarHorarioSemanal.DataType = DbType.Double
				colvarHorarioSemanal.MaxLength = 0
				colvarHorarioSemanal.AutoIncrement = False
				colvarHorarioSemanal.IsNullable = True
				colvarHorarioSemanal.IsPrimaryKey = False
				colvarHorarioSemanal.IsForeignKey = False
				colvarHorarioSemanal.IsReadOnly = False
				schema.Columns.Add(colvarHorarioSemanal)

				Dim colvarTotalDescontos As New TableSchema.TableColumn(schema)
				colvarTotalDescontos.ColumnName = "TotalDescontos"
				colvarTotalDescontos.DataType = DbType.Double
				colvarTotalDescontos.MaxLength = 0
				colvarTotalDescontos.AutoIncrement = False
				colvarTotalDescontos.IsNullable = True
				colvarTotalDescontos.IsPrimaryKey = False
				colvarTotalDescontos.IsForeignKey = False
				colvarTotalDescontos.IsReadOnly = False
				schema.Columns.Add(colvarTotalDescontos)

				Dim colvarTaxaEntidadeSS As New TableSchema.TableColumn(schema)
				colvarTaxaEntidadeSS.ColumnName = "TaxaEntidadeSS"
				colvarTaxaEntidadeSS.DataType = DbType.Double
				colvarTaxaEntidadeSS.MaxLength = 0
				colvarTaxaEntidadeSS.AutoIncrement = False
				colvarTaxaEntidadeSS.IsNullable = True
				colvarTaxaEntidadeSS.IsPrimaryKey = False
				colvarTaxaEntidadeSS.IsForeignKey = False
				colvarTaxaEntidadeSS.IsReadOnly = False
				schema.Columns.Add(colvarTaxaEntidadeSS)

				Dim colvarTaxaIRSVencimento As New TableSchema.TableColumn(schema)
				colvarTaxaIRSVencimento.ColumnName = "TaxaIRSVencimento"
				colvarTaxaIRSVencimento.DataType = DbType.Double
				colvarTaxaIRSVencimento.MaxLength = 0
				colvarTaxaIRSVencimento.AutoIncrement = False
				colvarTaxaIRSVencimento.IsNullable = True
				colvarTaxaIRSVencimento.IsPrimaryKey = False
				colvarTaxaIRSVencimento.IsForeignKey = False
				colvarTaxaIRSVencimento.IsReadOnly = False
				schema.Columns.Add(colvarTaxaIRSVencimento)

				' SitFiscal_EstadoCivil is a string, while SitFiscal_Titulares and
				' SitFiscal_Dependentes after it are nullable integers.
				Dim colvarSitFiscal_EstadoCivil As New TableSchema.TableColumn(schema)
				colvarSitFiscal_EstadoCivil.ColumnName = "SitFiscal_EstadoCivil"
				colvarSitFiscal_EstadoCivil.DataType = DbType.String
				colvarSitFiscal_EstadoCivil.MaxLength = 0
				colvarSitFiscal_EstadoCivil.AutoIncrement = False
				colvarSitFiscal_EstadoCivil.IsNullable = True
				colvarSitFiscal_EstadoCivil.IsPrimaryKey = False
				colvarSitFiscal_EstadoCivil.IsForeignKey = False
				colvarSitFiscal_EstadoCivil.IsReadOnly = False
				schema.Columns.Add(colvarSitFiscal_EstadoCivil)

				Dim colvarSitFiscal_Titulares As New TableSchema.TableColumn(schema)
				colvarSitFiscal_Titulares.ColumnName = "SitFiscal_Titulares"
				colvarSitFiscal_Titulares.DataType = DbType.Int32
				colvarSitFiscal_Titulares.MaxLength = 0
				colvarSitFiscal_Titulares.AutoIncrement = False
				colvarSitFiscal_Titulares.IsNullable = True
				colvarSitFiscal_Titulares.IsPrimaryKey = False
				colvarSitFiscal_Titulares.IsForeignKey = False
				colvarSitFiscal_Titulares.IsReadOnly = False
				schema.Columns.Add(colvarSitFiscal_Titulares)

				Dim colvarSitFiscal_Dependentes As New TableSchema.TableColumn(schema)
				colvarSitFiscal_Dependentes.ColumnName = "SitFiscal_Dependentes"
				colvarSitFiscal_Dependentes.DataType = DbType.Int32
				colvarSitFiscal_Dependentes.MaxLength = 0
				colvarSitFiscal_Dependentes.AutoIncrement = False
				colvarSitFiscal_Dependentes.IsNullable = True
				colvarSitFiscal_Dependentes.IsPrimaryKey = False
				colvarSitFiscal_Dependentes.IsForeignKey = False
				colvarSitFiscal_Dependentes.IsReadOnly = False
				schema.Columns.Add(colvarSitFiscal_Dependentes)

				Dim colvarHorarioCompleto As New TableSchema.TableColumn(schema)
				colvarHorarioCompleto.ColumnName = "HorarioCompleto"
				colvarHorarioCompleto.DataType = DbType.Double
				colvarHorarioCompleto.MaxLength = 0
				colvarHorarioCompleto.AutoIncrement = False
				colvarHorarioCompleto.IsNullable = True
				colvarHorarioCompleto.IsPrimaryKey = False
				colvarHorarioCompleto.IsForeignKey = False
				colvarHorarioCompleto.IsReadOnly = False
				schema.Columns.Add(colvarHorarioCompleto)

				Dim colvarTaxaEfetivaMensalIRS As New TableSchema.TableColumn(schema)
				colvarTaxaEfetivaMensalIRS.ColumnName = "TaxaEfetivaMensalIRS"
				colvarTaxaEfetivaMensalIRS.DataType = DbType.Double
				colvarTaxaEfetivaMensalIRS.MaxLength = 0
				colvarTaxaEfetivaMensalIRS.AutoIncrement = False
				colvarTaxaEfetivaMensalIRS.IsNullable = True
				colvarTaxaEfetivaMensalIRS.IsPrimaryKey = False
				colvarTaxaEfetivaMensalIRS.IsForeignKey = False
				colvarTaxaEfetivaMensalIRS.IsReadOnly = False
				schema.Columns.Add(colvarTaxaEfetivaMensalIRS)

				Dim colvarTipoProcessamento As New TableSchema.TableColumn(schema)
				colvarTipoProcessamento.ColumnName = "TipoProcessamento"
				colvarTipoProcessamento.DataType = DbType.String
				colvarTipoProcessamento.MaxLength = 0
				colvarTipoProcessamento.AutoIncrement = False
				colvarTipoProcessamento.IsNullable = True
				colvarTipoProcessamento.IsPrimaryKey = False
				colvarTipoProcessamento.IsForeignKey = False
				colvarTipoProcessamento.IsReadOnly = False
				schema.Columns.Add(colvarTipoProcessamento)

				Dim colvarTaxaReducaoSalarial As New TableSchema.TableColumn(schema)
				colvarTaxaReducaoSalarial.ColumnName = "TaxaReducaoSalarial"
				colvarTaxaReducaoSalarial.DataType = DbType.Double
				colvarTaxaReducaoSalarial.MaxLength = 0
				colvarTaxaReducaoSalarial.AutoIncrement = False
				colvarTaxaReducaoSalarial.IsNullable = True
				colvarTaxaReducaoSalarial.IsPrimaryKey = False
				colvarTaxaReducaoSalarial.IsForeignKey = False
				colvarTaxaReducaoSalarial.IsReadOnly = False
				schema.Columns.Add(colvarTaxaReducaoSalarial)

				Dim colvarTipoProcessamentoAngola As New TableSchema.TableColumn(schema)
				colvarTipoProcessamentoAngola.ColumnName = "TipoProcessamentoAngola"
				colvarTipoProcessamentoAngola.DataType = DbType.String
				colvarTipoProcessamentoAngola.MaxLength = 0
				colvarTipoProcessamentoAngola.AutoIncrement = False
				colvarTipoProcessamentoAngola.IsNullable = True
				colvarTipoProcessamentoAngola.IsPrimaryKey = False
				colvarTipoProcessamentoAngola.IsForeignKey = False
				colvarTipoProcessamentoAngola.IsReadOnly = False
				schema.Columns.Add(colvarTipoProcessamentoAngola)

				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				Dim colvarTaxaIRSParaRetroactivo As New TableSchema.TableColumn(schema)
				colvarTaxaIRSParaRetroactivo.ColumnName = "TaxaIRSParaRetroactivo"
				colvarTaxaIRSParaRetroactivo.DataType = DbType.Double
				colvarTaxaIRSParaRetroactivo.MaxLength = 0
				colvarTaxaIRSParaRetroactivo.AutoIncrement = False
				colvarTaxaIRSParaRetroactivo.IsNullable = True
				colvarTaxaIRSParaRetroactivo.IsPrimaryKey = False
				colvarTaxaIRSParaRetroactivo.IsForeignKey = False
				colvarTaxaIRSParaRetroactivo.IsReadOnly = False
				schema.Columns.Add(colvarTaxaIRSParaRetroactivo)

				' ProcessoDocente is one of exactly two Boolean columns, the other being
				' GravouSemRecalcularDesc. Their getters read null as False.
				Dim colvarProcessoDocente As New TableSchema.TableColumn(schema)
				colvarProcessoDocente.ColumnName = "ProcessoDocente"
				colvarProcessoDocente.DataType = DbType.Boolean
				colvarProcessoDocente.MaxLength = 0
				colvarProcessoDocente.AutoIncrement = False
				colvarProcessoDocente.IsNullable = True
				colvarProcessoDocente.IsPrimaryKey = False
				colvarProcessoDocente.IsForeignKey = False
				colvarProcessoDocente.IsReadOnly = False
				schema.Columns.Add(colvarProcessoDocente)

				Dim colvarVinculo As New TableSchema.TableColumn(schema)
				colvarVinculo.ColumnName = "Vinculo"
				colvarVinculo.DataType = DbType.Int32
				colvarVinculo.MaxLength = 0
				colvarVinculo.AutoIncrement = False
				colvarVinculo.IsNullable = True
				colvarVinculo.IsPrimaryKey = False
				colvarVinculo.IsForeignKey = False
				colvarVinculo.IsReadOnly = False
				schema.Columns.Add(colvarVinculo)

				Dim colvarTaxaEntidadeCGA As New TableSchema.TableColumn(schema)
				colvarTaxaEntidadeCGA.ColumnName = "TaxaEntidadeCGA"
				colvarTaxaEntidadeCGA.DataType = DbType.Double
				colvarTaxaEntidadeCGA.MaxLength = 0
				colvarTaxaEntidadeCGA.AutoIncrement = False
				colvarTaxaEntidadeCGA.IsNullable = True
				colvarTaxaEntidadeCGA.IsPrimaryKey = False
				colvarTaxaEntidadeCGA.IsForeignKey = False
				colvarTaxaEntidadeCGA.IsReadOnly = False
				schema.Columns.Add(colvarTaxaEntidadeCGA)

				Dim colvarTipoReducaoTaxaIRS As New TableSchema.TableColumn(schema)
				colvarTipoReducaoTaxaIRS.ColumnName = "TipoReducaoTaxaIRS"
				colvarTipoReducaoTaxaIRS.DataType = DbType.String
				colvarTipoReducaoTaxaIRS.MaxLength = 0
				colvarTipoReducaoTaxaIRS.AutoIncrement = False
				colvarTipoReducaoTaxaIRS.IsNullable = True
				colvarTipoReducaoTaxaIRS.IsPrimaryKey = False
				colvarTipoReducaoTaxaIRS.IsForeignKey = False
				colvarTipoReducaoTaxaIRS.IsReadOnly = False
				schema.Columns.Add(colvarTipoReducaoTaxaIRS)

				Dim colvarTipoReducaoTaxaIRSValor As New TableSchema.TableColumn(schema)
				colvarTipoReducaoTaxaIRSValor.ColumnName = "TipoReducaoTaxaIRSValor"
				colvarTipoReducaoTaxaIRSValor.DataType = DbType.Double
				colvarTipoReducaoTaxaIRSValor.MaxLength = 0
				colvarTipoReducaoTaxaIRSValor.AutoIncrement = False
				colvarTipoReducaoTaxaIRSValor.IsNullable = True
				colvarTipoReducaoTaxaIRSValor.IsPrimaryKey = False
				colvarTipoReducaoTaxaIRSValor.IsForeignKey = False
				colvarTipoReducaoTaxaIRSValor.IsReadOnly = False
				schema.Columns.Add(colvarTipoReducaoTaxaIRSValor)

				Dim colvarGravouSemRecalcularDesc As New TableSchema.TableColumn(schema)
				colvarGravouSemRecalcularDesc.ColumnName = "GravouSemRecalcularDesc"
				colvarGravouSemRecalcularDesc.DataType = DbType.Boolean
				colvarGravouSemRecalcularDesc.MaxLength = 0
				colvarGravouSemRecalcularDesc.AutoIncrement = False
				colvarGravouSemRecalcularDesc.IsNullable = True
				colvarGravouSemRecalcularDesc.IsPrimaryKey = False
				colvarGravouSemRecalcularDesc.IsForeignKey = False
				colvarGravouSemRecalcularDesc.IsReadOnly = False
				schema.Columns.Add(colvarGravouSemRecalcularDesc)

				Dim colvarValorAbonosParaRetroactivo As New TableSchema.TableColumn(schema)
				colvarValorAbonosParaRetroactivo.ColumnName = "ValorAbonosParaRetroactivo"
				colvarValorAbonosParaRetroactivo.DataType = DbType.Double
				colvarValorAbonosParaRetroactivo.MaxLength = 0
				colvarValorAbonosParaRetroactivo.AutoIncrement = False
				colvarValorAbonosParaRetroactivo.IsNullable = True
				colvarValorAbonosParaRetroactivo.IsPrimaryKey = False
				colvarValorAbonosParaRetroactivo.IsForeignKey = False
				colvarValorAbonosParaRetroactivo.IsReadOnly = False
				schema.Columns.Add(colvarValorAbonosParaRetroactivo)

				' CreatedBy is added last and therefore sits at index 38, the highest position
				' used by the typed column accessors.
				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 0
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

				' Assigning BaseSchema before the registration means the Schema property returns
				' this definition from here on without rebuilding it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("Vencimentos", schema)
			End If
		End Sub

		''' <summary>
		''' Reads the Schema property, so the 39-column definition is built first if it does not yet
		''' exist.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Plain Integer read with no null check, because the key is the one column declared
		''' non-nullable.
		''' </summary>
		<XmlAttribute("Pk_Vencimento")> _
		Public Property Pk_Vencimento() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Vencimento)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Vencimento, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, which is indistinguishable from an id of 0. Check Fk_PessoalHasValue
		''' before treating the result as a real reference.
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
		''' False writes Nothing to FK_Pessoal. True writes 0 only if the column is currently null,
		''' so an id already set, such as 42, is kept.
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
		''' Null reads as 0. The setter stores any Integer without checking that it lies between 1
		''' and 12.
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
		''' Lets a caller tell an unset month from a stored 0, which the Mes getter reports
		''' identically.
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
		''' Null reads as 0, so a record with no year set reports year 0.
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
		''' True fills a null year with 0 rather than a current year; False clears it.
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
		''' Null reads as 0. As with FK_Pessoal, use the HasValue flag before treating 0 as an id.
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
		''' Null reads as 0, so an unset funding source and a source coded 0 look the same here.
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

		''' <summary>
		''' True writes 0 only when the column is null, so an existing code such as 3 survives.
		''' </summary>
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
		''' Returns the stored text as is, with no default substituted for null.
		''' </summary>
		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0; ActividadeHasValue distinguishes an unset value from a stored 0.
		''' </summary>
		<XmlAttribute("Actividade")> _
		Public Property Actividade() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Actividade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Actividade, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ActividadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Actividade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Actividade)
				If Not value Then
					SetColumnValue(Columns.Actividade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Actividade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0.0, so an unset Indice multiplied into any calculation yields 0.
		''' </summary>
		<XmlAttribute("Indice")> _
		Public Property Indice() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Indice)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Indice, value)
			End Set
		End Property

		''' <summary>
		''' False clears Indice to null; True writes 0 only when it is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property IndiceHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Indice) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Indice)
				If Not value Then
					SetColumnValue(Columns.Indice, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Indice, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. The value is stored as set and is not derived from Indice or any other
		''' column in this class.
		''' </summary>
		<XmlAttribute("VencimentoBase")> _
		Public Property VencimentoBase() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBase)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.VencimentoBase, value)
			End Set
		End Property

		''' <summary>
		''' True on a null column stores 0, so a later save writes 0 instead of leaving the column
		''' null.
		''' </summary>
		<XmlIgnore()> _
		Public Property VencimentoBaseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBase) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBase)
				If Not value Then
					SetColumnValue(Columns.VencimentoBase, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.VencimentoBase, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A stored value, not computed here from VencimentoBase, TotalAbonos or TotalDescontos;
		''' nothing in this class keeps them consistent. With TotalAbonos null and TotalDescontos at
		''' 120.5, the getters return 0 and 120.5, and a caller totalling them sees no sign that
		''' abonos were never set.
		''' </summary>
		<XmlAttribute("TotalReceber")> _
		Public Property TotalReceber() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalReceber)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalReceber, value)
			End Set
		End Property

		''' <summary>
		''' Distinguishes a total that was never written from a total of 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalReceberHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalReceber) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalReceber)
				If Not value Then
					SetColumnValue(Columns.TotalReceber, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalReceber, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. This column is separate from the Vinculo property further down, which
		''' maps to its own column.
		''' </summary>
		<XmlAttribute("Fk_Vinculo")> _
		Public Property Fk_Vinculo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vinculo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Vinculo, value)
			End Set
		End Property

		''' <summary>
		''' True fills only a null FK_Vinculo with 0; False clears it.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_VinculoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vinculo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vinculo)
				If Not value Then
					SetColumnValue(Columns.Fk_Vinculo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Vinculo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Free text returned as stored, with no HasValue pair.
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
		''' Null reads as 0, so sums over several records treat missing abonos as zero.
		''' </summary>
		<XmlAttribute("TotalAbonos")> _
		Public Property TotalAbonos() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalAbonos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalAbonos, value)
			End Set
		End Property

		''' <summary>
		''' False clears TotalAbonos to null. True writes 0 only if it is null, so 75.25 already
		''' stored stays 75.25.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalAbonosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalAbonos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalAbonos)
				If Not value Then
					SetColumnValue(Columns.TotalAbonos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalAbonos, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String column returned as stored, with no default.
		''' </summary>
		<XmlAttribute("CategoriaProfissionalVenc")> _
		Public Property CategoriaProfissionalVenc() As String
			Get
				Return GetColumnValue(Of String)(Columns.CategoriaProfissionalVenc)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CategoriaProfissionalVenc, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0.
		''' </summary>
		<XmlAttribute("VencimentoHorario")> _
		Public Property VencimentoHorario() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoHorario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.VencimentoHorario, value)
			End Set
		End Property

		''' <summary>
		''' True on a null column stores 0; an existing rate is left untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property VencimentoHorarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoHorario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoHorario)
				If Not value Then
					SetColumnValue(Columns.VencimentoHorario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.VencimentoHorario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as the fixed DateTime built here, never as Nothing. Callers comparing against
		''' that value should use ModifiedOnHasValue instead. This class itself never assigns
		''' ModifiedOn; it changes only through this setter or the base class.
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
		''' Setting True on a null column stores the same fixed DateTime the getter already
		''' returned. The getter's result is unchanged, but the flag now reports True and a save
		''' writes that value. False clears the column.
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
		''' Null reads as 0, the same as a schedule of zero hours.
		''' </summary>
		<XmlAttribute("HorarioSemanal")> _
		Public Property HorarioSemanal() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorarioSemanal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.HorarioSemanal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property HorarioSemanalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.HorarioSemanal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorarioSemanal)
				If Not value Then
					SetColumnValue(Columns.HorarioSemanal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorarioSemanal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. The total is stored as set, not summed here from individual deductions.
		''' </summary>
		<XmlAttribute("TotalDescontos")> _
		Public Property TotalDescontos() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalDescontos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalDescontos, value)
			End Set
		End Property

		''' <summary>
		''' False clears TotalDescontos; True writes 0 only when it is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalDescontosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalDescontos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalDescontos)
				If Not value Then
					SetColumnValue(Columns.TotalDescontos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalDescontos, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, so an unset employer rate behaves like a rate of zero in any product
		''' with an amount.
		''' </summary>
		<XmlAttribute("TaxaEntidadeSS")> _
		Public Property TaxaEntidadeSS() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidadeSS)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaEntidadeSS, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaEntidadeSSHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidadeSS) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidadeSS)
				If Not value Then
					SetColumnValue(Columns.TaxaEntidadeSS, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaEntidadeSS, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0.
		''' </summary>
		<XmlAttribute("TaxaIRSVencimento")> _
		Public Property TaxaIRSVencimento() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaIRSVencimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaIRSVencimento, value)
			End Set
		End Property

		''' <summary>
		''' Distinguishes an unset IRS rate from a stored 0, which TaxaIRSVencimento reports the
		''' same way.
		''' </summary>
		<XmlIgnore()> _
		Public Property TaxaIRSVencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaIRSVencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaIRSVencimento)
				If Not value Then
					SetColumnValue(Columns.TaxaIRSVencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaIRSVencimento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String value stored and returned as is; no set of allowed values is enforced here.
		''' </summary>
		<XmlAttribute("SitFiscal_EstadoCivil")> _
		Public Property SitFiscal_EstadoCivil() As String
			Get
				Return GetColumnValue(Of String)(Columns.SitFiscal_EstadoCivil)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SitFiscal_EstadoCivil, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0.
		''' </summary>
		<XmlAttribute("SitFiscal_Titulares")> _
		Public Property SitFiscal_Titulares() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SitFiscal_Titulares)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.SitFiscal_Titulares, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SitFiscal_TitularesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.SitFiscal_Titulares) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SitFiscal_Titulares)
				If Not value Then
					SetColumnValue(Columns.SitFiscal_Titulares, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SitFiscal_Titulares, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, so an unset dependant count and 0 dependants are the same to callers
		''' that skip the HasValue flag.
		''' </summary>
		<XmlAttribute("SitFiscal_Dependentes")> _
		Public Property SitFiscal_Dependentes() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SitFiscal_Dependentes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.SitFiscal_Dependentes, value)
			End Set
		End Property

		''' <summary>
		''' True fills only a null count with 0, leaving a count such as 2 in place.
		''' </summary>
		<XmlIgnore()> _
		Public Property SitFiscal_DependentesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.SitFiscal_Dependentes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SitFiscal_Dependentes)
				If Not value Then
					SetColumnValue(Columns.SitFiscal_Dependentes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SitFiscal_Dependentes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0; no relation to HorarioSemanal is checked or kept here.
		''' </summary>
		<XmlAttribute("HorarioCompleto")> _
		Public Property HorarioCompleto() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorarioCompleto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.HorarioCompleto, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property HorarioCompletoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.HorarioCompleto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorarioCompleto)
				If Not value Then
					SetColumnValue(Columns.HorarioCompleto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorarioCompleto, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0.
		''' </summary>
		<XmlAttribute("TaxaEfetivaMensalIRS")> _
		Public Property TaxaEfetivaMensalIRS() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEfetivaMensalIRS)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaEfetivaMensalIRS, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True writes 0 only when it is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property TaxaEfetivaMensalIRSHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEfetivaMensalIRS) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEfetivaMensalIRS)
				If Not value Then
					SetColumnValue(Columns.TaxaEfetivaMensalIRS, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaEfetivaMensalIRS, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String returned as stored. There is no HasValue pair, so a null surfaces as whatever
		''' GetColumnValue returns for it.
		''' </summary>
		<XmlAttribute("TipoProcessamento")> _
		Public Property TipoProcessamento() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoProcessamento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoProcessamento, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0.
		''' </summary>
		<XmlAttribute("TaxaReducaoSalarial")> _
		Public Property TaxaReducaoSalarial() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaReducaoSalarial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaReducaoSalarial, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaReducaoSalarialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaReducaoSalarial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaReducaoSalarial)
				If Not value Then
					SetColumnValue(Columns.TaxaReducaoSalarial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaReducaoSalarial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String returned as stored, independent of TipoProcessamento.
		''' </summary>
		<XmlAttribute("TipoProcessamentoAngola")> _
		Public Property TipoProcessamentoAngola() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoProcessamentoAngola)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoProcessamentoAngola, value)
			End Set
		End Property

		''' <summary>
		''' Same fixed-DateTime rule as ModifiedOn. This class never sets CreatedOn itself; it is
		''' only ever what a caller or the base class assigns.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		''' <summary>
		''' True on a null column stores the same fixed DateTime the getter substitutes; False
		''' clears the column to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0.
		''' </summary>
		<XmlAttribute("TaxaIRSParaRetroactivo")> _
		Public Property TaxaIRSParaRetroactivo() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaIRSParaRetroactivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaIRSParaRetroactivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaIRSParaRetroactivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaIRSParaRetroactivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaIRSParaRetroactivo)
				If Not value Then
					SetColumnValue(Columns.TaxaIRSParaRetroactivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaIRSParaRetroactivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The nullable column collapses to two states here: null and False both read as False.
		''' Only ProcessoDocenteHasValue reveals the difference.
		''' </summary>
		<XmlAttribute("ProcessoDocente")> _
		Public Property ProcessoDocente() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ProcessoDocente)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ProcessoDocente, value)
			End Set
		End Property

		''' <summary>
		''' True on a null column stores False; it never sets the flag itself to True.
		''' </summary>
		<XmlIgnore()> _
		Public Property ProcessoDocenteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ProcessoDocente) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ProcessoDocente)
				If Not value Then
					SetColumnValue(Columns.ProcessoDocente, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ProcessoDocente, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Distinct from Fk_Vinculo. This property reads and writes the column at index 32, not
		''' index 11.
		''' </summary>
		<XmlAttribute("Vinculo")> _
		Public Property Vinculo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Vinculo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Vinculo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property VinculoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Vinculo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Vinculo)
				If Not value Then
					SetColumnValue(Columns.Vinculo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Vinculo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0.
		''' </summary>
		<XmlAttribute("TaxaEntidadeCGA")> _
		Public Property TaxaEntidadeCGA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidadeCGA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaEntidadeCGA, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaEntidadeCGAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidadeCGA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidadeCGA)
				If Not value Then
					SetColumnValue(Columns.TaxaEntidadeCGA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaEntidadeCGA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String returned as stored, with no HasValue pair.
		''' </summary>
		<XmlAttribute("TipoReducaoTaxaIRS")> _
		Public Property TipoReducaoTaxaIRS() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoReducaoTaxaIRS)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoReducaoTaxaIRS, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. TipoReducaoTaxaIRS beside it is stored separately, and nothing here
		''' links the two.
		''' </summary>
		<XmlAttribute("TipoReducaoTaxaIRSValor")> _
		Public Property TipoReducaoTaxaIRSValor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TipoReducaoTaxaIRSValor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TipoReducaoTaxaIRSValor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TipoReducaoTaxaIRSValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TipoReducaoTaxaIRSValor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TipoReducaoTaxaIRSValor)
				If Not value Then
					SetColumnValue(Columns.TipoReducaoTaxaIRSValor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoReducaoTaxaIRSValor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null and False both read as False; GravouSemRecalcularDescHasValue separates them.
		''' </summary>
		<XmlAttribute("GravouSemRecalcularDesc")> _
		Public Property GravouSemRecalcularDesc() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.GravouSemRecalcularDesc)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.GravouSemRecalcularDesc, value)
			End Set
		End Property

		''' <summary>
		''' True on a null column stores False, not True; False clears it to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property GravouSemRecalcularDescHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.GravouSemRecalcularDesc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.GravouSemRecalcularDesc)
				If Not value Then
					SetColumnValue(Columns.GravouSemRecalcularDesc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.GravouSemRecalcularDesc, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0.
		''' </summary>
		<XmlAttribute("ValorAbonosParaRetroactivo")> _
		Public Property ValorAbonosParaRetroactivo() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorAbonosParaRetroactivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorAbonosParaRetroactivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorAbonosParaRetroactivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorAbonosParaRetroactivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorAbonosParaRetroactivo)
				If Not value Then
					SetColumnValue(Columns.ValorAbonosParaRetroactivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorAbonosParaRetroactivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Last property and last column. It is a string, returned with no default, and this class
		''' never fills it.
		''' </summary>
		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches PK_Vencimento, the first Add in GetTableSchema. Every accessor below
		''' depends on that order staying fixed.
		''' </summary>
		Public Shared ReadOnly Property Pk_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property FonteFinanciamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 is Nome, the seventh column added.
		''' </summary>
		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property ActividadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property IndiceColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property VencimentoBaseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property TotalReceberColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Index 11 is FK_Vinculo; the similarly named Vinculo sits at 32.
		''' </summary>
		Public Shared ReadOnly Property Fk_VinculoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property TotalAbonosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property CategoriaProfissionalVencColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property VencimentoHorarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		''' <summary>
		''' Index 16 is ModifiedOn; CreatedOn is at 29.
		''' </summary>
		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property HorarioSemanalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property TotalDescontosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaEntidadeSSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaIRSVencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property SitFiscal_EstadoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property SitFiscal_TitularesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property SitFiscal_DependentesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property HorarioCompletoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaEfetivaMensalIRSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property TipoProcessamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaReducaoSalarialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		Public Shared ReadOnly Property TipoProcessamentoAngolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		''' <summary>
		''' Index 29 is CreatedOn, added well after ModifiedOn.
		''' </summary>
		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaIRSParaRetroactivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		Public Shared ReadOnly Property ProcessoDocenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(31)
			End Get
		End Property

		''' <summary>
		''' Index 32 is Vinculo, not FK_Vinculo.
		''' </summary>
		Public Shared ReadOnly Property VinculoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(32)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaEntidadeCGAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(33)
			End Get
		End Property

		Public Shared ReadOnly Property TipoReducaoTaxaIRSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(34)
			End Get
		End Property

		Public Shared ReadOnly Property TipoReducaoTaxaIRSValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(35)
			End Get
		End Property

		Public Shared ReadOnly Property GravouSemRecalcularDescColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(36)
			End Get
		End Property

		Public Shared ReadOnly Property ValorAbonosParaRetroactivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(37)
			End Get
		End Property

		''' <summary>
		''' Index 38 is the highest position, matching CreatedBy as the last of the 39 columns
		''' added.
		''' </summary>
		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(38)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings passed to every GetColumnValue and SetColumnValue call. Each one
		''' must equal the ColumnName set in GetTableSchema, for example "FK_Pessoal" with an
		''' upper-case FK although the member is Fk_Pessoal.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Vencimento As String = "PK_Vencimento"
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared Mes As String = "Mes"
			Public Shared Ano As String = "Ano"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared FonteFinanciamento As String = "FonteFinanciamento"
			Public Shared Nome As String = "Nome"
			Public Shared Actividade As String = "Actividade"
			Public Shared Indice As String = "Indice"
			Public Shared VencimentoBase As String = "VencimentoBase"
			Public Shared TotalReceber As String = "TotalReceber"
			Public Shared Fk_Vinculo As String = "FK_Vinculo"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared TotalAbonos As String = "TotalAbonos"
			Public Shared CategoriaProfissionalVenc As String = "CategoriaProfissionalVenc"
			Public Shared VencimentoHorario As String = "VencimentoHorario"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared HorarioSemanal As String = "HorarioSemanal"
			Public Shared TotalDescontos As String = "TotalDescontos"
			Public Shared TaxaEntidadeSS As String = "TaxaEntidadeSS"
			Public Shared TaxaIRSVencimento As String = "TaxaIRSVencimento"
			Public Shared SitFiscal_EstadoCivil As String = "SitFiscal_EstadoCivil"
			Public Shared SitFiscal_Titulares As String = "SitFiscal_Titulares"
			Public Shared SitFiscal_Dependentes As String = "SitFiscal_Dependentes"
			Public Shared HorarioCompleto As String = "HorarioCompleto"
			Public Shared TaxaEfetivaMensalIRS As String = "TaxaEfetivaMensalIRS"
			Public Shared TipoProcessamento As String = "TipoProcessamento"
			Public Shared TaxaReducaoSalarial As String = "TaxaReducaoSalarial"
			Public Shared TipoProcessamentoAngola As String = "TipoProcessamentoAngola"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared TaxaIRSParaRetroactivo As String = "TaxaIRSParaRetroactivo"
			Public Shared ProcessoDocente As String = "ProcessoDocente"
			Public Shared Vinculo As String = "Vinculo"
			Public Shared TaxaEntidadeCGA As String = "TaxaEntidadeCGA"
			Public Shared TipoReducaoTaxaIRS As String = "TipoReducaoTaxaIRS"
			Public Shared TipoReducaoTaxaIRSValor As String = "TipoReducaoTaxaIRSValor"
			Public Shared GravouSemRecalcularDesc As String = "GravouSemRecalcularDesc"
			Public Shared ValorAbonosParaRetroactivo As String = "ValorAbonosParaRetroactivo"
			Public Shared CreatedBy As String = "CreatedBy"
		End Structure
#End Region
	End Class
End Namespace
