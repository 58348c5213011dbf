Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosBaseRetroactivos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosBaseRetroactivo
		Inherits ActiveRecord(Of VencimentosBaseRetroactivo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds an empty record ready to be filled in and inserted. Every constructor calls
		''' SetSQLProps first, so the shared table schema exists before any step that works with
		''' this table's columns.
		''' </summary>
		Public Sub New()
			' This has to run before InitSetDefaults. The defaults are applied to the columns that
			' GetTableSchema registers, and on a first construction those columns do not exist
			' until this call returns.
			SetSQLProps()
			InitSetDefaults()
			' MarkNew flags the instance as a new row, so a later save of this record goes down
			' the insert path rather than the update path.
			MarkNew()
		End Sub

		''' <summary>
		''' Builds a new record. The caller chooses whether the base class applies the database
		''' defaults (True) or applies no defaults at all (False). SetDefaults is never called here,
		''' unlike in the parameterless constructor.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			' With False, neither ForceDefaults nor SetDefaults runs, so every column keeps
			' whatever value the base class starts it with. The nullable getters below then report
			' 0, False or 1 Jan 1900 until a value is set.
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			' MarkNew is applied whichever branch ran, so both new-record constructors produce an
			' instance that will be inserted when saved.
			MarkNew()
		End Sub

		''' <summary>
		''' A thin wrapper around the base class SetDefaults. Three constructors call it after
		''' SetSQLProps, and it is the one place to change if default handling for this table ever
		''' needs an extra step.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads one existing row, identified by its primary key (the PK_VencimentosBaseRetroactivo
		''' column). keyID is typed Object and passed through unchanged, so the caller must supply a
		''' value the provider can compare with an Int32 key.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			' MarkNew is deliberately absent here. Whether the instance counts as new or as
			' already stored is left entirely to LoadByKey, and that state decides between insert
			' and update on save.
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by an arbitrary column instead of the key. Pass a name from the Columns
		''' structure, for example Columns.Mes with 3, so the string matches a ColumnName registered
		''' in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			' Defaults are set before loading, so any column that LoadByParam does not overwrite
			' keeps its default value rather than being left empty.
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared and protected, so constructors and static accessors can call it without an
		''' instance. Repeated calls cost little because GetTableSchema returns at once once the
		''' schema is initialised.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' The single entry point for the table metadata. CreateQuery, the typed column accessors
		''' and, indirectly, the constructors all read from it, and it builds the schema lazily on
		''' first use.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' BaseSchema stays Nothing until GetTableSchema assigns it at the end of its
				' build. The first caller therefore triggers the full build, and every later
				' caller gets the cached table.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Describes all 36 columns of the table in a fixed order, publishes the result as
		''' BaseSchema and registers it with the named provider. The order of the Add calls is the
		''' index order the typed column accessors rely on.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' Guards against building and registering the schema twice. Without it, every
			' constructor call would create a fresh column collection and call AddSchema again for
			' the same table name.
			If Not IsSchemaInitialized Then
				' The table name and provider name here must match the literals passed to
				' AddSchema at the end of this method. Otherwise the provider would hold the
				' schema under a different table or connection than the one queries use.
				Dim schema As New TableSchema.Table("VencimentosBaseRetroactivos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				' The owner schema is fixed to dbo, so the generated SQL targets that schema
				' regardless of the connection's default.
				schema.SchemaName = "dbo"

				' Column index 0. Despite its prefix it is declared nullable and not a foreign
				' key, so the schema holds no relation to another table and nothing here stops the
				' value from being empty.
				Dim colvarFk_VencimentoBase As New TableSchema.TableColumn(schema)
				colvarFk_VencimentoBase.ColumnName = "FK_VencimentoBase"
				colvarFk_VencimentoBase.DataType = DbType.Int32
				colvarFk_VencimentoBase.MaxLength = 0
				colvarFk_VencimentoBase.AutoIncrement = False
				colvarFk_VencimentoBase.IsNullable = True
				colvarFk_VencimentoBase.IsPrimaryKey = False
				' IsForeignKey is False, so this schema declares no relation between this column
				' and any other table.
				colvarFk_VencimentoBase.IsForeignKey = False
				colvarFk_VencimentoBase.IsReadOnly = False
				schema.Columns.Add(colvarFk_VencimentoBase)

				' Index 1, an Int32 that is nullable like every non-key column. The Mes property
				' maps a database null to 0, so MesHasValue is the way to tell a missing value
				' from a stored zero.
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

				' Index 2, the first of the Double columns. Most money, index and count columns in
				' this table use Double, so their values carry binary floating-point rounding
				' rather than exact decimal amounts.
				Dim colvarVencimentoMes As New TableSchema.TableColumn(schema)
				colvarVencimentoMes.ColumnName = "VencimentoMes"
				colvarVencimentoMes.DataType = DbType.Double
				colvarVencimentoMes.MaxLength = 0
				colvarVencimentoMes.AutoIncrement = False
				colvarVencimentoMes.IsNullable = True
				colvarVencimentoMes.IsPrimaryKey = False
				colvarVencimentoMes.IsForeignKey = False
				colvarVencimentoMes.IsReadOnly = False
				schema.Columns.Add(colvarVencimentoMes)

				' Index 3, the only Boolean column. SinalPositivo reads a null as False, so a row
				' with no sign stored looks the same as one explicitly set to False unless
				' SinalPositivoHasValue is checked.
				Dim colvarSinalPositivo As New TableSchema.TableColumn(schema)
				colvarSinalPositivo.ColumnName = "SinalPositivo"
				colvarSinalPositivo.DataType = DbType.Boolean
				colvarSinalPositivo.MaxLength = 0
				colvarSinalPositivo.AutoIncrement = False
				colvarSinalPositivo.IsNullable = True
				colvarSinalPositivo.IsPrimaryKey = False
				colvarSinalPositivo.IsForeignKey = False
				colvarSinalPositivo.IsReadOnly = False
				schema.Columns.Add(colvarSinalPositivo)

				' Index 4. Columns 4 through 12 all follow the same nullable Double shape; only
				' their position and name differ.
				Dim colvarValorFixo As New TableSchema.TableColumn(schema)
				colvarValorFixo.ColumnName = "ValorFixo"
				colvarValorFixo.DataType = DbType.Double
				colvarValorFixo.MaxLength = 0
				colvarValorFixo.AutoIncrement = False
				colvarValorFixo.IsNullable = True
				colvarValorFixo.IsPrimaryKey = False
				colvarValorFixo.IsForeignKey = False
				colvarValorFixo.IsReadOnly = False
				schema.Columns.Add(colvarValorFixo)

				Dim colvarPrevistoMeses As New TableSchema.TableColumn(schema)
				colvarPrevistoMeses.ColumnName = "PrevistoMeses"
				colvarPrevistoMeses.DataType = DbType.Double
				colvarPrevistoMeses.MaxLength = 0
				colvarPrevistoMeses.AutoIncrement = False
				colvarPrevistoMeses.IsNullable = True
				colvarPrevistoMeses.IsPrimaryKey = False
				colvarPrevistoMeses.IsForeignKey = False
				colvarPrevistoMeses.IsReadOnly = False
				schema.Columns.Add(colvarPrevistoMeses)

				Dim colvarPrevistoDias As New TableSchema.TableColumn(schema)
				colvarPrevistoDias.ColumnName = "PrevistoDias"
				colvarPrevistoDias.DataType = DbType.Double
				colvarPrevistoDias.MaxLength = 0
				colvarPrevistoDias.AutoIncrement = False
				colvarPrevistoDias.IsNullable = True
				colvarPrevistoDias.IsPrimaryKey = False
				colvarPrevistoDias.IsForeignKey = False
				colvarPrevistoDias.IsReadOnly = False
				schema.Columns.Add(colvarPrevistoDias)

				Dim colvarPrevistoTotal As New TableSchema.TableColumn(schema)
				colvarPrevistoTotal.ColumnName = "PrevistoTotal"
				colvarPrevistoTotal.DataType = DbType.Double
				colvarPrevistoTotal.MaxLength = 0
				colvarPrevistoTotal.AutoIncrement = False
				colvarPrevistoTotal.IsNullable = True
				colvarPrevistoTotal.IsPrimaryKey = False
				colvarPrevistoTotal.IsForeignKey = False
				colvarPrevistoTotal.IsReadOnly = False
				schema.Columns.Add(colvarPrevistoTotal)

				Dim colvarIndiceAnterior As New TableSchema.TableColumn(schema)
				colvarIndiceAnterior.ColumnName = "IndiceAnterior"
				colvarIndiceAnterior.DataType = DbType.Double
				colvarIndiceAnterior.MaxLength = 0
				colvarIndiceAnterior.AutoIncrement = False
				colvarIndiceAnterior.IsNullable = True
				colvarIndiceAnterior.IsPrimaryKey = False
				colvarIndiceAnterior.IsForeignKey = False
				colvarIndiceAnterior.IsReadOnly = False
				schema.Columns.Add(colvarIndiceAnterior)

				Dim colvarValorIndiceAnterior As New TableSchema.TableColumn(schema)
				colvarValorIndiceAnterior.ColumnName = "ValorIndiceAnterior"
				colvarValorIndiceAnterior.DataType = DbType.Double
				colvarValorIndiceAnterior.MaxLength = 0
				colvarValorIndiceAnterior.AutoIncrement = False
				colvarValorIndiceAnterior.IsNullable = True
				colvarValorIndiceAnterior.IsPrimaryKey = False
				colvarValorIndiceAnterior.IsForeignKey = False
				colvarValorIndiceAnterior.IsReadOnly = False
				schema.Columns.Add(colvarValorIndiceAnterior)

				Dim colvarIndiceActual As New TableSchema.TableColumn(schema)
				colvarIndiceActual.ColumnName = "IndiceActual"
				colvarIndiceActual.DataType = DbType.Double
				colvarIndiceActual.MaxLength = 0
				colvarIndiceActual.AutoIncrement = False
				colvarIndiceActual.IsNullable = True
				colvarIndiceActual.IsPrimaryKey = False
				colvarIndiceActual.IsForeignKey = False
				colvarIndiceActual.IsReadOnly = False
				schema.Columns.Add(colvarIndiceActual)

				Dim colvarValorIndiceActual As New TableSchema.TableColumn(schema)
				colvarValorIndiceActual.ColumnName = "ValorIndiceActual"
				colvarValorIndiceActual.DataType = DbType.Double
				colvarValorIndiceActual.MaxLength = 0
				colvarValorIndiceActual.AutoIncrement = False
				colvarValorIndiceActual.IsNullable = True
				colvarValorIndiceActual.IsPrimaryKey = False
				colvarValorIndiceActual.IsForeignKey = False
				colvarValorIndiceActual.IsReadOnly = False
				schema.Columns.Add(colvarValorIndiceActual)

				Dim colvarDiferencaIndices As New TableSchema.TableColumn(schema)
				colvarDiferencaIndices.ColumnName = "DiferencaIndices"
				colvarDiferencaIndices.DataType = DbType.Double
				colvarDiferencaIndices.MaxLength = 0
				colvarDiferencaIndices.AutoIncrement = False
				colvarDiferencaIndices.IsNullable = True
				colvarDiferencaIndices.IsPrimaryKey = False
				colvarDiferencaIndices.IsForeignKey = False
				colvarDiferencaIndices.IsReadOnly = False
				schema.Columns.Add(colvarDiferencaIndices)

				' Index 13. MesesR is an Int32, whereas DiasR at index 16 is a Double. A
				' fractional day count can therefore be stored, but only whole months can.
				Dim colvarMesesR As New TableSchema.TableColumn(schema)
				colvarMesesR.ColumnName = "MesesR"
				colvarMesesR.DataType = DbType.Int32
				colvarMesesR.MaxLength = 0
				colvarMesesR.AutoIncrement = False
				colvarMesesR.IsNullable = True
				colvarMesesR.IsPrimaryKey = False
				colvarMesesR.IsForeignKey = False
				colvarMesesR.IsReadOnly = False
				schema.Columns.Add(colvarMesesR)

				' Index 14, a nullable DateTime. Its property substitutes 1 Jan 1900 for null, and
				' DataDias at 17 and DataEfeitoHorario at 26 follow the same pattern.
				Dim colvarDataMeses As New TableSchema.TableColumn(schema)
				colvarDataMeses.ColumnName = "DataMeses"
				colvarDataMeses.DataType = DbType.DateTime
				colvarDataMeses.MaxLength = 0
				colvarDataMeses.AutoIncrement = False
				colvarDataMeses.IsNullable = True
				colvarDataMeses.IsPrimaryKey = False
				colvarDataMeses.IsForeignKey = False
				colvarDataMeses.IsReadOnly = False
				schema.Columns.Add(colvarDataMeses)

				Dim colvarValorMesesR As New TableSchema.TableColumn(schema)
				colvarValorMesesR.ColumnName = "ValorMesesR"
				colvarValorMesesR.DataType = DbType.Double
				colvarValorMesesR.MaxLength = 0
				colvarValorMesesR.AutoIncrement = False
				colvarValorMesesR.IsNullable = True
				colvarValorMesesR.IsPrimaryKey = False
				colvarValorMesesR.IsForeignKey = False
				colvarValorMesesR.IsReadOnly = False
				schema.Columns.Add(colvarValorMesesR)

				Dim colvarDiasR As New TableSchema.TableColumn(schema)
				colvarDiasR.ColumnName = "DiasR"
				colvarDiasR.DataType = DbType.Double
				colvarDiasR.MaxLength = 0
				colvarDiasR.AutoIncrement = False
				colvarDiasR.IsNullable = True
				colvarDiasR.IsPrimaryKey = False
				colvarDiasR.IsForeignKey = False
				colvarDiasR.IsReadOnly = False
				schema.Columns.Add(colvarDiasR)

				Dim colvarDataDias As New TableSchema.TableColumn(schema)
				colvarDataDias.ColumnName = "DataDias"
				colvarDataDias.DataType = DbType.DateTime
				colvarDataDias.MaxLength = 0
				colvarDataDias.AutoIncrement = False
				colvarDataDias.IsNullable = True
				colvarDataDias.IsPrimaryKey = False
				colvarDataDias.IsForeignKey = False
				colvarDataDias.IsReadOnly = False
				schema.Columns.Add(colvarDataDias)

				Dim colvarValorDiasR As New TableSchema.TableColumn(schema)
				colvarValorDiasR.ColumnName = "ValorDiasR"
				colvarValorDiasR.DataType = DbType.Double
				colvarValorDiasR.MaxLength = 0
				colvarValorDiasR.AutoIncrement = False
				colvarValorDiasR.IsNullable = True
				colvarValorDiasR.IsPrimaryKey = False
				colvarValorDiasR.IsForeignKey = False
				colvarValorDiasR.IsReadOnly = False
				schema.Columns.Add(colvarValorDiasR)

				Dim colvarHorasAnteriores As New TableSchema.TableColumn(schema)
				colvarHorasAnteriores.ColumnName = "HorasAnteriores"
				colvarHorasAnteriores.DataType = DbType.Double
				colvarHorasAnteriores.MaxLength = 0
				colvarHorasAnteriores.AutoIncrement = False
				colvarHorasAnteriores.IsNullable = True
				colvarHorasAnteriores.IsPrimaryKey = False
				colvarHorasAnteriores.IsForeignKey = False
				colvarHorasAnteriores.IsReadOnly = False
				schema.Columns.Add(colvarHorasAnteriores)

				' Index 20, the first of the three String columns; HorarioActual at 23 and
				' DiferencaHorario at 27 are the other two. Their properties pass null through as
				' Nothing instead of substituting a value, and they have no HasValue companions.
				Dim colvarHorarioAnterior As New TableSchema.TableColumn(schema)
				colvarHorarioAnterior.ColumnName = "HorarioAnterior"
				colvarHorarioAnterior.DataType = DbType.String
				colvarHorarioAnterior.MaxLength = 0
				colvarHorarioAnterior.AutoIncrement = False
				colvarHorarioAnterior.IsNullable = True
				colvarHorarioAnterior.IsPrimaryKey = False
				colvarHorarioAnterior.IsForeignKey = False
				colvarHorarioAnterior.IsReadOnly = False
				schema.Columns.Add(colvarHorarioAnterior)

				Dim colvarValorHorasAnterior As New TableSchema.TableColumn(schema)
				colvarValorHorasAnterior.ColumnName = "ValorHorasAnterior"
				colvarValorHorasAnterior.DataType = DbType.Double
				colvarValorHorasAnterior.MaxLength = 0
				colvarValorHorasAnterior.AutoIncrement = False
				colvarValorHorasAnterior.IsNullable = True
				colvarValorHorasAnterior.IsPrimaryKey = False
				colvarValorHorasAnterior.IsForeignKey = False
				colvarValorHorasAnterior.IsReadOnly = False
				schema.Columns.Add(colvarValorHorasAnterior)

				Dim colvarHorasActual As New TableSchema.TableColumn(schema)
				colvarHorasActual.ColumnName = "HorasActual"
				colvarHorasActual.DataType = DbType.Double
				colvarHorasActual.MaxLength = 0
				colvarHorasActual.AutoIncrement = False
				colvarHorasActual.IsNullable = True
				colvarHorasActual.IsPrimaryKey = False
				colvarHorasActual.IsForeignKey = False
				colvarHorasActual.IsReadOnly = False
				schema.Columns.Add(colvarHorasActual)

				Dim colvarHorarioActual As New TableSchema.TableColumn(schema)
				colvarHorarioActual.ColumnName = "HorarioActual"
				colvarHorarioActual.DataType = DbType.String
				colvarHorarioActual.MaxLength = 0
				colvarHorarioActual.AutoIncrement = False
				colvarHorarioActual.IsNullable = True
				colvarHorarioActual.IsPrimaryKey = False
				colvarHorarioActual.IsForeignKey = False
				colvarHorarioActual.IsReadOnly = False
				schema.Columns.Add(colvarHorarioActual)

				Dim colvarValorHorasActual As New TableSchema.TableColumn(schema)
				colvarValorHorasActual.ColumnName = "ValorHorasActual"
				colvarValorHorasActual.DataType = DbType.Double
				colvarValorHorasActual.MaxLength = 0
				colvarValorHorasActual.AutoIncrement = False
				colvarValorHorasActual.IsNullable = True
				colvarValorHorasActual.IsPrimaryKey = False
				colvarValorHorasActual.IsForeignKey = False
				colvarValorHorasActual.IsReadOnly = False
				schema.Columns.Add(colvarValorHorasActual)

				Dim colvarDiasHorario As New TableSchema.TableColumn(schema)
				colvarDiasHorario.ColumnName = "DiasHorario"
				colvarDiasHorario.DataType = DbType.Double
				colvarDiasHorario.MaxLength = 0
				colvarDiasHorario.AutoIncrement = False
				colvarDiasHorario.IsNullable = True
				colvarDiasHorario.IsPrimaryKey = False
				colvarDiasHorario.IsForeignKey = False
				colvarDiasHorario.IsReadOnly = False
				schema.Columns.Add(colvarDiasHorario)

				Dim colvarDataEfeitoHorario As New TableSchema.TableColumn(schema)
				colvarDataEfeitoHorario.ColumnName = "DataEfeitoHorario"
				colvarDataEfeitoHorario.DataType = DbType.DateTime
				colvarDataEfeitoHorario.MaxLength = 0
				colvarDataEfeitoHorario.AutoIncrement = False
				colvarDataEfeitoHorario.IsNullable = True
				colvarDataEfeitoHorario.IsPrimaryKey = False
				colvarDataEfeitoHorario.IsForeignKey = False
				colvarDataEfeitoHorario.IsReadOnly = False
				schema.Columns.Add(colvarDataEfeitoHorario)

				Dim colvarDiferencaHorario As New TableSchema.TableColumn(schema)
				colvarDiferencaHorario.ColumnName = "DiferencaHorario"
				colvarDiferencaHorario.DataType = DbType.String
				colvarDiferencaHorario.MaxLength = 0
				colvarDiferencaHorario.AutoIncrement = False
				colvarDiferencaHorario.IsNullable = True
				colvarDiferencaHorario.IsPrimaryKey = False
				colvarDiferencaHorario.IsForeignKey = False
				colvarDiferencaHorario.IsReadOnly = False
				schema.Columns.Add(colvarDiferencaHorario)

				Dim colvarTotalAlteracaoHorario As New TableSchema.TableColumn(schema)
				colvarTotalAlteracaoHorario.ColumnName = "TotalAlteracaoHorario"
				colvarTotalAlteracaoHorario.DataType = DbType.Double
				colvarTotalAlteracaoHorario.MaxLength = 0
				colvarTotalAlteracaoHorario.AutoIncrement = False
				colvarTotalAlteracaoHorario.IsNullable = True
				colvarTotalAlteracaoHorario.IsPrimaryKey = False
				colvarTotalAlteracaoHorario.IsForeignKey = False
				colvarTotalAlteracaoHorario.IsReadOnly = False
				schema.Columns.Add(colvarTotalAlteracaoHorario)

				' Index 29, another nullable Double. The name is used exactly as it appears in the
				' database, and the Columns structure repeats it character for character.
				Dim colvarTosybeNiaactivoMes As New TableSchema.TableColumn(schema)
				colvarTosybeNiaactivoMes.ColumnName = "TosybeNiaactivoMes"
				colvarTosybeNiaactivoMes.DataType = DbType.Double
				colvarTosybeNiaactivoMes.MaxLength = 0
				colvarTosybeNiaactivoMes.AutoIncrement = False
				colvarTosybeNiaactivoMes.IsNullable = True
				colvarTosybeNiaactivoMes.IsPrimaryKey = False
				colvarTosybeNiaactivoMes.IsForeignKey = False
				colvarTosybeNiaactivoMes.IsReadOnly = False
				schema.Columns.Add(colvarTosybeNiaactivoMes)

				' Indexes 30 to 34 are the last nullable Double columns, added just before the
				' key, so each typed accessor from IRSDescontadoColumn onward depends on this
				' exact sequence.
				Dim colvarIRSDescontado As New TableSchema.TableColumn(schema)
				colvarIRSDescontado.ColumnName = "IRSDescontado"
				colvarIRSDescontado.DataType = DbType.Double
				colvarIRSDescontado.MaxLength = 0
				colvarIRSDescontado.AutoIncrement = False
				colvarIRSDescontado.IsNullable = True
				colvarIRSDescontado.IsPrimaryKey = False
				colvarIRSDescontado.IsForeignKey = False
				colvarIRSDescontado.IsReadOnly = False
				schema.Columns.Add(colvarIRSDescontado)

				Dim colvarIRSADescontar As New TableSchema.TableColumn(schema)
				colvarIRSADescontar.ColumnName = "IRSADescontar"
				colvarIRSADescontar.DataType = DbType.Double
				colvarIRSADescontar.MaxLength = 0
				colvarIRSADescontar.AutoIncrement = False
				colvarIRSADescontar.IsNullable = True
				colvarIRSADescontar.IsPrimaryKey = False
				colvarIRSADescontar.IsForeignKey = False
				colvarIRSADescontar.IsReadOnly = False
				schema.Columns.Add(colvarIRSADescontar)

				Dim colvarIRSDiferenca As New TableSchema.TableColumn(schema)
				colvarIRSDiferenca.ColumnName = "IRSDiferenca"
				colvarIRSDiferenca.DataType = DbType.Double
				colvarIRSDiferenca.MaxLength = 0
				colvarIRSDiferenca.AutoIncrement = False
				colvarIRSDiferenca.IsNullable = True
				colvarIRSDiferenca.IsPrimaryKey = False
				colvarIRSDiferenca.IsForeignKey = False
				colvarIRSDiferenca.IsReadOnly = False
				schema.Columns.Add(colvarIRSDiferenca)

				Dim colvarValorAltPosicionamentoRemun As New TableSchema.TableColumn(schema)
				colvarValorAltPosicionamentoRemun.ColumnName = "ValorAltPosicionamentoRemun"
				colvarValorAltPosicionamentoRemun.DataType = DbType.Double
				colvarValorAltPosicionamentoRemun.MaxLength = 0
				colvarValorAltPosicionamentoRemun.AutoIncrement = False
				colvarValorAltPosicionamentoRemun.IsNullable = True
				colvarValorAltPosicionamentoRemun.IsPrimaryKey = False
				colvarValorAltPosicionamentoRemun.IsForeignKey = False
				colvarValorAltPosicionamentoRemun.IsReadOnly = False
				schema.Columns.Add(colvarValorAltPosicionamentoRemun)

				Dim colvarTaxaAplicadaIRSRetroativos As New TableSchema.TableColumn(schema)
				colvarTaxaAplicadaIRSRetroativos.ColumnName = "TaxaAplicadaIRSRetroativos"
				colvarTaxaAplicadaIRSRetroativos.DataType = DbType.Double
				colvarTaxaAplicadaIRSRetroativos.MaxLength = 0
				colvarTaxaAplicadaIRSRetroativos.AutoIncrement = False
				colvarTaxaAplicadaIRSRetroativos.IsNullable = True
				colvarTaxaAplicadaIRSRetroativos.IsPrimaryKey = False
				colvarTaxaAplicadaIRSRetroativos.IsForeignKey = False
				colvarTaxaAplicadaIRSRetroativos.IsReadOnly = False
				schema.Columns.Add(colvarTaxaAplicadaIRSRetroativos)

				' Index 35, the last column and the only one that is non-nullable and the primary
				' key. LoadByKey resolves keyID against this column, and
				' Pk_VencimentosBaseRetroactivoColumn fetches it by that final position.
				Dim colvarPk_VencimentosBaseRetroactivo As New TableSchema.TableColumn(schema)
				colvarPk_VencimentosBaseRetroactivo.ColumnName = "PK_VencimentosBaseRetroactivo"
				colvarPk_VencimentosBaseRetroactivo.DataType = DbType.Int32
				colvarPk_VencimentosBaseRetroactivo.MaxLength = 0
				' Marked auto-increment, so the database assigns the key on insert and the value
				' read before the first save does not identify a row.
				colvarPk_VencimentosBaseRetroactivo.AutoIncrement = True
				colvarPk_VencimentosBaseRetroactivo.IsNullable = False
				colvarPk_VencimentosBaseRetroactivo.IsPrimaryKey = True
				colvarPk_VencimentosBaseRetroactivo.IsForeignKey = False
				colvarPk_VencimentosBaseRetroactivo.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentosBaseRetroactivo)

				' Assigned only after all 36 columns have been added, so any reader that finds
				' BaseSchema non-Nothing sees the complete column list.
				BaseSchema = schema
				' Registers the finished schema with the provider under the table name, so
				' provider-level lookups by that name find the same column definitions this class
				' uses.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosBaseRetroactivos", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new query object bound to this table. Because it goes through Schema, calling
		''' it before any record is constructed still builds the schema first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The value property for index 0. Reads go through a nullable Integer and turn null into
		''' 0, so a row with no link stored reports 0, the same as a row that actually stores 0.
		''' </summary>
		<XmlAttribute("Fk_VencimentoBase")> _
		Public Property Fk_VencimentoBase() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_VencimentoBase)
				' The null check separates a missing value from a real one. A database null
				' arrives here as Nothing and is replaced by 0 rather than raising an error on
				' .Value.
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' The setter always stores a concrete Integer, so this property alone can never
				' put a null back. Clearing the column goes through Fk_VencimentoBaseHasValue =
				' False.
				SetColumnValue(Columns.Fk_VencimentoBase, value)
			End Set
		End Property

		''' <summary>
		''' The companion flag for the column above. It is excluded from XML serialisation, so
		''' serialised output carries only the value attribute, and a null column is written out as
		''' 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_VencimentoBaseHasValue() As Boolean
			Get
				' True only when the stored value is not null. A stored 0 reports True, which is
				' the case the value property alone cannot show.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_VencimentoBase) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first, so that setting the flag to True can tell
				' whether a value is already present before deciding what to write.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_VencimentoBase)
				' False clears the column to null. True with no value stores 0 as a placeholder.
				' True with an existing value leaves it alone, so a stored 12 stays 12.
				If Not value Then
					SetColumnValue(Columns.Fk_VencimentoBase, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_VencimentoBase, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The Mes value property, backed by an Int32 column at index 1. Null reads as 0, and
		''' because 0 is also a legal stored number, check MesHasValue before relying on it.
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
		''' XML-ignored, like every HasValue flag. Deserialising a record therefore calls only the
		''' Mes setter: a record serialised with a null Mes writes Mes="0" and comes back with 0
		''' stored, not null.
		''' </summary>
		<XmlIgnore()> _
		Public Property MesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Mes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If Not value Then
					' Setting MesHasValue to False writes Nothing, which leaves the column null
					' until a later save writes the row. Reading Mes afterwards gives 0.
					SetColumnValue(Columns.Mes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A Double value property that maps null to 0. Any arithmetic done on it by callers
		''' silently treats a missing amount as zero.
		''' </summary>
		<XmlAttribute("VencimentoMes")> _
		Public Property VencimentoMes() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoMes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.VencimentoMes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property VencimentoMesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoMes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' As with each HasValue setter, True only fills in 0 when the column is null; an
				' existing 850.5 is kept unchanged.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoMes)
				If Not value Then
					SetColumnValue(Columns.VencimentoMes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.VencimentoMes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The Boolean property returns False for null, so callers cannot tell an unset sign from a
		''' negative one without SinalPositivoHasValue.
		''' </summary>
		<XmlAttribute("SinalPositivo")> _
		Public Property SinalPositivo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SinalPositivo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SinalPositivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SinalPositivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SinalPositivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SinalPositivo)
				If Not value Then
					SetColumnValue(Columns.SinalPositivo, Nothing)
				ElseIf columnValue Is Nothing Then
					' The placeholder for a Boolean column is False rather than 0. Setting
					' SinalPositivoHasValue = True on a null row therefore makes SinalPositivo
					' read False with the flag now True.
					SetColumnValue(Columns.SinalPositivo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same nullable Double pattern as the other value properties. The getter never throws for
		''' null because the Nothing check comes before .Value.
		''' </summary>
		<XmlAttribute("ValorFixo")> _
		Public Property ValorFixo() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorFixo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorFixo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorFixoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorFixo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorFixo)
				If Not value Then
					SetColumnValue(Columns.ValorFixo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorFixo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' PrevistoMeses, PrevistoDias and PrevistoTotal are three independent columns. Nothing in
		''' this class computes or checks one from the others, so keeping them consistent is up to
		''' whoever sets them.
		''' </summary>
		<XmlAttribute("PrevistoMeses")> _
		Public Property PrevistoMeses() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.PrevistoMeses)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.PrevistoMeses, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PrevistoMesesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.PrevistoMeses) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.PrevistoMeses)
				If Not value Then
					SetColumnValue(Columns.PrevistoMeses, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PrevistoMeses, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Backed by a Double column, so a value such as 2.5 is kept exactly as given; no rounding
		''' to whole days happens here.
		''' </summary>
		<XmlAttribute("PrevistoDias")> _
		Public Property PrevistoDias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.PrevistoDias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.PrevistoDias, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PrevistoDiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.PrevistoDias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.PrevistoDias)
				If Not value Then
					SetColumnValue(Columns.PrevistoDias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PrevistoDias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The stored total is read back as saved. Null maps to 0 in the same way as its two
		''' neighbouring columns.
		''' </summary>
		<XmlAttribute("PrevistoTotal")> _
		Public Property PrevistoTotal() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.PrevistoTotal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.PrevistoTotal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PrevistoTotalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.PrevistoTotal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.PrevistoTotal)
				If Not value Then
					SetColumnValue(Columns.PrevistoTotal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PrevistoTotal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' IndiceAnterior and IndiceActual and their value columns are separate stored numbers.
		''' DiferencaIndices is not derived from them in this class; it is simply another column.
		''' </summary>
		<XmlAttribute("IndiceAnterior")> _
		Public Property IndiceAnterior() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.IndiceAnterior)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.IndiceAnterior, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IndiceAnteriorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.IndiceAnterior) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.IndiceAnterior)
				If Not value Then
					SetColumnValue(Columns.IndiceAnterior, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IndiceAnterior, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null-to-0 mapping for index 9. If both this and ValorIndiceActual are null, they read 0
		''' and 0, exactly as if both had been saved as zero.
		''' </summary>
		<XmlAttribute("ValorIndiceAnterior")> _
		Public Property ValorIndiceAnterior() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorIndiceAnterior)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorIndiceAnterior, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorIndiceAnteriorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorIndiceAnterior) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorIndiceAnterior)
				If Not value Then
					SetColumnValue(Columns.ValorIndiceAnterior, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorIndiceAnterior, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Value property for index 10. The getter and setter use the name from the Columns
		''' structure, so renaming the database column means changing only that one string.
		''' </summary>
		<XmlAttribute("IndiceActual")> _
		Public Property IndiceActual() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.IndiceActual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.IndiceActual, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IndiceActualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.IndiceActual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.IndiceActual)
				If Not value Then
					SetColumnValue(Columns.IndiceActual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IndiceActual, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same pattern as ValorIndiceAnterior. Use ValorIndiceActualHasValue to avoid mistaking an
		''' unset value for a zero amount.
		''' </summary>
		<XmlAttribute("ValorIndiceActual")> _
		Public Property ValorIndiceActual() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorIndiceActual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorIndiceActual, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorIndiceActualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorIndiceActual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorIndiceActual)
				If Not value Then
					SetColumnValue(Columns.ValorIndiceActual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorIndiceActual, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A stored Double read back unchanged. Reading it with the column null gives 0, which
		''' looks the same as an equal pair of indices unless DiferencaIndicesHasValue is checked.
		''' </summary>
		<XmlAttribute("DiferencaIndices")> _
		Public Property DiferencaIndices() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DiferencaIndices)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DiferencaIndices, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiferencaIndicesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DiferencaIndices) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DiferencaIndices)
				If Not value Then
					SetColumnValue(Columns.DiferencaIndices, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DiferencaIndices, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' One of only three Int32 value properties, with Fk_VencimentoBase and Mes. Assigning from
		''' a Double in caller code relies on the Option Strict Off conversion, which rounds, for
		''' example 2.5 becomes 2 by banker's rounding.
		''' </summary>
		<XmlAttribute("MesesR")> _
		Public Property MesesR() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MesesR)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.MesesR, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MesesRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.MesesR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MesesR)
				If Not value Then
					SetColumnValue(Columns.MesesR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MesesR, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null maps to 1 Jan 1900 rather than DateTime.MinValue. A stored date of 1 Jan 1900 is
		''' therefore indistinguishable from null without DataMesesHasValue.
		''' </summary>
		<XmlAttribute("DataMeses")> _
		Public Property DataMeses() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataMeses)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataMeses, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataMesesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataMeses) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataMeses)
				If Not value Then
					SetColumnValue(Columns.DataMeses, Nothing)
				ElseIf columnValue Is Nothing Then
					' Setting DataMesesHasValue to True on a null row stores 1 Jan 1900, the same
					' sentinel the getter returns, so the value read back does not change while
					' the flag flips to True.
					SetColumnValue(Columns.DataMeses, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable Double with the 0 fallback. Like every other value column, it is independent of
		''' MesesR as far as this class is concerned.
		''' </summary>
		<XmlAttribute("ValorMesesR")> _
		Public Property ValorMesesR() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorMesesR)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorMesesR, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorMesesRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorMesesR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorMesesR)
				If Not value Then
					SetColumnValue(Columns.ValorMesesR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorMesesR, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' DiasR is a Double while MesesR is an Integer. A value such as 3.5 days survives here,
		''' whereas MesesR would round a fraction on assignment.
		''' </summary>
		<XmlAttribute("DiasR")> _
		Public Property DiasR() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DiasR)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DiasR, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiasRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DiasR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DiasR)
				If Not value Then
					SetColumnValue(Columns.DiasR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DiasR, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same 1 Jan 1900 sentinel as DataMeses. Comparisons against a real date will treat an
		''' unset DataDias as very early.
		''' </summary>
		<XmlAttribute("DataDias")> _
		Public Property DataDias() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDias)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataDias, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataDiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDias)
				If Not value Then
					SetColumnValue(Columns.DataDias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataDias, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. The HasValue setter below writes 0 only when the column is currently
		''' null.
		''' </summary>
		<XmlAttribute("ValorDiasR")> _
		Public Property ValorDiasR() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDiasR)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDiasR, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorDiasRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDiasR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDiasR)
				If Not value Then
					SetColumnValue(Columns.ValorDiasR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDiasR, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A Double hour count, so fractional hours such as 37.5 are stored as given.
		''' </summary>
		<XmlAttribute("HorasAnteriores")> _
		Public Property HorasAnteriores() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasAnteriores)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.HorasAnteriores, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property HorasAnterioresHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.HorasAnteriores) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasAnteriores)
				If Not value Then
					SetColumnValue(Columns.HorasAnteriores, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasAnteriores, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A String property with no null substitution, so it can return Nothing. With no HasValue
		''' flag, a null is simply Nothing here and assigning Nothing writes a null.
		''' </summary>
		<XmlAttribute("HorarioAnterior")> _
		Public Property HorarioAnterior() As String
			Get
				' GetColumnValue(Of String) is used directly because String is already a reference
				' type and can carry Nothing without a Nullable wrapper.
				Return GetColumnValue(Of String)(Columns.HorarioAnterior)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HorarioAnterior, value)
			End Set
		End Property

		''' <summary>
		''' Nullable Double value property for index 21, following the same null-to-0 rule.
		''' </summary>
		<XmlAttribute("ValorHorasAnterior")> _
		Public Property ValorHorasAnterior() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorHorasAnterior)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorHorasAnterior, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorHorasAnteriorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorHorasAnterior) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorHorasAnterior)
				If Not value Then
					SetColumnValue(Columns.ValorHorasAnterior, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorHorasAnterior, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The Actual counterpart of HorasAnteriores. The two are stored separately and never
		''' compared in this class.
		''' </summary>
		<XmlAttribute("HorasActual")> _
		Public Property HorasActual() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasActual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.HorasActual, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property HorasActualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.HorasActual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasActual)
				If Not value Then
					SetColumnValue(Columns.HorasActual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasActual, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Like HorarioAnterior, it returns Nothing for null and has no HasValue companion, so
		''' callers must guard string operations against Nothing.
		''' </summary>
		<XmlAttribute("HorarioActual")> _
		Public Property HorarioActual() As String
			Get
				Return GetColumnValue(Of String)(Columns.HorarioActual)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HorarioActual, value)
			End Set
		End Property

		''' <summary>
		''' Index 24, nullable Double with the 0 fallback.
		''' </summary>
		<XmlAttribute("ValorHorasActual")> _
		Public Property ValorHorasActual() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorHorasActual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorHorasActual, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorHorasActualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorHorasActual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorHorasActual)
				If Not value Then
					SetColumnValue(Columns.ValorHorasActual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorHorasActual, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' DiasHorario is a Double, so fractional day counts are kept exactly as set.
		''' </summary>
		<XmlAttribute("DiasHorario")> _
		Public Property DiasHorario() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DiasHorario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DiasHorario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiasHorarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DiasHorario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DiasHorario)
				If Not value Then
					SetColumnValue(Columns.DiasHorario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DiasHorario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The third DateTime property. Null reads as 1 Jan 1900, and DataEfeitoHorarioHasValue is
		''' the only reliable unset check.
		''' </summary>
		<XmlAttribute("DataEfeitoHorario")> _
		Public Property DataEfeitoHorario() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEfeitoHorario)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataEfeitoHorario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataEfeitoHorarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEfeitoHorario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEfeitoHorario)
				If Not value Then
					SetColumnValue(Columns.DataEfeitoHorario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataEfeitoHorario, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' The last String column. Although its name suggests a difference, it is stored as text,
		''' so any numeric use needs parsing by the caller.
		''' </summary>
		<XmlAttribute("DiferencaHorario")> _
		Public Property DiferencaHorario() As String
			Get
				Return GetColumnValue(Of String)(Columns.DiferencaHorario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DiferencaHorario, value)
			End Set
		End Property

		''' <summary>
		''' Index 28, nullable Double. Reading with no value gives 0.
		''' </summary>
		<XmlAttribute("TotalAlteracaoHorario")> _
		Public Property TotalAlteracaoHorario() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalAlteracaoHorario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalAlteracaoHorario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TotalAlteracaoHorarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalAlteracaoHorario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalAlteracaoHorario)
				If Not value Then
					SetColumnValue(Columns.TotalAlteracaoHorario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalAlteracaoHorario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Used by its exact stored name. Its behaviour is the ordinary nullable Double mapping
		''' with a 0 fallback.
		''' </summary>
		<XmlAttribute("TosybeNiaactivoMes")> _
		Public Property TosybeNiaactivoMes() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TosybeNiaactivoMes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TosybeNiaactivoMes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TosybeNiaactivoMesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TosybeNiaactivoMes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TosybeNiaactivoMes)
				If Not value Then
					SetColumnValue(Columns.TosybeNiaactivoMes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TosybeNiaactivoMes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' IRSDescontado, IRSADescontar and IRSDiferenca are three separate stored values. This
		''' class never computes the difference from the other two.
		''' </summary>
		<XmlAttribute("IRSDescontado")> _
		Public Property IRSDescontado() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.IRSDescontado)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.IRSDescontado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IRSDescontadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.IRSDescontado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.IRSDescontado)
				If Not value Then
					SetColumnValue(Columns.IRSDescontado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IRSDescontado, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null gives 0. A row where only IRSDescontado is filled reads 0 here.
		''' </summary>
		<XmlAttribute("IRSADescontar")> _
		Public Property IRSADescontar() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.IRSADescontar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.IRSADescontar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IRSADescontarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.IRSADescontar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.IRSADescontar)
				If Not value Then
					SetColumnValue(Columns.IRSADescontar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IRSADescontar, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returned exactly as stored. If the caller leaves it null while setting the other two, it
		''' still reads 0.
		''' </summary>
		<XmlAttribute("IRSDiferenca")> _
		Public Property IRSDiferenca() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.IRSDiferenca)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.IRSDiferenca, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IRSDiferencaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.IRSDiferenca) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.IRSDiferenca)
				If Not value Then
					SetColumnValue(Columns.IRSDiferenca, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IRSDiferenca, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 33, the nullable Double value with the 0 fallback.
		''' </summary>
		<XmlAttribute("ValorAltPosicionamentoRemun")> _
		Public Property ValorAltPosicionamentoRemun() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorAltPosicionamentoRemun)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorAltPosicionamentoRemun, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorAltPosicionamentoRemunHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorAltPosicionamentoRemun) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorAltPosicionamentoRemun)
				If Not value Then
					SetColumnValue(Columns.ValorAltPosicionamentoRemun, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorAltPosicionamentoRemun, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Stored as a Double; whether it holds a fraction such as 0.25 or a percentage such as 25
		''' is decided by the code that writes it.
		''' </summary>
		<XmlAttribute("TaxaAplicadaIRSRetroativos")> _
		Public Property TaxaAplicadaIRSRetroativos() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaIRSRetroativos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaAplicadaIRSRetroativos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaAplicadaIRSRetroativosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaIRSRetroativos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaIRSRetroativos)
				If Not value Then
					SetColumnValue(Columns.TaxaAplicadaIRSRetroativos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaAplicadaIRSRetroativos, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The key property reads a plain Integer, not a Nullable, because the key column is
		''' declared non-nullable and has no HasValue companion.
		''' </summary>
		<XmlAttribute("Pk_VencimentosBaseRetroactivo")> _
		Public Property Pk_VencimentosBaseRetroactivo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentosBaseRetroactivo)
			End Get
			Set(ByVal value As Integer)
				' Writing the key by hand is possible, but since the column is auto-increment,
				' normal inserts take the value from the database.
				SetColumnValue(Columns.Pk_VencimentosBaseRetroactivo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column accessors fetch columns by position, not by name. Index 0 is correct
		''' only while FK_VencimentoBase remains the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_VencimentoBaseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				' Index 1 must stay aligned with Mes being the second Add in GetTableSchema.
				' Inserting a column earlier in that list would shift this and every later
				' accessor.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property VencimentoMesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property SinalPositivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ValorFixoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property PrevistoMesesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property PrevistoDiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property PrevistoTotalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property IndiceAnteriorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property ValorIndiceAnteriorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property IndiceActualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property ValorIndiceActualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property DiferencaIndicesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property MesesRColumn() As TableSchema.TableColumn
			Get
				' Index 13 corresponds to MesesR, the fourteenth column added.
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property DataMesesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property ValorMesesRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property DiasRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property DataDiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property ValorDiasRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property HorasAnterioresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property HorarioAnteriorColumn() As TableSchema.TableColumn
			Get
				' Index 20 is HorarioAnterior, the first String column, which sits between two
				' Double columns in the Add order.
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property ValorHorasAnteriorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property HorasActualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property HorarioActualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property ValorHorasActualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property DiasHorarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property DataEfeitoHorarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		Public Shared ReadOnly Property DiferencaHorarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		Public Shared ReadOnly Property TotalAlteracaoHorarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		Public Shared ReadOnly Property TosybeNiaactivoMesColumn() As TableSchema.TableColumn
			Get
				' Index 29 matches the thirtieth Add. The accessor name and column name are
				' identical, as with every accessor here.
				Return Schema.Columns(29)
			End Get
		End Property

		Public Shared ReadOnly Property IRSDescontadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		Public Shared ReadOnly Property IRSADescontarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(31)
			End Get
		End Property

		Public Shared ReadOnly Property IRSDiferencaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(32)
			End Get
		End Property

		Public Shared ReadOnly Property ValorAltPosicionamentoRemunColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(33)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaAplicadaIRSRetroativosColumn() As TableSchema.TableColumn
			Get
				' Index 34 is the last non-key column, TaxaAplicadaIRSRetroativos.
				Return Schema.Columns(34)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_VencimentosBaseRetroactivoColumn() As TableSchema.TableColumn
			Get
				' Index 35 is the final position, which holds the primary key because its column
				' is added last in GetTableSchema.
				Return Schema.Columns(35)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name constants used as keys by every property getter and setter. Each string must
		''' match a ColumnName set in GetTableSchema exactly, or the value lookups by name will not
		''' find the column.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The field is spelled Fk_ but the string is FK_, matching the ColumnName given to the
			''' schema. The property name and the stored column name differ only in case.
			''' </summary>
			Public Shared Fk_VencimentoBase As String = "FK_VencimentoBase"
			Public Shared Mes As String = "Mes"
			Public Shared VencimentoMes As String = "VencimentoMes"
			Public Shared SinalPositivo As String = "SinalPositivo"
			Public Shared ValorFixo As String = "ValorFixo"
			Public Shared PrevistoMeses As String = "PrevistoMeses"
			Public Shared PrevistoDias As String = "PrevistoDias"
			Public Shared PrevistoTotal As String = "PrevistoTotal"
			Public Shared IndiceAnterior As String = "IndiceAnterior"
			Public Shared ValorIndiceAnterior As String = "ValorIndiceAnterior"
			Public Shared IndiceActual As String = "IndiceActual"
			Public Shared ValorIndiceActual As String = "ValorIndiceActual"
			Public Shared DiferencaIndices As String = "DiferencaIndices"
			Public Shared MesesR As String = "MesesR"
			Public Shared DataMeses As String = "DataMeses"
			Public Shared ValorMesesR As String = "ValorMesesR"
			Public Shared DiasR As String = "DiasR"
			Public Shared DataDias As String = "DataDias"
			Public Shared ValorDiasR As String = "ValorDiasR"
			Public Shared HorasAnteriores As String = "HorasAnteriores"
			Public Shared HorarioAnterior As String = "HorarioAnterior"
			Public Shared ValorHorasAnterior As String = "ValorHorasAnterior"
			Public Shared HorasActual As String = "HorasActual"
			Public Shared HorarioActual As String = "HorarioActual"
			Public Shared ValorHorasActual As String = "ValorHorasActual"
			Public Shared DiasHorario As String = "DiasHorario"
			Public Shared DataEfeitoHorario As String = "DataEfeitoHorario"
			Public Shared DiferencaHorario As String = "DiferencaHorario"
			Public Shared TotalAlteracaoHorario As String = "TotalAlteracaoHorario"
			Public Shared TosybeNiaactivoMes As String = "TosybeNiaactivoMes"
			Public Shared IRSDescontado As String = "IRSDescontado"
			Public Shared IRSADescontar As String = "IRSADescontar"
			Public Shared IRSDiferenca As String = "IRSDiferenca"
			Public Shared ValorAltPosicionamentoRemun As String = "ValorAltPosicionamentoRemun"
			Public Shared TaxaAplicadaIRSRetroativos As String = "TaxaAplicadaIRSRetroativos"
			''' <summary>
			''' Same case difference as the FK entry: the field is Pk_ and the value PK_, matching
			''' the key column registered at index 35.
			''' </summary>
			Public Shared Pk_VencimentosBaseRetroactivo As String = "PK_VencimentosBaseRetroactivo"
		End Structure
#End Region
	End Class
End Namespace
