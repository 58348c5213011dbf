Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalTempoServico table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalTempoServico
		Inherits ActiveRecord(Of PessoalTempoServico)

#Region ".ctors and Default Settings"
		''' <summary>
		''' SetSQLProps precedes SetDefaults because defaults are applied to declared columns, and
		''' MarkNew comes last to flag the record as new. XmlSerializer builds objects with this
		''' constructor, so every deserialized PessoalTempoServico starts out marked new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor bypasses InitSetDefaults entirely. True applies ForceDefaults; False
		''' applies no defaults to any of the 38 columns before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Only the parameterless, key and column-value constructors reach SetDefaults through this
		''' method.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' keyID is matched against PK_PessoalTempoServico, the seventh declared column (index 6).
		''' No MarkNew call follows.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' For columnName, use the Columns structure: for example Columns.Fk_Pessoal yields
		''' "FK_Pessoal", the ColumnName declared in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' A Shared wrapper. The schema it builds is cached per type in BaseSchema and reused by
		''' every instance.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' While BaseSchema is Nothing the getter builds the schema; afterwards it returns the
		''' cached table. The typed column properties and CreateQuery depend on it never returning
		''' Nothing.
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
		''' Builds 38 columns, indices 0 to 37, in Add order, and that order is what the typed
		''' column properties index. Appending at the end is the only insertion that leaves existing
		''' indices valid. The IsSchemaInitialized guard makes the provider registration happen
		''' once.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name here and in the AddSchema call at the end must agree, or the
				' schema would be registered with a different provider than the one it was built
				' for.
				Dim schema As New TableSchema.Table("PessoalTempoServico", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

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

				' AnoDescricao is a string and Ano an Int32. The schema keeps them as separate
				' columns with no link between them.
				Dim colvarAnoDescricao As New TableSchema.TableColumn(schema)
				colvarAnoDescricao.ColumnName = "AnoDescricao"
				colvarAnoDescricao.DataType = DbType.String
				colvarAnoDescricao.MaxLength = 0
				colvarAnoDescricao.AutoIncrement = False
				colvarAnoDescricao.IsNullable = True
				colvarAnoDescricao.IsPrimaryKey = False
				colvarAnoDescricao.IsForeignKey = False
				colvarAnoDescricao.IsReadOnly = False
				schema.Columns.Add(colvarAnoDescricao)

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

				Dim colvarEscola As New TableSchema.TableColumn(schema)
				colvarEscola.ColumnName = "Escola"
				colvarEscola.DataType = DbType.String
				colvarEscola.MaxLength = 0
				colvarEscola.AutoIncrement = False
				colvarEscola.IsNullable = True
				colvarEscola.IsPrimaryKey = False
				colvarEscola.IsForeignKey = False
				colvarEscola.IsReadOnly = False
				schema.Columns.Add(colvarEscola)

				Dim colvarDataFim As New TableSchema.TableColumn(schema)
				colvarDataFim.ColumnName = "DataFim"
				' DataFim is declared before DataInicio, giving DataFim index 4 and DataInicio
				' index 5, the reverse of the order in PessoalSubstTemporarium.
				colvarDataFim.DataType = DbType.DateTime
				colvarDataFim.MaxLength = 0
				colvarDataFim.AutoIncrement = False
				colvarDataFim.IsNullable = True
				colvarDataFim.IsPrimaryKey = False
				colvarDataFim.IsForeignKey = False
				colvarDataFim.IsReadOnly = False
				schema.Columns.Add(colvarDataFim)

				Dim colvarDataInicio As New TableSchema.TableColumn(schema)
				colvarDataInicio.ColumnName = "DataInicio"
				colvarDataInicio.DataType = DbType.DateTime
				colvarDataInicio.MaxLength = 0
				colvarDataInicio.AutoIncrement = False
				colvarDataInicio.IsNullable = True
				colvarDataInicio.IsPrimaryKey = False
				colvarDataInicio.IsForeignKey = False
				colvarDataInicio.IsReadOnly = False
				schema.Columns.Add(colvarDataInicio)

				' The key sits in the middle of the list at index 6. It is the only column here
				' that is non-nullable and auto-incrementing.
				Dim colvarPk_PessoalTempoServico As New TableSchema.TableColumn(schema)
				colvarPk_PessoalTempoServico.ColumnName = "PK_PessoalTempoServico"
				colvarPk_PessoalTempoServico.DataType = DbType.Int32
				colvarPk_PessoalTempoServico.MaxLength = 0
				colvarPk_PessoalTempoServico.AutoIncrement = True
				colvarPk_PessoalTempoServico.IsNullable = False
				colvarPk_PessoalTempoServico.IsPrimaryKey = True
				colvarPk_PessoalTempoServico.IsForeignKey = False
				colvarPk_PessoalTempoServico.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalTempoServico)

				Dim colvarHorarioFonteFinanc111 As New TableSchema.TableColumn(schema)
				colvarHorarioFonteFinanc111.ColumnName = "HorarioFonteFinanc111"
				' Three Double columns whose names differ only by numeric suffix. Each is
				' independently nullable, and none is derived from the others in this class.
				colvarHorarioFonteFinanc111.DataType = DbType.Double
				colvarHorarioFonteFinanc111.MaxLength = 0
				colvarHorarioFonteFinanc111.AutoIncrement = False
				colvarHorarioFonteFinanc111.IsNullable = True
				colvarHorarioFonteFinanc111.IsPrimaryKey = False
				colvarHorarioFonteFinanc111.IsForeignKey = False
				colvarHorarioFonteFinanc111.IsReadOnly = False
				schema.Columns.Add(colvarHorarioFonteFinanc111)

				Dim colvarHorarioFonteFinanc123 As New TableSchema.TableColumn(schema)
				colvarHorarioFonteFinanc123.ColumnName = "HorarioFonteFinanc123"
				colvarHorarioFonteFinanc123.DataType = DbType.Double
				colvarHorarioFonteFinanc123.MaxLength = 0
				colvarHorarioFonteFinanc123.AutoIncrement = False
				colvarHorarioFonteFinanc123.IsNullable = True
				colvarHorarioFonteFinanc123.IsPrimaryKey = False
				colvarHorarioFonteFinanc123.IsForeignKey = False
				colvarHorarioFonteFinanc123.IsReadOnly = False
				schema.Columns.Add(colvarHorarioFonteFinanc123)

				Dim colvarHorarioFonteFinanc242 As New TableSchema.TableColumn(schema)
				colvarHorarioFonteFinanc242.ColumnName = "HorarioFonteFinanc242"
				colvarHorarioFonteFinanc242.DataType = DbType.Double
				colvarHorarioFonteFinanc242.MaxLength = 0
				colvarHorarioFonteFinanc242.AutoIncrement = False
				colvarHorarioFonteFinanc242.IsNullable = True
				colvarHorarioFonteFinanc242.IsPrimaryKey = False
				colvarHorarioFonteFinanc242.IsForeignKey = False
				colvarHorarioFonteFinanc242.IsReadOnly = False
				schema.Columns.Add(colvarHorarioFonteFinanc242)

				Dim colvarFeriasConcedidas As New TableSchema.TableColumn(schema)
				colvarFeriasConcedidas.ColumnName = "FeriasConcedidas"
				' FeriasConcedidas and FeriasAcumuladas are Int32, while FeriasGozadas and
				' FeriasFaltas are Double, so integer and fractional quantities sit side by side
				' in the same row.
				colvarFeriasConcedidas.DataType = DbType.Int32
				colvarFeriasConcedidas.MaxLength = 0
				colvarFeriasConcedidas.AutoIncrement = False
				colvarFeriasConcedidas.IsNullable = True
				colvarFeriasConcedidas.IsPrimaryKey = False
				colvarFeriasConcedidas.IsForeignKey = False
				colvarFeriasConcedidas.IsReadOnly = False
				schema.Columns.Add(colvarFeriasConcedidas)

				Dim colvarFk_Vinculo As New TableSchema.TableColumn(schema)
				colvarFk_Vinculo.ColumnName = "FK_Vinculo"
				colvarFk_Vinculo.DataType = DbType.Int32
				colvarFk_Vinculo.MaxLength = 0
				colvarFk_Vinculo.AutoIncrement = False
				colvarFk_Vinculo.IsNullable = True
				colvarFk_Vinculo.IsPrimaryKey = False
				' FK_Vinculo, like FK_Pessoal, FK_Grupo, FK_Avaliacao and
				' FK_CategoriaProfissionalRB, is flagged IsForeignKey False, so the schema
				' describes no relation for any of them.
				colvarFk_Vinculo.IsForeignKey = False
				colvarFk_Vinculo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Vinculo)

				Dim colvarAntiguidade As New TableSchema.TableColumn(schema)
				colvarAntiguidade.ColumnName = "Antiguidade"
				colvarAntiguidade.DataType = DbType.Double
				colvarAntiguidade.MaxLength = 0
				colvarAntiguidade.AutoIncrement = False
				colvarAntiguidade.IsNullable = True
				colvarAntiguidade.IsPrimaryKey = False
				colvarAntiguidade.IsForeignKey = False
				colvarAntiguidade.IsReadOnly = False
				schema.Columns.Add(colvarAntiguidade)

				Dim colvarFeriasAcumuladas As New TableSchema.TableColumn(schema)
				colvarFeriasAcumuladas.ColumnName = "FeriasAcumuladas"
				colvarFeriasAcumuladas.DataType = DbType.Int32
				colvarFeriasAcumuladas.MaxLength = 0
				colvarFeriasAcumuladas.AutoIncrement = False
				colvarFeriasAcumuladas.IsNullable = True
				colvarFeriasAcumuladas.IsPrimaryKey = False
				colvarFeriasAcumuladas.IsForeignKey = False
				colvarFeriasAcumuladas.IsReadOnly = False
				schema.Columns.Add(colvarFeriasAcumuladas)

				Dim colvarFeriasGozadas As New TableSchema.TableColumn(schema)
				colvarFeriasGozadas.ColumnName = "FeriasGozadas"
				colvarFeriasGozadas.DataType = DbType.Double
				colvarFeriasGozadas.MaxLength = 0
				colvarFeriasGozadas.AutoIncrement = False
				colvarFeriasGozadas.IsNullable = True
				colvarFeriasGozadas.IsPrimaryKey = False
				colvarFeriasGozadas.IsForeignKey = False
				colvarFeriasGozadas.IsReadOnly = False
				schema.Columns.Add(colvarFeriasGozadas)

				Dim colvarFeriasFaltas As New TableSchema.TableColumn(schema)
				colvarFeriasFaltas.ColumnName = "FeriasFaltas"
				colvarFeriasFaltas.DataType = DbType.Double
				colvarFeriasFaltas.MaxLength = 0
				colvarFeriasFaltas.AutoIncrement = False
				colvarFeriasFaltas.IsNullable = True
				colvarFeriasFaltas.IsPrimaryKey = False
				colvarFeriasFaltas.IsForeignKey = False
				colvarFeriasFaltas.IsReadOnly = False
				schema.Columns.Add(colvarFeriasFaltas)

				Dim colvarCodigoEscolaME As New TableSchema.TableColumn(schema)
				colvarCodigoEscolaME.ColumnName = "CodigoEscolaME"
				' CodigoEscolaME is a string column separate from Escola. Nothing in this class
				' keeps the two consistent.
				colvarCodigoEscolaME.DataType = DbType.String
				colvarCodigoEscolaME.MaxLength = 0
				colvarCodigoEscolaME.AutoIncrement = False
				colvarCodigoEscolaME.IsNullable = True
				colvarCodigoEscolaME.IsPrimaryKey = False
				colvarCodigoEscolaME.IsForeignKey = False
				colvarCodigoEscolaME.IsReadOnly = False
				schema.Columns.Add(colvarCodigoEscolaME)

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

				Dim colvarFk_Grupo As New TableSchema.TableColumn(schema)
				colvarFk_Grupo.ColumnName = "FK_Grupo"
				colvarFk_Grupo.DataType = DbType.Int32
				colvarFk_Grupo.MaxLength = 0
				colvarFk_Grupo.AutoIncrement = False
				colvarFk_Grupo.IsNullable = True
				colvarFk_Grupo.IsPrimaryKey = False
				colvarFk_Grupo.IsForeignKey = False
				colvarFk_Grupo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Grupo)

				Dim colvarFk_Avaliacao As New TableSchema.TableColumn(schema)
				colvarFk_Avaliacao.ColumnName = "FK_Avaliacao"
				colvarFk_Avaliacao.DataType = DbType.Int32
				colvarFk_Avaliacao.MaxLength = 0
				colvarFk_Avaliacao.AutoIncrement = False
				colvarFk_Avaliacao.IsNullable = True
				colvarFk_Avaliacao.IsPrimaryKey = False
				colvarFk_Avaliacao.IsForeignKey = False
				colvarFk_Avaliacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_Avaliacao)

				Dim colvarFaltasInjustifDescFerias As New TableSchema.TableColumn(schema)
				colvarFaltasInjustifDescFerias.ColumnName = "FaltasInjustifDescFerias"
				colvarFaltasInjustifDescFerias.DataType = DbType.Double
				colvarFaltasInjustifDescFerias.MaxLength = 0
				colvarFaltasInjustifDescFerias.AutoIncrement = False
				colvarFaltasInjustifDescFerias.IsNullable = True
				colvarFaltasInjustifDescFerias.IsPrimaryKey = False
				colvarFaltasInjustifDescFerias.IsForeignKey = False
				colvarFaltasInjustifDescFerias.IsReadOnly = False
				schema.Columns.Add(colvarFaltasInjustifDescFerias)

				Dim colvarConcursoAntes As New TableSchema.TableColumn(schema)
				colvarConcursoAntes.ColumnName = "ConcursoAntes"
				colvarConcursoAntes.DataType = DbType.Double
				colvarConcursoAntes.MaxLength = 0
				colvarConcursoAntes.AutoIncrement = False
				colvarConcursoAntes.IsNullable = True
				colvarConcursoAntes.IsPrimaryKey = False
				colvarConcursoAntes.IsForeignKey = False
				colvarConcursoAntes.IsReadOnly = False
				schema.Columns.Add(colvarConcursoAntes)

				Dim colvarConcursoDepois As New TableSchema.TableColumn(schema)
				colvarConcursoDepois.ColumnName = "ConcursoDepois"
				colvarConcursoDepois.DataType = DbType.Double
				colvarConcursoDepois.MaxLength = 0
				colvarConcursoDepois.AutoIncrement = False
				colvarConcursoDepois.IsNullable = True
				colvarConcursoDepois.IsPrimaryKey = False
				colvarConcursoDepois.IsForeignKey = False
				colvarConcursoDepois.IsReadOnly = False
				schema.Columns.Add(colvarConcursoDepois)

				Dim colvarProgressao As New TableSchema.TableColumn(schema)
				colvarProgressao.ColumnName = "Progressao"
				colvarProgressao.DataType = DbType.Double
				colvarProgressao.MaxLength = 0
				colvarProgressao.AutoIncrement = False
				colvarProgressao.IsNullable = True
				colvarProgressao.IsPrimaryKey = False
				colvarProgressao.IsForeignKey = False
				colvarProgressao.IsReadOnly = False
				schema.Columns.Add(colvarProgressao)

				Dim colvarAposentacao As New TableSchema.TableColumn(schema)
				colvarAposentacao.ColumnName = "Aposentacao"
				colvarAposentacao.DataType = DbType.Double
				colvarAposentacao.MaxLength = 0
				colvarAposentacao.AutoIncrement = False
				colvarAposentacao.IsNullable = True
				colvarAposentacao.IsPrimaryKey = False
				colvarAposentacao.IsForeignKey = False
				colvarAposentacao.IsReadOnly = False
				schema.Columns.Add(colvarAposentacao)

				Dim colvarFk_CategoriaProfissionalRB As New TableSchema.TableColumn(schema)
				colvarFk_CategoriaProfissionalRB.ColumnName = "FK_CategoriaProfissionalRB"
				colvarFk_CategoriaProfissionalRB.DataType = DbType.Int32
				colvarFk_CategoriaProfissionalRB.MaxLength = 0
				colvarFk_CategoriaProfissionalRB.AutoIncrement = False
				colvarFk_CategoriaProfissionalRB.IsNullable = True
				colvarFk_CategoriaProfissionalRB.IsPrimaryKey = False
				colvarFk_CategoriaProfissionalRB.IsForeignKey = False
				colvarFk_CategoriaProfissionalRB.IsReadOnly = False
				schema.Columns.Add(colvarFk_CategoriaProfissionalRB)

				Dim colvarTempoDecorrido As New TableSchema.TableColumn(schema)
				colvarTempoDecorrido.ColumnName = "TempoDecorrido"
				colvarTempoDecorrido.DataType = DbType.Double
				colvarTempoDecorrido.MaxLength = 0
				colvarTempoDecorrido.AutoIncrement = False
				colvarTempoDecorrido.IsNullable = True
				colvarTempoDecorrido.IsPrimaryKey = False
				colvarTempoDecorrido.IsForeignKey = False
				colvarTempoDecorrido.IsReadOnly = False
				schema.Columns.Add(colvarTempoDecorrido)

				Dim colvarTempoDescontar As New TableSchema.TableColumn(schema)
				colvarTempoDescontar.ColumnName = "TempoDescontar"
				colvarTempoDescontar.DataType = DbType.Double
				colvarTempoDescontar.MaxLength = 0
				colvarTempoDescontar.AutoIncrement = False
				colvarTempoDescontar.IsNullable = True
				colvarTempoDescontar.IsPrimaryKey = False
				colvarTempoDescontar.IsForeignKey = False
				colvarTempoDescontar.IsReadOnly = False
				schema.Columns.Add(colvarTempoDescontar)

				Dim colvarEstaEscola As New TableSchema.TableColumn(schema)
				colvarEstaEscola.ColumnName = "EstaEscola"
				' The first of four nullable Boolean columns, with NovoPostoDeTrabalho,
				' MeiaJornada and DocenteAEC. Each stores true, false or null.
				colvarEstaEscola.DataType = DbType.Boolean
				colvarEstaEscola.MaxLength = 0
				colvarEstaEscola.AutoIncrement = False
				colvarEstaEscola.IsNullable = True
				colvarEstaEscola.IsPrimaryKey = False
				colvarEstaEscola.IsForeignKey = False
				colvarEstaEscola.IsReadOnly = False
				schema.Columns.Add(colvarEstaEscola)

				Dim colvarNovoPostoDeTrabalho As New TableSchema.TableColumn(schema)
				colvarNovoPostoDeTrabalho.ColumnName = "NovoPostoDeTrabalho"
				colvarNovoPostoDeTrabalho.DataType = DbType.Boolean
				colvarNovoPostoDeTrabalho.MaxLength = 0
				colvarNovoPostoDeTrabalho.AutoIncrement = False
				colvarNovoPostoDeTrabalho.IsNullable = True
				colvarNovoPostoDeTrabalho.IsPrimaryKey = False
				colvarNovoPostoDeTrabalho.IsForeignKey = False
				colvarNovoPostoDeTrabalho.IsReadOnly = False
				schema.Columns.Add(colvarNovoPostoDeTrabalho)

				Dim colvarMeiaJornada As New TableSchema.TableColumn(schema)
				colvarMeiaJornada.ColumnName = "MeiaJornada"
				colvarMeiaJornada.DataType = DbType.Boolean
				colvarMeiaJornada.MaxLength = 0
				colvarMeiaJornada.AutoIncrement = False
				colvarMeiaJornada.IsNullable = True
				colvarMeiaJornada.IsPrimaryKey = False
				colvarMeiaJornada.IsForeignKey = False
				colvarMeiaJornada.IsReadOnly = False
				schema.Columns.Add(colvarMeiaJornada)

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

				Dim colvarDataDR As New TableSchema.TableColumn(schema)
				colvarDataDR.ColumnName = "DataDR"
				' DataDR is a third nullable DateTime alongside DataInicio and DataFim. Its
				' property uses the same 1900-01-01 substitute when null.
				colvarDataDR.DataType = DbType.DateTime
				colvarDataDR.MaxLength = 0
				colvarDataDR.AutoIncrement = False
				colvarDataDR.IsNullable = True
				colvarDataDR.IsPrimaryKey = False
				colvarDataDR.IsForeignKey = False
				colvarDataDR.IsReadOnly = False
				schema.Columns.Add(colvarDataDR)

				Dim colvarDocenteAEC As New TableSchema.TableColumn(schema)
				colvarDocenteAEC.ColumnName = "DocenteAEC"
				colvarDocenteAEC.DataType = DbType.Boolean
				colvarDocenteAEC.MaxLength = 0
				colvarDocenteAEC.AutoIncrement = False
				colvarDocenteAEC.IsNullable = True
				colvarDocenteAEC.IsPrimaryKey = False
				colvarDocenteAEC.IsForeignKey = False
				colvarDocenteAEC.IsReadOnly = False
				schema.Columns.Add(colvarDocenteAEC)

				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				' CreatedBy, CreatedOn, ModifiedBy and ModifiedOn are ordinary nullable, writable
				' columns in this schema. Nothing in this class assigns them.
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 0
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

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

				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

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

				' After this assignment the Schema property returns the cached table without
				' rebuilding it.
				BaseSchema = schema
				' The schema is registered under "PessoalTempoServico", which for this table
				' equals the class name as well.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PessoalTempoServico", schema)
			End If
		End Sub

		''' <summary>
		''' The Query is bound to the shared schema, so the column names it accepts are those
		''' declared in GetTableSchema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A null FK_Pessoal reads as 0. Fk_PessoalHasValue is the only way to tell that apart from
		''' a stored 0.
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
		''' Trace with FK_Pessoal = 12: assigning True keeps 12. Assigning False stores null, and a
		''' later True then stores 0, not 12.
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
		''' A string column read with no substitution and no HasValue companion. The setter stores
		''' the value as given, Nothing included.
		''' </summary>
		<XmlAttribute("AnoDescricao")> _
		Public Property AnoDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoDescricao, value)
			End Set
		End Property

		''' <summary>
		''' A null reads as 0, so a stored 0 and a missing value look identical through this
		''' property.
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
		''' True on a null column writes 0; it never overwrites an existing value.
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
		''' Another string with no null substitution. Escola and CodigoEscolaME are independent
		''' columns.
		''' </summary>
		<XmlAttribute("Escola")> _
		Public Property Escola() As String
			Get
				Return GetColumnValue(Of String)(Columns.Escola)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Escola, value)
			End Set
		End Property

		''' <summary>
		''' A null DataFim reads as 1900-01-01. With DataInicio stored as any later date, DataFim -
		''' DataInicio gives a negative TimeSpan unless DataFimHasValue is checked.
		''' </summary>
		<XmlAttribute("DataFim")> _
		Public Property DataFim() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFim)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataFim, value)
			End Set
		End Property

		''' <summary>
		''' Re-enabling from null stores 1900-01-01, so the getter's output stays the same while the
		''' column stops being null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataFimHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFim) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFim)
				If Not value Then
					SetColumnValue(Columns.DataFim, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataFim, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same 1900-01-01 substitute as DataFim. A null DataInicio therefore sorts before every
		''' real date.
		''' </summary>
		<XmlAttribute("DataInicio")> _
		Public Property DataInicio() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataInicio, value)
			End Set
		End Property

		''' <summary>
		''' False stores null. True fills 1900-01-01 only if the column is currently null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataInicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio)
				If Not value Then
					SetColumnValue(Columns.DataInicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataInicio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' The key is read as a plain Integer; the column is declared non-nullable and
		''' auto-incrementing.
		''' </summary>
		<XmlAttribute("Pk_PessoalTempoServico")> _
		Public Property Pk_PessoalTempoServico() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalTempoServico)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalTempoServico, value)
			End Set
		End Property

		''' <summary>
		''' A null reads as 0. Summing the three HorarioFonteFinanc properties with values 10, null
		''' and 5 therefore gives 15, and the null disappears from the total.
		''' </summary>
		<XmlAttribute("HorarioFonteFinanc111")> _
		Public Property HorarioFonteFinanc111() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorarioFonteFinanc111)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.HorarioFonteFinanc111, value)
			End Set
		End Property

		''' <summary>
		''' True on a null column writes 0; False clears any value to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorarioFonteFinanc111HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.HorarioFonteFinanc111) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorarioFonteFinanc111)
				If Not value Then
					SetColumnValue(Columns.HorarioFonteFinanc111, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorarioFonteFinanc111, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 mapping as HorarioFonteFinanc111. The two columns are stored and read
		''' independently.
		''' </summary>
		<XmlAttribute("HorarioFonteFinanc123")> _
		Public Property HorarioFonteFinanc123() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorarioFonteFinanc123)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.HorarioFonteFinanc123, value)
			End Set
		End Property

		''' <summary>
		''' Only a null is replaced when switching on; an existing 7.5 would be kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorarioFonteFinanc123HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.HorarioFonteFinanc123) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorarioFonteFinanc123)
				If Not value Then
					SetColumnValue(Columns.HorarioFonteFinanc123, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorarioFonteFinanc123, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The last of the three HorarioFonteFinanc Doubles. Null reads as 0 here too.
		''' </summary>
		<XmlAttribute("HorarioFonteFinanc242")> _
		Public Property HorarioFonteFinanc242() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorarioFonteFinanc242)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.HorarioFonteFinanc242, value)
			End Set
		End Property

		''' <summary>
		''' Same HasValue contract as the other two HorarioFonteFinanc flags.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorarioFonteFinanc242HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.HorarioFonteFinanc242) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorarioFonteFinanc242)
				If Not value Then
					SetColumnValue(Columns.HorarioFonteFinanc242, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorarioFonteFinanc242, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' An Integer property; with Option Strict Off, assigning a Double converts implicitly with
		''' round-half-to-even, so 2.5 stores 2 and 3.5 stores 4.
		''' </summary>
		<XmlAttribute("FeriasConcedidas")> _
		Public Property FeriasConcedidas() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FeriasConcedidas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FeriasConcedidas, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears to null, after which FeriasConcedidas reads 0 even if it held 22
		''' before.
		''' </summary>
		<XmlIgnore()> _
		Public Property FeriasConcedidasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FeriasConcedidas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FeriasConcedidas)
				If Not value Then
					SetColumnValue(Columns.FeriasConcedidas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FeriasConcedidas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_Vinculo reads as 0; the schema declares no foreign-key relation behind this
		''' value.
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
		''' True on a null column writes 0, which may not match any referenced row; False stores
		''' null.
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
		''' A Double, so fractional values are kept exactly as stored. Null reads as 0.
		''' </summary>
		<XmlAttribute("Antiguidade")> _
		Public Property Antiguidade() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Antiguidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Antiguidade, value)
			End Set
		End Property

		''' <summary>
		''' Same null/0 contract as the other Double flags in this class.
		''' </summary>
		<XmlIgnore()> _
		Public Property AntiguidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Antiguidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Antiguidade)
				If Not value Then
					SetColumnValue(Columns.Antiguidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Antiguidade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' An Integer, like FeriasConcedidas. Mixing it with the Double holiday columns widens the
		''' arithmetic to Double.
		''' </summary>
		<XmlAttribute("FeriasAcumuladas")> _
		Public Property FeriasAcumuladas() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FeriasAcumuladas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FeriasAcumuladas, value)
			End Set
		End Property

		''' <summary>
		''' Re-enabling from null writes 0; an existing count is left untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property FeriasAcumuladasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FeriasAcumuladas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FeriasAcumuladas)
				If Not value Then
					SetColumnValue(Columns.FeriasAcumuladas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FeriasAcumuladas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A Double. Example: FeriasAcumuladas 10 minus FeriasGozadas 2.5 gives 7.5 as a Double,
		''' while a null FeriasGozadas would read as 0 and give 10.
		''' </summary>
		<XmlAttribute("FeriasGozadas")> _
		Public Property FeriasGozadas() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FeriasGozadas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.FeriasGozadas, value)
			End Set
		End Property

		''' <summary>
		''' Switching on from null writes 0.0; False stores null.
		''' </summary>
		<XmlIgnore()> _
		Public Property FeriasGozadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.FeriasGozadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FeriasGozadas)
				If Not value Then
					SetColumnValue(Columns.FeriasGozadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FeriasGozadas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A Double that reads null as 0, so a missing value adds nothing to any sum it enters.
		''' </summary>
		<XmlAttribute("FeriasFaltas")> _
		Public Property FeriasFaltas() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FeriasFaltas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.FeriasFaltas, value)
			End Set
		End Property

		''' <summary>
		''' The same HasValue contract applied to FeriasFaltas.
		''' </summary>
		<XmlIgnore()> _
		Public Property FeriasFaltasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.FeriasFaltas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FeriasFaltas)
				If Not value Then
					SetColumnValue(Columns.FeriasFaltas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FeriasFaltas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A string with no null substitution, stored independently of the Escola column.
		''' </summary>
		<XmlAttribute("CodigoEscolaME")> _
		Public Property CodigoEscolaME() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoEscolaME)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoEscolaME, value)
			End Set
		End Property

		''' <summary>
		''' A Double that reads null as 0. A division by HorarioCompleto on a null row would divide
		''' by 0 and, for Double, yield Infinity or NaN rather than throw.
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

		''' <summary>
		''' HorarioCompletoHasValue is the check that separates a null from a stored 0 before such
		''' arithmetic.
		''' </summary>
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
		''' Null reads as 0; FK_Grupo is declared nullable with no schema-level relation.
		''' </summary>
		<XmlAttribute("Fk_Grupo")> _
		Public Property Fk_Grupo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Grupo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Grupo, value)
			End Set
		End Property

		''' <summary>
		''' True on null writes 0; False stores null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_GrupoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Grupo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Grupo)
				If Not value Then
					SetColumnValue(Columns.Fk_Grupo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Grupo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, indistinguishable from a stored 0 without Fk_AvaliacaoHasValue.
		''' </summary>
		<XmlAttribute("Fk_Avaliacao")> _
		Public Property Fk_Avaliacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Avaliacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Avaliacao, value)
			End Set
		End Property

		''' <summary>
		''' Only a null column is changed when switching on, and it becomes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AvaliacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Avaliacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Avaliacao)
				If Not value Then
					SetColumnValue(Columns.Fk_Avaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Avaliacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A Double that reads null as 0.
		''' </summary>
		<XmlAttribute("FaltasInjustifDescFerias")> _
		Public Property FaltasInjustifDescFerias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FaltasInjustifDescFerias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.FaltasInjustifDescFerias, value)
			End Set
		End Property

		''' <summary>
		''' False clears to null; True writes 0.0 only if the column is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property FaltasInjustifDescFeriasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.FaltasInjustifDescFerias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FaltasInjustifDescFerias)
				If Not value Then
					SetColumnValue(Columns.FaltasInjustifDescFerias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FaltasInjustifDescFerias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' ConcursoAntes and ConcursoDepois are separate nullable Doubles; nothing here relates one
		''' to the other.
		''' </summary>
		<XmlAttribute("ConcursoAntes")> _
		Public Property ConcursoAntes() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ConcursoAntes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ConcursoAntes, value)
			End Set
		End Property

		''' <summary>
		''' Same HasValue contract: clearing stores null, enabling fills 0 only when null.
		''' </summary>
		<XmlIgnore()> _
		Public Property ConcursoAntesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ConcursoAntes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ConcursoAntes)
				If Not value Then
					SetColumnValue(Columns.ConcursoAntes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ConcursoAntes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, as for ConcursoAntes.
		''' </summary>
		<XmlAttribute("ConcursoDepois")> _
		Public Property ConcursoDepois() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ConcursoDepois)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ConcursoDepois, value)
			End Set
		End Property

		''' <summary>
		''' An existing value is kept when True is assigned; only null becomes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property ConcursoDepoisHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ConcursoDepois) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ConcursoDepois)
				If Not value Then
					SetColumnValue(Columns.ConcursoDepois, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ConcursoDepois, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A Double that reads null as 0.
		''' </summary>
		<XmlAttribute("Progressao")> _
		Public Property Progressao() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Progressao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Progressao, value)
			End Set
		End Property

		''' <summary>
		''' False stores null; True on null stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property ProgressaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Progressao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Progressao)
				If Not value Then
					SetColumnValue(Columns.Progressao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Progressao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A Double that reads null as 0; AposentacaoHasValue distinguishes the two cases.
		''' </summary>
		<XmlAttribute("Aposentacao")> _
		Public Property Aposentacao() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Aposentacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Aposentacao, value)
			End Set
		End Property

		''' <summary>
		''' Same HasValue contract as the other Double columns.
		''' </summary>
		<XmlIgnore()> _
		Public Property AposentacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Aposentacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Aposentacao)
				If Not value Then
					SetColumnValue(Columns.Aposentacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Aposentacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. The schema declares FK_CategoriaProfissionalRB nullable and not a
		''' foreign key.
		''' </summary>
		<XmlAttribute("Fk_CategoriaProfissionalRB")> _
		Public Property Fk_CategoriaProfissionalRB() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CategoriaProfissionalRB)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_CategoriaProfissionalRB, value)
			End Set
		End Property

		''' <summary>
		''' Switching on from null writes 0; False stores null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_CategoriaProfissionalRBHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CategoriaProfissionalRB) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CategoriaProfissionalRB)
				If Not value Then
					SetColumnValue(Columns.Fk_CategoriaProfissionalRB, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_CategoriaProfissionalRB, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A Double that reads null as 0.
		''' </summary>
		<XmlAttribute("TempoDecorrido")> _
		Public Property TempoDecorrido() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TempoDecorrido)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TempoDecorrido, value)
			End Set
		End Property

		''' <summary>
		''' The same clear-to-null, fill-0-only-if-null contract.
		''' </summary>
		<XmlIgnore()> _
		Public Property TempoDecorridoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TempoDecorrido) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TempoDecorrido)
				If Not value Then
					SetColumnValue(Columns.TempoDecorrido, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TempoDecorrido, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. So TempoDecorrido 365 minus a null TempoDescontar evaluates to 365, the
		''' same as with a stored 0; only TempoDescontarHasValue shows the difference.
		''' </summary>
		<XmlAttribute("TempoDescontar")> _
		Public Property TempoDescontar() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TempoDescontar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TempoDescontar, value)
			End Set
		End Property

		''' <summary>
		''' True writes 0 only for a null column; False always stores null.
		''' </summary>
		<XmlIgnore()> _
		Public Property TempoDescontarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TempoDescontar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TempoDescontar)
				If Not value Then
					SetColumnValue(Columns.TempoDescontar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TempoDescontar, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False, so False covers both an explicit false and an unset column.
		''' </summary>
		<XmlAttribute("EstaEscola")> _
		Public Property EstaEscola() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EstaEscola)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EstaEscola, value)
			End Set
		End Property

		''' <summary>
		''' Switching on from null stores False, so EstaEscola reads False before and after while
		''' the column stops being null.
		''' </summary>
		<XmlIgnore()> _
		Public Property EstaEscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EstaEscola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EstaEscola)
				If Not value Then
					SetColumnValue(Columns.EstaEscola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EstaEscola, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Three-state column exposed as two states: null and False both read False.
		''' </summary>
		<XmlAttribute("NovoPostoDeTrabalho")> _
		Public Property NovoPostoDeTrabalho() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NovoPostoDeTrabalho)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NovoPostoDeTrabalho, value)
			End Set
		End Property

		''' <summary>
		''' Clearing stores null; re-enabling writes False, never True.
		''' </summary>
		<XmlIgnore()> _
		Public Property NovoPostoDeTrabalhoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NovoPostoDeTrabalho) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NovoPostoDeTrabalho)
				If Not value Then
					SetColumnValue(Columns.NovoPostoDeTrabalho, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NovoPostoDeTrabalho, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False.
		''' </summary>
		<XmlAttribute("MeiaJornada")> _
		Public Property MeiaJornada() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MeiaJornada)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MeiaJornada, value)
			End Set
		End Property

		''' <summary>
		''' The same Boolean HasValue contract: True on null writes False.
		''' </summary>
		<XmlIgnore()> _
		Public Property MeiaJornadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MeiaJornada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MeiaJornada)
				If Not value Then
					SetColumnValue(Columns.MeiaJornada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MeiaJornada, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A free-text string with no null substitution and no HasValue companion.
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
		''' A null DataDR reads as 1900-01-01, the same substitute used for DataInicio and DataFim.
		''' </summary>
		<XmlAttribute("DataDR")> _
		Public Property DataDR() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDR)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataDR, value)
			End Set
		End Property

		''' <summary>
		''' Re-enabling from null stores 1900-01-01; False stores null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataDRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDR)
				If Not value Then
					SetColumnValue(Columns.DataDR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataDR, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False; DocenteAECHasValue tells null apart from an explicit false.
		''' </summary>
		<XmlAttribute("DocenteAEC")> _
		Public Property DocenteAEC() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.DocenteAEC)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.DocenteAEC, value)
			End Set
		End Property

		''' <summary>
		''' True on a null column writes False, so the getter's result does not change.
		''' </summary>
		<XmlIgnore()> _
		Public Property DocenteAECHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.DocenteAEC) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.DocenteAEC)
				If Not value Then
					SetColumnValue(Columns.DocenteAEC, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DocenteAEC, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A string column assigned only through this property. Nothing in this class fills it
		''' automatically.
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

		''' <summary>
		''' A null CreatedOn reads as 1900-01-01 rather than Nothing.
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
		''' Enabling from null stores 1900-01-01; an existing timestamp is kept.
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
		''' A plain string accessor, like CreatedBy, with no automatic assignment in this class.
		''' </summary>
		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		''' <summary>
		''' A null ModifiedOn reads as 1900-01-01, so it compares earlier than any real CreatedOn
		''' unless ModifiedOnHasValue is checked.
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
		''' False stores null; True writes 1900-01-01 only when the column is null.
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
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positions follow the Add order in GetTableSchema, so index 0 is FK_Pessoal, not the key.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataFimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DataInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' The key is at index 6 because it was added seventh.
		''' </summary>
		Public Shared ReadOnly Property Pk_PessoalTempoServicoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Indices 7 to 9 are the three HorarioFonteFinanc columns, in declaration order.
		''' </summary>
		Public Shared ReadOnly Property HorarioFonteFinanc111Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property HorarioFonteFinanc123Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property HorarioFonteFinanc242Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10 is FeriasConcedidas; FK_Vinculo follows at 11, as in the Add sequence.
		''' </summary>
		Public Shared ReadOnly Property FeriasConcedidasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_VinculoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property AntiguidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property FeriasAcumuladasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property FeriasGozadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property FeriasFaltasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		''' <summary>
		''' Index 16 is CodigoEscolaME, declared between FeriasFaltas and HorarioCompleto.
		''' </summary>
		Public Shared ReadOnly Property CodigoEscolaMEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property HorarioCompletoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_GrupoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property FaltasInjustifDescFeriasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property ConcursoAntesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property ConcursoDepoisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property ProgressaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property AposentacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CategoriaProfissionalRBColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property TempoDecorridoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		Public Shared ReadOnly Property TempoDescontarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		''' <summary>
		''' Indices 28 to 30 are the Boolean columns EstaEscola, NovoPostoDeTrabalho and
		''' MeiaJornada.
		''' </summary>
		Public Shared ReadOnly Property EstaEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		Public Shared ReadOnly Property NovoPostoDeTrabalhoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		Public Shared ReadOnly Property MeiaJornadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(31)
			End Get
		End Property

		Public Shared ReadOnly Property DataDRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(32)
			End Get
		End Property

		Public Shared ReadOnly Property DocenteAECColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(33)
			End Get
		End Property

		''' <summary>
		''' Indices 34 to 37 are the four columns added last: CreatedBy, CreatedOn, ModifiedBy,
		''' ModifiedOn.
		''' </summary>
		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(34)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(35)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(36)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				' Index 37 is the last of the 38 columns; a column appended to the schema would be
				' 38.
				Return Schema.Columns(37)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The unused x satisfies VB's rule that a Structure declare an instance member. The 38
		''' Shared strings equal the declared ColumnName values, with upper-case "PK_"/"FK_"
		''' prefixes where the member names use "Pk_"/"Fk_".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared AnoDescricao As String = "AnoDescricao"
			Public Shared Ano As String = "Ano"
			Public Shared Escola As String = "Escola"
			Public Shared DataFim As String = "DataFim"
			Public Shared DataInicio As String = "DataInicio"
			Public Shared Pk_PessoalTempoServico As String = "PK_PessoalTempoServico"
			Public Shared HorarioFonteFinanc111 As String = "HorarioFonteFinanc111"
			Public Shared HorarioFonteFinanc123 As String = "HorarioFonteFinanc123"
			Public Shared HorarioFonteFinanc242 As String = "HorarioFonteFinanc242"
			Public Shared FeriasConcedidas As String = "FeriasConcedidas"
			Public Shared Fk_Vinculo As String = "FK_Vinculo"
			Public Shared Antiguidade As String = "Antiguidade"
			Public Shared FeriasAcumuladas As String = "FeriasAcumuladas"
			Public Shared FeriasGozadas As String = "FeriasGozadas"
			Public Shared FeriasFaltas As String = "FeriasFaltas"
			Public Shared CodigoEscolaME As String = "CodigoEscolaME"
			Public Shared HorarioCompleto As String = "HorarioCompleto"
			Public Shared Fk_Grupo As String = "FK_Grupo"
			Public Shared Fk_Avaliacao As String = "FK_Avaliacao"
			Public Shared FaltasInjustifDescFerias As String = "FaltasInjustifDescFerias"
			Public Shared ConcursoAntes As String = "ConcursoAntes"
			Public Shared ConcursoDepois As String = "ConcursoDepois"
			Public Shared Progressao As String = "Progressao"
			Public Shared Aposentacao As String = "Aposentacao"
			Public Shared Fk_CategoriaProfissionalRB As String = "FK_CategoriaProfissionalRB"
			Public Shared TempoDecorrido As String = "TempoDecorrido"
			Public Shared TempoDescontar As String = "TempoDescontar"
			Public Shared EstaEscola As String = "EstaEscola"
			Public Shared NovoPostoDeTrabalho As String = "NovoPostoDeTrabalho"
			Public Shared MeiaJornada As String = "MeiaJornada"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared DataDR As String = "DataDR"
			Public Shared DocenteAEC As String = "DocenteAEC"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
		End Structure
#End Region
	End Class
End Namespace
