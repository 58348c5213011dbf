Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the Pessoal table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Pessoal
		Inherits ActiveRecord(Of Pessoal)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Every constructor calls SetSQLProps first, because the defaults, the loads and the save
		''' all work from the column list that GetTableSchema builds. This one then applies the base
		''' defaults and flags the record as new, so a save inserts a row rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips InitSetDefaults, so the base defaults are never applied on this path. Database
		''' defaults are forced only when useDatabaseDefaults is True; otherwise the 51 columns
		''' start unset. MarkNew runs last in both cases, so a save inserts.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Called by the parameterless constructor and the two loading constructors but not by the
		''' Boolean one. That makes the Boolean constructor the only way to get a record without the
		''' base defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' keyID is matched against PK_Pessoal, the single primary key column declared in
		''' GetTableSchema. No MarkNew call follows, so whether the record is treated as existing
		''' afterwards is decided by LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is a database column name, so the strings in the Columns structure are the
		''' values to pass. For example, use "NUMPROC" from Columns.Numproc rather than the property
		''' name Numproc.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared so that the Schema property and the constructors can share one entry point. It
		''' only delegates to GetTableSchema, whose IsSchemaInitialized check skips the build after
		''' the first time.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily triggers the build when BaseSchema is still Nothing. This lets CreateQuery and
		''' all 51 typed column accessors be used from shared code before any Pessoal instance has
		''' been created.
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
		''' Declares 51 columns in a fixed order, indexes 0 to 50. The typed column accessors
		''' further down read Schema.Columns by those positions, so inserting, removing or
		''' reordering a Columns.Add block shifts every accessor after it. Appending after Telemovel
		''' leaves the existing indexes unchanged.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("Pessoal", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Column 0. PK_Pessoal is the only column declared auto-increment, non-nullable
				' and primary key; every other column below is nullable and not a key. That is why
				' its property alone is read as a plain Integer with no HasValue companion.
				Dim colvarPk_Pessoal As New TableSchema.TableColumn(schema)
				colvarPk_Pessoal.ColumnName = "PK_Pessoal"
				colvarPk_Pessoal.DataType = DbType.Int32
				colvarPk_Pessoal.MaxLength = 0
				colvarPk_Pessoal.AutoIncrement = True
				colvarPk_Pessoal.IsNullable = False
				colvarPk_Pessoal.IsPrimaryKey = True
				colvarPk_Pessoal.IsForeignKey = False
				colvarPk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarPk_Pessoal)

				' Column 1. The database name is upper case while the property is Docente. The
				' Columns structure maps one to the other, so code going to the database must use
				' the string "DOCENTE".
				Dim colvarDocente As New TableSchema.TableColumn(schema)
				colvarDocente.ColumnName = "DOCENTE"
				colvarDocente.DataType = DbType.String
				colvarDocente.MaxLength = 0
				colvarDocente.AutoIncrement = False
				colvarDocente.IsNullable = True
				colvarDocente.IsPrimaryKey = False
				colvarDocente.IsForeignKey = False
				colvarDocente.IsReadOnly = False
				schema.Columns.Add(colvarDocente)

				' Column 2, nullable Int32. The Numproc property turns a null here into 0, and
				' NumprocHasValue is the only member that tells a null from a stored 0.
				Dim colvarNumproc As New TableSchema.TableColumn(schema)
				colvarNumproc.ColumnName = "NUMPROC"
				colvarNumproc.DataType = DbType.Int32
				colvarNumproc.MaxLength = 0
				colvarNumproc.AutoIncrement = False
				colvarNumproc.IsNullable = True
				colvarNumproc.IsPrimaryKey = False
				colvarNumproc.IsForeignKey = False
				colvarNumproc.IsReadOnly = False
				schema.Columns.Add(colvarNumproc)

				' Column 3, a nullable string exposed as Nome; string columns get no HasValue
				' companion.
				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "NOME"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 0
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				' Columns 4 to 6 (Deleted, ExportarME, Activo) are nullable Booleans with
				' identical settings. Their properties report a null as False.
				Dim colvarDeleted As New TableSchema.TableColumn(schema)
				colvarDeleted.ColumnName = "Deleted"
				colvarDeleted.DataType = DbType.Boolean
				colvarDeleted.MaxLength = 0
				colvarDeleted.AutoIncrement = False
				colvarDeleted.IsNullable = True
				colvarDeleted.IsPrimaryKey = False
				colvarDeleted.IsForeignKey = False
				colvarDeleted.IsReadOnly = False
				schema.Columns.Add(colvarDeleted)

				Dim colvarExportarME As New TableSchema.TableColumn(schema)
				colvarExportarME.ColumnName = "ExportarME"
				colvarExportarME.DataType = DbType.Boolean
				colvarExportarME.MaxLength = 0
				colvarExportarME.AutoIncrement = False
				colvarExportarME.IsNullable = True
				colvarExportarME.IsPrimaryKey = False
				colvarExportarME.IsForeignKey = False
				colvarExportarME.IsReadOnly = False
				schema.Columns.Add(colvarExportarME)

				Dim colvarActivo As New TableSchema.TableColumn(schema)
				colvarActivo.ColumnName = "Activo"
				colvarActivo.DataType = DbType.Boolean
				colvarActivo.MaxLength = 0
				colvarActivo.AutoIncrement = False
				colvarActivo.IsNullable = True
				colvarActivo.IsPrimaryKey = False
				colvarActivo.IsForeignKey = False
				colvarActivo.IsReadOnly = False
				schema.Columns.Add(colvarActivo)

				' Column 7 is a nullable Double, so the Cf property is a Double and a null reads
				' as 0.
				Dim colvarCf As New TableSchema.TableColumn(schema)
				colvarCf.ColumnName = "CF"
				colvarCf.DataType = DbType.Double
				colvarCf.MaxLength = 0
				colvarCf.AutoIncrement = False
				colvarCf.IsNullable = True
				colvarCf.IsPrimaryKey = False
				colvarCf.IsForeignKey = False
				colvarCf.IsReadOnly = False
				schema.Columns.Add(colvarCf)

				' Column 8, nullable Int32, surfaced as Vinculo together with VinculoHasValue for
				' the null case.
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

				' Column 9. IsForeignKey is False here, so this schema declares no relation from
				' this column to any other table.
				Dim colvarId_CodPostal As New TableSchema.TableColumn(schema)
				colvarId_CodPostal.ColumnName = "ID_CodPostal"
				colvarId_CodPostal.DataType = DbType.Int32
				colvarId_CodPostal.MaxLength = 0
				colvarId_CodPostal.AutoIncrement = False
				colvarId_CodPostal.IsNullable = True
				colvarId_CodPostal.IsPrimaryKey = False
				colvarId_CodPostal.IsForeignKey = False
				colvarId_CodPostal.IsReadOnly = False
				schema.Columns.Add(colvarId_CodPostal)

				' Column 10, nullable string; the property returns the stored value as is.
				Dim colvarEmail As New TableSchema.TableColumn(schema)
				colvarEmail.ColumnName = "EMAIL"
				colvarEmail.DataType = DbType.String
				colvarEmail.MaxLength = 0
				colvarEmail.AutoIncrement = False
				colvarEmail.IsNullable = True
				colvarEmail.IsPrimaryKey = False
				colvarEmail.IsForeignKey = False
				colvarEmail.IsReadOnly = False
				schema.Columns.Add(colvarEmail)

				' Column 11 is a nullable Double, so NumeroMinimoHorasTrab can hold fractional
				' values, unlike the Int32 columns.
				Dim colvarNumeroMinimoHorasTrab As New TableSchema.TableColumn(schema)
				colvarNumeroMinimoHorasTrab.ColumnName = "NumeroMinimoHorasTrab"
				colvarNumeroMinimoHorasTrab.DataType = DbType.Double
				colvarNumeroMinimoHorasTrab.MaxLength = 0
				colvarNumeroMinimoHorasTrab.AutoIncrement = False
				colvarNumeroMinimoHorasTrab.IsNullable = True
				colvarNumeroMinimoHorasTrab.IsPrimaryKey = False
				colvarNumeroMinimoHorasTrab.IsForeignKey = False
				colvarNumeroMinimoHorasTrab.IsReadOnly = False
				schema.Columns.Add(colvarNumeroMinimoHorasTrab)

				' Column 12, nullable string.
				Dim colvarCaixaReligiosa As New TableSchema.TableColumn(schema)
				colvarCaixaReligiosa.ColumnName = "CaixaReligiosa"
				colvarCaixaReligiosa.DataType = DbType.String
				colvarCaixaReligiosa.MaxLength = 0
				colvarCaixaReligiosa.AutoIncrement = False
				colvarCaixaReligiosa.IsNullable = True
				colvarCaixaReligiosa.IsPrimaryKey = False
				colvarCaixaReligiosa.IsForeignKey = False
				colvarCaixaReligiosa.IsReadOnly = False
				schema.Columns.Add(colvarCaixaReligiosa)

				' Column 13 is a Double, while TaxaSS at column 14 is an Int32. The property types
				' follow DataType, so TaxaSSFuncinarioDescCGA can carry a fraction and TaxaSS
				' cannot.
				Dim colvarTaxaSSFuncinarioDescCGA As New TableSchema.TableColumn(schema)
				colvarTaxaSSFuncinarioDescCGA.ColumnName = "TaxaSSFuncinarioDescCGA"
				colvarTaxaSSFuncinarioDescCGA.DataType = DbType.Double
				colvarTaxaSSFuncinarioDescCGA.MaxLength = 0
				colvarTaxaSSFuncinarioDescCGA.AutoIncrement = False
				colvarTaxaSSFuncinarioDescCGA.IsNullable = True
				colvarTaxaSSFuncinarioDescCGA.IsPrimaryKey = False
				colvarTaxaSSFuncinarioDescCGA.IsForeignKey = False
				colvarTaxaSSFuncinarioDescCGA.IsReadOnly = False
				schema.Columns.Add(colvarTaxaSSFuncinarioDescCGA)

				Dim colvarTaxaSS As New TableSchema.TableColumn(schema)
				colvarTaxaSS.ColumnName = "TaxaSS"
				colvarTaxaSS.DataType = DbType.Int32
				colvarTaxaSS.MaxLength = 0
				colvarTaxaSS.AutoIncrement = False
				colvarTaxaSS.IsNullable = True
				colvarTaxaSS.IsPrimaryKey = False
				colvarTaxaSS.IsForeignKey = False
				colvarTaxaSS.IsReadOnly = False
				schema.Columns.Add(colvarTaxaSS)

				' Column 15 is stored as a string, not a number, so its property has no numeric
				' null substitution.
				Dim colvarSegurancaSocial As New TableSchema.TableColumn(schema)
				colvarSegurancaSocial.ColumnName = "SegurancaSocial"
				colvarSegurancaSocial.DataType = DbType.String
				colvarSegurancaSocial.MaxLength = 0
				colvarSegurancaSocial.AutoIncrement = False
				colvarSegurancaSocial.IsNullable = True
				colvarSegurancaSocial.IsPrimaryKey = False
				colvarSegurancaSocial.IsForeignKey = False
				colvarSegurancaSocial.IsReadOnly = False
				schema.Columns.Add(colvarSegurancaSocial)

				' Columns 16 to 19 (Nacionalidade, Distrito, Concelho, Freguesia) are nullable
				' Int32 values. None is flagged as a foreign key, so no link to another table is
				' expressed in this schema.
				Dim colvarNacionalidade As New TableSchema.TableColumn(schema)
				colvarNacionalidade.ColumnName = "Nacionalidade"
				colvarNacionalidade.DataType = DbType.Int32
				colvarNacionalidade.MaxLength = 0
				colvarNacionalidade.AutoIncrement = False
				colvarNacionalidade.IsNullable = True
				colvarNacionalidade.IsPrimaryKey = False
				colvarNacionalidade.IsForeignKey = False
				colvarNacionalidade.IsReadOnly = False
				schema.Columns.Add(colvarNacionalidade)

				Dim colvarDistrito As New TableSchema.TableColumn(schema)
				colvarDistrito.ColumnName = "Distrito"
				colvarDistrito.DataType = DbType.Int32
				colvarDistrito.MaxLength = 0
				colvarDistrito.AutoIncrement = False
				colvarDistrito.IsNullable = True
				colvarDistrito.IsPrimaryKey = False
				colvarDistrito.IsForeignKey = False
				colvarDistrito.IsReadOnly = False
				schema.Columns.Add(colvarDistrito)

				Dim colvarConcelho As New TableSchema.TableColumn(schema)
				colvarConcelho.ColumnName = "Concelho"
				colvarConcelho.DataType = DbType.Int32
				colvarConcelho.MaxLength = 0
				colvarConcelho.AutoIncrement = False
				colvarConcelho.IsNullable = True
				colvarConcelho.IsPrimaryKey = False
				colvarConcelho.IsForeignKey = False
				colvarConcelho.IsReadOnly = False
				schema.Columns.Add(colvarConcelho)

				Dim colvarFreguesia As New TableSchema.TableColumn(schema)
				colvarFreguesia.ColumnName = "Freguesia"
				colvarFreguesia.DataType = DbType.Int32
				colvarFreguesia.MaxLength = 0
				colvarFreguesia.AutoIncrement = False
				colvarFreguesia.IsNullable = True
				colvarFreguesia.IsPrimaryKey = False
				colvarFreguesia.IsForeignKey = False
				colvarFreguesia.IsReadOnly = False
				schema.Columns.Add(colvarFreguesia)

				' Column 20 is a string, and HabilitDocencia passes it through unchanged.
				Dim colvarHabilitDocencia As New TableSchema.TableColumn(schema)
				colvarHabilitDocencia.ColumnName = "HabilitDocencia"
				colvarHabilitDocencia.DataType = DbType.String
				colvarHabilitDocencia.MaxLength = 0
				colvarHabilitDocencia.AutoIncrement = False
				colvarHabilitDocencia.IsNullable = True
				colvarHabilitDocencia.IsPrimaryKey = False
				colvarHabilitDocencia.IsForeignKey = False
				colvarHabilitDocencia.IsReadOnly = False
				schema.Columns.Add(colvarHabilitDocencia)

				' Column 21, string; the database name MORADA maps to the property Morada through
				' Columns.Morada.
				Dim colvarMorada As New TableSchema.TableColumn(schema)
				colvarMorada.ColumnName = "MORADA"
				colvarMorada.DataType = DbType.String
				colvarMorada.MaxLength = 0
				colvarMorada.AutoIncrement = False
				colvarMorada.IsNullable = True
				colvarMorada.IsPrimaryKey = False
				colvarMorada.IsForeignKey = False
				colvarMorada.IsReadOnly = False
				schema.Columns.Add(colvarMorada)

				' Column 22, nullable DateTime. Data_Nas returns a fixed DateTime instead of null,
				' and Data_NasHasValue reports whether a real value is stored.
				Dim colvarData_Nas As New TableSchema.TableColumn(schema)
				colvarData_Nas.ColumnName = "DATA_NAS"
				colvarData_Nas.DataType = DbType.DateTime
				colvarData_Nas.MaxLength = 0
				colvarData_Nas.AutoIncrement = False
				colvarData_Nas.IsNullable = True
				colvarData_Nas.IsPrimaryKey = False
				colvarData_Nas.IsForeignKey = False
				colvarData_Nas.IsReadOnly = False
				schema.Columns.Add(colvarData_Nas)

				' Columns 23 and 24 (Sexo, GR) are plain nullable strings.
				Dim colvarSexo As New TableSchema.TableColumn(schema)
				colvarSexo.ColumnName = "Sexo"
				colvarSexo.DataType = DbType.String
				colvarSexo.MaxLength = 0
				colvarSexo.AutoIncrement = False
				colvarSexo.IsNullable = True
				colvarSexo.IsPrimaryKey = False
				colvarSexo.IsForeignKey = False
				colvarSexo.IsReadOnly = False
				schema.Columns.Add(colvarSexo)

				Dim colvarGr As New TableSchema.TableColumn(schema)
				colvarGr.ColumnName = "GR"
				colvarGr.DataType = DbType.String
				colvarGr.MaxLength = 0
				colvarGr.AutoIncrement = False
				colvarGr.IsNullable = True
				colvarGr.IsPrimaryKey = False
				colvarGr.IsForeignKey = False
				colvarGr.IsReadOnly = False
				schema.Columns.Add(colvarGr)

				' Column 25, a nullable DateTime handled like DATA_NAS: same fixed DateTime for
				' null and a HasValue companion.
				Dim colvarDataConcProf As New TableSchema.TableColumn(schema)
				colvarDataConcProf.ColumnName = "DataConcProf"
				colvarDataConcProf.DataType = DbType.DateTime
				colvarDataConcProf.MaxLength = 0
				colvarDataConcProf.AutoIncrement = False
				colvarDataConcProf.IsNullable = True
				colvarDataConcProf.IsPrimaryKey = False
				colvarDataConcProf.IsForeignKey = False
				colvarDataConcProf.IsReadOnly = False
				schema.Columns.Add(colvarDataConcProf)

				' Column 26, string.
				Dim colvarTelef As New TableSchema.TableColumn(schema)
				colvarTelef.ColumnName = "TELEF"
				colvarTelef.DataType = DbType.String
				colvarTelef.MaxLength = 0
				colvarTelef.AutoIncrement = False
				colvarTelef.IsNullable = True
				colvarTelef.IsPrimaryKey = False
				colvarTelef.IsForeignKey = False
				colvarTelef.IsReadOnly = False
				schema.Columns.Add(colvarTelef)

				' Columns 27 and 28 are nullable Int32 values, so their properties accept whole
				' numbers only.
				Dim colvarHorasLectivas As New TableSchema.TableColumn(schema)
				colvarHorasLectivas.ColumnName = "HorasLectivas"
				colvarHorasLectivas.DataType = DbType.Int32
				colvarHorasLectivas.MaxLength = 0
				colvarHorasLectivas.AutoIncrement = False
				colvarHorasLectivas.IsNullable = True
				colvarHorasLectivas.IsPrimaryKey = False
				colvarHorasLectivas.IsForeignKey = False
				colvarHorasLectivas.IsReadOnly = False
				schema.Columns.Add(colvarHorasLectivas)

				Dim colvarHorasNLectivas As New TableSchema.TableColumn(schema)
				colvarHorasNLectivas.ColumnName = "HorasNLectivas"
				colvarHorasNLectivas.DataType = DbType.Int32
				colvarHorasNLectivas.MaxLength = 0
				colvarHorasNLectivas.AutoIncrement = False
				colvarHorasNLectivas.IsNullable = True
				colvarHorasNLectivas.IsPrimaryKey = False
				colvarHorasNLectivas.IsForeignKey = False
				colvarHorasNLectivas.IsReadOnly = False
				schema.Columns.Add(colvarHorasNLectivas)

				' Column 29 is a string, not a number, so ESCALAO values are kept exactly as text.
				Dim colvarEscalao As New TableSchema.TableColumn(schema)
				colvarEscalao.ColumnName = "ESCALAO"
				colvarEscalao.DataType = DbType.String
				colvarEscalao.MaxLength = 0
				colvarEscalao.AutoIncrement = False
				colvarEscalao.IsNullable = True
				colvarEscalao.IsPrimaryKey = False
				colvarEscalao.IsForeignKey = False
				colvarEscalao.IsReadOnly = False
				schema.Columns.Add(colvarEscalao)

				' Column 30 is a DateTime, while TermoVinculo at column 31 is a string. The two
				' properties therefore differ in type and null handling: only InicioVinculo has a
				' HasValue companion.
				Dim colvarInicioVinculo As New TableSchema.TableColumn(schema)
				colvarInicioVinculo.ColumnName = "InicioVinculo"
				colvarInicioVinculo.DataType = DbType.DateTime
				colvarInicioVinculo.MaxLength = 0
				colvarInicioVinculo.AutoIncrement = False
				colvarInicioVinculo.IsNullable = True
				colvarInicioVinculo.IsPrimaryKey = False
				colvarInicioVinculo.IsForeignKey = False
				colvarInicioVinculo.IsReadOnly = False
				schema.Columns.Add(colvarInicioVinculo)

				Dim colvarTermoVinculo As New TableSchema.TableColumn(schema)
				colvarTermoVinculo.ColumnName = "TermoVinculo"
				colvarTermoVinculo.DataType = DbType.String
				colvarTermoVinculo.MaxLength = 0
				colvarTermoVinculo.AutoIncrement = False
				colvarTermoVinculo.IsNullable = True
				colvarTermoVinculo.IsPrimaryKey = False
				colvarTermoVinculo.IsForeignKey = False
				colvarTermoVinculo.IsReadOnly = False
				schema.Columns.Add(colvarTermoVinculo)

				' Columns 32 and 33 are strings with no null substitution.
				Dim colvarTipoIdentificacao As New TableSchema.TableColumn(schema)
				colvarTipoIdentificacao.ColumnName = "TipoIdentificacao"
				colvarTipoIdentificacao.DataType = DbType.String
				colvarTipoIdentificacao.MaxLength = 0
				colvarTipoIdentificacao.AutoIncrement = False
				colvarTipoIdentificacao.IsNullable = True
				colvarTipoIdentificacao.IsPrimaryKey = False
				colvarTipoIdentificacao.IsForeignKey = False
				colvarTipoIdentificacao.IsReadOnly = False
				schema.Columns.Add(colvarTipoIdentificacao)

				Dim colvarDescrIdentificacao As New TableSchema.TableColumn(schema)
				colvarDescrIdentificacao.ColumnName = "DescrIdentificacao"
				colvarDescrIdentificacao.DataType = DbType.String
				colvarDescrIdentificacao.MaxLength = 0
				colvarDescrIdentificacao.AutoIncrement = False
				colvarDescrIdentificacao.IsNullable = True
				colvarDescrIdentificacao.IsPrimaryKey = False
				colvarDescrIdentificacao.IsForeignKey = False
				colvarDescrIdentificacao.IsReadOnly = False
				schema.Columns.Add(colvarDescrIdentificacao)

				' Column 34 is declared Double, so Numero_Cga is exposed as a Double even though
				' its value is read like a number elsewhere in this class.
				Dim colvarNumero_Cga As New TableSchema.TableColumn(schema)
				colvarNumero_Cga.ColumnName = "Numero_Cga"
				colvarNumero_Cga.DataType = DbType.Double
				colvarNumero_Cga.MaxLength = 0
				colvarNumero_Cga.AutoIncrement = False
				colvarNumero_Cga.IsNullable = True
				colvarNumero_Cga.IsPrimaryKey = False
				colvarNumero_Cga.IsForeignKey = False
				colvarNumero_Cga.IsReadOnly = False
				schema.Columns.Add(colvarNumero_Cga)

				' Column 35, nullable Int32, surfaced as TipoAcumulacao with 0 for null.
				Dim colvarTipoAcumulacao As New TableSchema.TableColumn(schema)
				colvarTipoAcumulacao.ColumnName = "TipoAcumulacao"
				colvarTipoAcumulacao.DataType = DbType.Int32
				colvarTipoAcumulacao.MaxLength = 0
				colvarTipoAcumulacao.AutoIncrement = False
				colvarTipoAcumulacao.IsNullable = True
				colvarTipoAcumulacao.IsPrimaryKey = False
				colvarTipoAcumulacao.IsForeignKey = False
				colvarTipoAcumulacao.IsReadOnly = False
				schema.Columns.Add(colvarTipoAcumulacao)

				' Columns 36 and 37 are nullable Booleans whose properties read a null as False.
				Dim colvarExportarMEVencimento As New TableSchema.TableColumn(schema)
				colvarExportarMEVencimento.ColumnName = "ExportarMEVencimento"
				colvarExportarMEVencimento.DataType = DbType.Boolean
				colvarExportarMEVencimento.MaxLength = 0
				colvarExportarMEVencimento.AutoIncrement = False
				colvarExportarMEVencimento.IsNullable = True
				colvarExportarMEVencimento.IsPrimaryKey = False
				colvarExportarMEVencimento.IsForeignKey = False
				colvarExportarMEVencimento.IsReadOnly = False
				schema.Columns.Add(colvarExportarMEVencimento)

				Dim colvarSubstituicaoTemporaria As New TableSchema.TableColumn(schema)
				colvarSubstituicaoTemporaria.ColumnName = "SubstituicaoTemporaria"
				colvarSubstituicaoTemporaria.DataType = DbType.Boolean
				colvarSubstituicaoTemporaria.MaxLength = 0
				colvarSubstituicaoTemporaria.AutoIncrement = False
				colvarSubstituicaoTemporaria.IsNullable = True
				colvarSubstituicaoTemporaria.IsPrimaryKey = False
				colvarSubstituicaoTemporaria.IsForeignKey = False
				colvarSubstituicaoTemporaria.IsReadOnly = False
				schema.Columns.Add(colvarSubstituicaoTemporaria)

				' Column 38 is an Int32, and column 39, DescricaoSituacao, is a separate string.
				' The schema declares no link between the two.
				Dim colvarSituacao As New TableSchema.TableColumn(schema)
				colvarSituacao.ColumnName = "Situacao"
				colvarSituacao.DataType = DbType.Int32
				colvarSituacao.MaxLength = 0
				colvarSituacao.AutoIncrement = False
				colvarSituacao.IsNullable = True
				colvarSituacao.IsPrimaryKey = False
				colvarSituacao.IsForeignKey = False
				colvarSituacao.IsReadOnly = False
				schema.Columns.Add(colvarSituacao)

				Dim colvarDescricaoSituacao As New TableSchema.TableColumn(schema)
				colvarDescricaoSituacao.ColumnName = "DescricaoSituacao"
				colvarDescricaoSituacao.DataType = DbType.String
				colvarDescricaoSituacao.MaxLength = 0
				colvarDescricaoSituacao.AutoIncrement = False
				colvarDescricaoSituacao.IsNullable = True
				colvarDescricaoSituacao.IsPrimaryKey = False
				colvarDescricaoSituacao.IsForeignKey = False
				colvarDescricaoSituacao.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoSituacao)

				' Column 40, nullable Boolean.
				Dim colvarAfectoCantina As New TableSchema.TableColumn(schema)
				colvarAfectoCantina.ColumnName = "AfectoCantina"
				colvarAfectoCantina.DataType = DbType.Boolean
				colvarAfectoCantina.MaxLength = 0
				colvarAfectoCantina.AutoIncrement = False
				colvarAfectoCantina.IsNullable = True
				colvarAfectoCantina.IsPrimaryKey = False
				colvarAfectoCantina.IsForeignKey = False
				colvarAfectoCantina.IsReadOnly = False
				schema.Columns.Add(colvarAfectoCantina)

				' Columns 41 and 42 are strings with identical settings.
				Dim colvarCodMEGrupoDocenciaDanca As New TableSchema.TableColumn(schema)
				colvarCodMEGrupoDocenciaDanca.ColumnName = "CodMEGrupoDocenciaDanca"
				colvarCodMEGrupoDocenciaDanca.DataType = DbType.String
				colvarCodMEGrupoDocenciaDanca.MaxLength = 0
				colvarCodMEGrupoDocenciaDanca.AutoIncrement = False
				colvarCodMEGrupoDocenciaDanca.IsNullable = True
				colvarCodMEGrupoDocenciaDanca.IsPrimaryKey = False
				colvarCodMEGrupoDocenciaDanca.IsForeignKey = False
				colvarCodMEGrupoDocenciaDanca.IsReadOnly = False
				schema.Columns.Add(colvarCodMEGrupoDocenciaDanca)

				Dim colvarCodMEGrupoDocenciaMusica As New TableSchema.TableColumn(schema)
				colvarCodMEGrupoDocenciaMusica.ColumnName = "CodMEGrupoDocenciaMusica"
				colvarCodMEGrupoDocenciaMusica.DataType = DbType.String
				colvarCodMEGrupoDocenciaMusica.MaxLength = 0
				colvarCodMEGrupoDocenciaMusica.AutoIncrement = False
				colvarCodMEGrupoDocenciaMusica.IsNullable = True
				colvarCodMEGrupoDocenciaMusica.IsPrimaryKey = False
				colvarCodMEGrupoDocenciaMusica.IsForeignKey = False
				colvarCodMEGrupoDocenciaMusica.IsReadOnly = False
				schema.Columns.Add(colvarCodMEGrupoDocenciaMusica)

				' Columns 43 to 47 (CLPre, CL1Ciclo, CL2Ciclo, CL3Ciclo, CLSec) are five nullable
				' Int32 values with identical settings. Each has its own value property and
				' HasValue pair.
				Dim colvarCLPre As New TableSchema.TableColumn(schema)
				colvarCLPre.ColumnName = "CLPre"
				colvarCLPre.DataType = DbType.Int32
				colvarCLPre.MaxLength = 0
				colvarCLPre.AutoIncrement = False
				colvarCLPre.IsNullable = True
				colvarCLPre.IsPrimaryKey = False
				colvarCLPre.IsForeignKey = False
				colvarCLPre.IsReadOnly = False
				schema.Columns.Add(colvarCLPre)

				Dim colvarCL1Ciclo As New TableSchema.TableColumn(schema)
				colvarCL1Ciclo.ColumnName = "CL1Ciclo"
				colvarCL1Ciclo.DataType = DbType.Int32
				colvarCL1Ciclo.MaxLength = 0
				colvarCL1Ciclo.AutoIncrement = False
				colvarCL1Ciclo.IsNullable = True
				colvarCL1Ciclo.IsPrimaryKey = False
				colvarCL1Ciclo.IsForeignKey = False
				colvarCL1Ciclo.IsReadOnly = False
				schema.Columns.Add(colvarCL1Ciclo)

				Dim colvarCL2Ciclo As New TableSchema.TableColumn(schema)
				colvarCL2Ciclo.ColumnName = "CL2Ciclo"
				colvarCL2Ciclo.DataType = DbType.Int32
				colvarCL2Ciclo.MaxLength = 0
				colvarCL2Ciclo.AutoIncrement = False
				colvarCL2Ciclo.IsNullable = True
				colvarCL2Ciclo.IsPrimaryKey = False
				colvarCL2Ciclo.IsForeignKey = False
				colvarCL2Ciclo.IsReadOnly = False
				schema.Columns.Add(colvarCL2Ciclo)

				Dim colvarCL3Ciclo As New TableSchema.TableColumn(schema)
				colvarCL3Ciclo.ColumnName = "CL3Ciclo"
				colvarCL3Ciclo.DataType = DbType.Int32
				colvarCL3Ciclo.MaxLength = 0
				colvarCL3Ciclo.AutoIncrement = False
				colvarCL3Ciclo.IsNullable = True
				colvarCL3Ciclo.IsPrimaryKey = False
				colvarCL3Ciclo.IsForeignKey = False
				colvarCL3Ciclo.IsReadOnly = False
				schema.Columns.Add(colvarCL3Ciclo)

				Dim colvarCLSec As New TableSchema.TableColumn(schema)
				colvarCLSec.ColumnName = "CLSec"
				colvarCLSec.DataType = DbType.Int32
				colvarCLSec.MaxLength = 0
				colvarCLSec.AutoIncrement = False
				colvarCLSec.IsNullable = True
				colvarCLSec.IsPrimaryKey = False
				colvarCLSec.IsForeignKey = False
				colvarCLSec.IsReadOnly = False
				schema.Columns.Add(colvarCLSec)

				' Column 48, string.
				Dim colvarCentroCustos As New TableSchema.TableColumn(schema)
				colvarCentroCustos.ColumnName = "CentroCustos"
				colvarCentroCustos.DataType = DbType.String
				colvarCentroCustos.MaxLength = 0
				colvarCentroCustos.AutoIncrement = False
				colvarCentroCustos.IsNullable = True
				colvarCentroCustos.IsPrimaryKey = False
				colvarCentroCustos.IsForeignKey = False
				colvarCentroCustos.IsReadOnly = False
				schema.Columns.Add(colvarCentroCustos)

				' Column 49, nullable Boolean; InscritoCGA15Dez reads a null as False.
				Dim colvarInscritoCGA15Dez As New TableSchema.TableColumn(schema)
				colvarInscritoCGA15Dez.ColumnName = "InscritoCGA15Dez"
				colvarInscritoCGA15Dez.DataType = DbType.Boolean
				colvarInscritoCGA15Dez.MaxLength = 0
				colvarInscritoCGA15Dez.AutoIncrement = False
				colvarInscritoCGA15Dez.IsNullable = True
				colvarInscritoCGA15Dez.IsPrimaryKey = False
				colvarInscritoCGA15Dez.IsForeignKey = False
				colvarInscritoCGA15Dez.IsReadOnly = False
				schema.Columns.Add(colvarInscritoCGA15Dez)

				' Column 50 and the last one added. A new column appended after this block gets
				' index 51 and leaves every existing typed accessor pointing at the same column.
				Dim colvarTelemovel As New TableSchema.TableColumn(schema)
				colvarTelemovel.ColumnName = "Telemovel"
				colvarTelemovel.DataType = DbType.String
				colvarTelemovel.MaxLength = 0
				colvarTelemovel.AutoIncrement = False
				colvarTelemovel.IsNullable = True
				colvarTelemovel.IsPrimaryKey = False
				colvarTelemovel.IsForeignKey = False
				colvarTelemovel.IsReadOnly = False
				schema.Columns.Add(colvarTelemovel)

				' BaseSchema is assigned only after all 51 columns have been added, so the Schema
				' property never hands out a table whose column list is incomplete.
				BaseSchema = schema
				' Registers the finished schema with the Vencimentos provider under the table
				' name. The name string must match the one given to the TableSchema.Table
				' constructor above.
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("Pessoal", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the Schema property, so calling CreateQuery before any instance exists
		''' still triggers the schema build.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read directly as Integer, with no Nullable wrapper or HasValue property, because
		''' PK_Pessoal is the one column declared non-nullable.
		''' </summary>
		<XmlAttribute("Pk_Pessoal")> _
		Public Property Pk_Pessoal() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Pessoal)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Pessoal, value)
			End Set
		End Property

		''' <summary>
		''' String properties such as this one pass the stored value straight through and have no
		''' HasValue companion; nullness is seen in the string itself.
		''' </summary>
		<XmlAttribute("Docente")> _
		Public Property Docente() As String
			Get
				Return GetColumnValue(Of String)(Columns.Docente)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Docente, value)
			End Set
		End Property

		''' <summary>
		''' Every nullable numeric, Boolean and DateTime property below follows this shape. The
		''' getter reads a Nullable and substitutes a fixed value for null, and the setter always
		''' stores a non-null value. For example, a null NUMPROC reads as 0, and assigning Numproc =
		''' 0 afterwards stores a real 0 in the column.
		''' </summary>
		<XmlAttribute("Numproc")> _
		Public Property Numproc() As Integer
			Get
				' Reading through Nullable(Of Integer) keeps a database null visible at this
				' point, before it is collapsed to 0 below.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numproc)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Numproc, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of the XML form, so serialized output carries only the
		''' Numproc attribute, where a null and a 0 look the same.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumprocHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Numproc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to null whatever it held. Setting True acts only
				' when the column is null, storing 0; a column already holding 12 keeps 12.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numproc)
				If Not value Then
					SetColumnValue(Columns.Numproc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Numproc, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps to NOME; no null handling beyond what GetColumnValue returns.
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
		''' A null Deleted reads as False, the same as a stored False. Only DeletedHasValue can tell
		''' them apart.
		''' </summary>
		<XmlAttribute("Deleted")> _
		Public Property Deleted() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Deleted)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Deleted, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores False. The Deleted getter's result does not change,
		''' but the column becomes non-null and will be written as False.
		''' </summary>
		<XmlIgnore()> _
		Public Property DeletedHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Deleted) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Deleted)
				If Not value Then
					SetColumnValue(Columns.Deleted, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Deleted, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A null ExportarME reads as False, and assigning any Boolean here always stores a
		''' non-null value.
		''' </summary>
		<XmlAttribute("ExportarME")> _
		Public Property ExportarME() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarME)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ExportarME, value)
			End Set
		End Property

		''' <summary>
		''' False clears ExportarME to null; True on a null column stores False and otherwise leaves
		''' the existing value alone.
		''' </summary>
		<XmlIgnore()> _
		Public Property ExportarMEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarME) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarME)
				If Not value Then
					SetColumnValue(Columns.ExportarME, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ExportarME, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A null and a stored False give the same result from this getter; check ActivoHasValue
		''' when the difference matters.
		''' </summary>
		<XmlAttribute("Activo")> _
		Public Property Activo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Activo, value)
			End Set
		End Property

		''' <summary>
		''' Same contract as the other HasValue setters: False clears to null, and True fills a null
		''' with False without touching an existing value.
		''' </summary>
		<XmlIgnore()> _
		Public Property ActivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If Not value Then
					SetColumnValue(Columns.Activo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Double column; a null reads as 0, and assigning 0 stores a real zero.
		''' </summary>
		<XmlAttribute("Cf")> _
		Public Property Cf() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Cf)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Cf, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null Cf stores 0; if Cf already holds 2.5, it stays 2.5.
		''' </summary>
		<XmlIgnore()> _
		Public Property CfHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Cf) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Cf)
				If Not value Then
					SetColumnValue(Columns.Cf, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Cf, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null VINCULO reads as 0, which VinculoHasValue distinguishes from a stored 0.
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

		''' <summary>
		''' False clears to null; True stores 0 only when the column is currently null.
		''' </summary>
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
		''' The property and XML attribute keep the spelling Id_CodPostal, while database access
		''' goes through "ID_CodPostal" from the Columns structure.
		''' </summary>
		<XmlAttribute("Id_CodPostal")> _
		Public Property Id_CodPostal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_CodPostal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_CodPostal, value)
			End Set
		End Property

		''' <summary>
		''' Same pattern as the other HasValue setters: False clears to null, and True stores 0 only
		''' over a null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_CodPostalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_CodPostal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_CodPostal)
				If Not value Then
					SetColumnValue(Columns.Id_CodPostal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_CodPostal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps to the database column EMAIL; a string with no HasValue companion.
		''' </summary>
		<XmlAttribute("Email")> _
		Public Property Email() As String
			Get
				Return GetColumnValue(Of String)(Columns.Email)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Email, value)
			End Set
		End Property

		''' <summary>
		''' Double column, so a null reads as 0 and fractional values survive a round trip.
		''' </summary>
		<XmlAttribute("NumeroMinimoHorasTrab")> _
		Public Property NumeroMinimoHorasTrab() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroMinimoHorasTrab)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.NumeroMinimoHorasTrab, value)
			End Set
		End Property

		''' <summary>
		''' True over a null stores 0 as a Double; False clears to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroMinimoHorasTrabHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.NumeroMinimoHorasTrab) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroMinimoHorasTrab)
				If Not value Then
					SetColumnValue(Columns.NumeroMinimoHorasTrab, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroMinimoHorasTrab, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Plain string mapping for CaixaReligiosa.
		''' </summary>
		<XmlAttribute("CaixaReligiosa")> _
		Public Property CaixaReligiosa() As String
			Get
				Return GetColumnValue(Of String)(Columns.CaixaReligiosa)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CaixaReligiosa, value)
			End Set
		End Property

		''' <summary>
		''' A null reads as 0. The column is a Double, unlike the Int32 TaxaSS below.
		''' </summary>
		<XmlAttribute("TaxaSSFuncinarioDescCGA")> _
		Public Property TaxaSSFuncinarioDescCGA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaSSFuncinarioDescCGA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaSSFuncinarioDescCGA, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaSSFuncinarioDescCGAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaSSFuncinarioDescCGA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaSSFuncinarioDescCGA)
				If Not value Then
					SetColumnValue(Columns.TaxaSSFuncinarioDescCGA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaSSFuncinarioDescCGA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Declared Integer to match the Int32 column, so TaxaSS holds whole numbers only while
		''' TaxaSSFuncinarioDescCGA holds Doubles.
		''' </summary>
		<XmlAttribute("TaxaSS")> _
		Public Property TaxaSS() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TaxaSS)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TaxaSS, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null TaxaSS stores 0; setting False clears it to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property TaxaSSHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TaxaSS) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TaxaSS)
				If Not value Then
					SetColumnValue(Columns.TaxaSS, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaSS, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Stored as a string, so it has no HasValue companion and no 0 substitution.
		''' </summary>
		<XmlAttribute("SegurancaSocial")> _
		Public Property SegurancaSocial() As String
			Get
				Return GetColumnValue(Of String)(Columns.SegurancaSocial)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SegurancaSocial, value)
			End Set
		End Property

		''' <summary>
		''' Nacionalidade, Distrito, Concelho and Freguesia each read a null as 0, so a record with
		''' none of them set reports all four as 0.
		''' </summary>
		<XmlAttribute("Nacionalidade")> _
		Public Property Nacionalidade() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Nacionalidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Nacionalidade, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NacionalidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Nacionalidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Nacionalidade)
				If Not value Then
					SetColumnValue(Columns.Nacionalidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nacionalidade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null handling as Nacionalidade: 0 for null, with DistritoHasValue for the
		''' distinction.
		''' </summary>
		<XmlAttribute("Distrito")> _
		Public Property Distrito() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Distrito)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Distrito, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DistritoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Distrito) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Distrito)
				If Not value Then
					SetColumnValue(Columns.Distrito, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Distrito, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null CONCELHO reads as 0; ConcelhoHasValue tells the two apart.
		''' </summary>
		<XmlAttribute("Concelho")> _
		Public Property Concelho() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Concelho)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Concelho, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ConcelhoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Concelho) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Concelho)
				If Not value Then
					SetColumnValue(Columns.Concelho, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Concelho, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The last of the four Int32 location columns, handled like the other three.
		''' </summary>
		<XmlAttribute("Freguesia")> _
		Public Property Freguesia() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Freguesia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Freguesia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FreguesiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Freguesia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Freguesia)
				If Not value Then
					SetColumnValue(Columns.Freguesia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Freguesia, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String column, passed through unchanged.
		''' </summary>
		<XmlAttribute("HabilitDocencia")> _
		Public Property HabilitDocencia() As String
			Get
				Return GetColumnValue(Of String)(Columns.HabilitDocencia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HabilitDocencia, value)
			End Set
		End Property

		''' <summary>
		''' Maps to the database column MORADA; a string with no null substitution.
		''' </summary>
		<XmlAttribute("Morada")> _
		Public Property Morada() As String
			Get
				Return GetColumnValue(Of String)(Columns.Morada)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Morada, value)
			End Set
		End Property

		''' <summary>
		''' A null DATA_NAS reads as the fixed DateTime constructed below, not DateTime.MinValue.
		''' Code that checks for MinValue to detect a missing date will not see nulls; use
		''' Data_NasHasValue instead.
		''' </summary>
		<XmlAttribute("Data_Nas")> _
		Public Property Data_Nas() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Nas)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data_Nas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Data_NasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Nas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column stores the same fixed DateTime the getter returns
				' for null, so Data_Nas reads the same afterwards, but the column is no longer
				' null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Nas)
				If Not value Then
					SetColumnValue(Columns.Data_Nas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data_Nas, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Sexo and Gr are plain strings.
		''' </summary>
		<XmlAttribute("Sexo")> _
		Public Property Sexo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sexo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sexo, value)
			End Set
		End Property

		<XmlAttribute("Gr")> _
		Public Property Gr() As String
			Get
				Return GetColumnValue(Of String)(Columns.Gr)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Gr, value)
			End Set
		End Property

		''' <summary>
		''' Uses the same fixed DateTime as Data_Nas for a null, so the two can be compared directly
		''' even when both are unset.
		''' </summary>
		<XmlAttribute("DataConcProf")> _
		Public Property DataConcProf() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConcProf)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataConcProf, value)
			End Set
		End Property

		''' <summary>
		''' False clears to null. True fills a null with the getter's fixed DateTime and leaves an
		''' existing date untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataConcProfHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConcProf) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConcProf)
				If Not value Then
					SetColumnValue(Columns.DataConcProf, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataConcProf, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Maps to TELEF; string, no HasValue.
		''' </summary>
		<XmlAttribute("Telef")> _
		Public Property Telef() As String
			Get
				Return GetColumnValue(Of String)(Columns.Telef)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Telef, value)
			End Set
		End Property

		''' <summary>
		''' A null reads as 0, and the setter always stores a non-null Integer.
		''' </summary>
		<XmlAttribute("HorasLectivas")> _
		Public Property HorasLectivas() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasLectivas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.HorasLectivas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property HorasLectivasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.HorasLectivas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasLectivas)
				If Not value Then
					SetColumnValue(Columns.HorasLectivas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasLectivas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same contract as HorasLectivas: 0 for null, with HorasNLectivasHasValue to distinguish.
		''' </summary>
		<XmlAttribute("HorasNLectivas")> _
		Public Property HorasNLectivas() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasNLectivas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.HorasNLectivas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property HorasNLectivasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.HorasNLectivas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasNLectivas)
				If Not value Then
					SetColumnValue(Columns.HorasNLectivas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasNLectivas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps to ESCALAO; the value stays text.
		''' </summary>
		<XmlAttribute("Escalao")> _
		Public Property Escalao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Escalao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Escalao, value)
			End Set
		End Property

		''' <summary>
		''' A null reads as the same fixed DateTime used by Data_Nas and DataConcProf.
		''' </summary>
		<XmlAttribute("InicioVinculo")> _
		Public Property InicioVinculo() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.InicioVinculo)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.InicioVinculo, value)
			End Set
		End Property

		''' <summary>
		''' True over a null stores that fixed DateTime; False clears to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property InicioVinculoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.InicioVinculo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.InicioVinculo)
				If Not value Then
					SetColumnValue(Columns.InicioVinculo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.InicioVinculo, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' TermoVinculo is a string, so, unlike InicioVinculo, it has no HasValue companion and no
		''' DateTime substitution.
		''' </summary>
		<XmlAttribute("TermoVinculo")> _
		Public Property TermoVinculo() As String
			Get
				Return GetColumnValue(Of String)(Columns.TermoVinculo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TermoVinculo, value)
			End Set
		End Property

		''' <summary>
		''' TipoIdentificacao and DescrIdentificacao are plain strings.
		''' </summary>
		<XmlAttribute("TipoIdentificacao")> _
		Public Property TipoIdentificacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoIdentificacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoIdentificacao, value)
			End Set
		End Property

		<XmlAttribute("DescrIdentificacao")> _
		Public Property DescrIdentificacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescrIdentificacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescrIdentificacao, value)
			End Set
		End Property

		''' <summary>
		''' Declared Double to match the column, so a null reads as 0.
		''' </summary>
		<XmlAttribute("Numero_Cga")> _
		Public Property Numero_Cga() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Numero_Cga)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Numero_Cga, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Numero_CgaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Numero_Cga) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Numero_Cga)
				If Not value Then
					SetColumnValue(Columns.Numero_Cga, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Numero_Cga, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null reads as 0.
		''' </summary>
		<XmlAttribute("TipoAcumulacao")> _
		Public Property TipoAcumulacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoAcumulacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TipoAcumulacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TipoAcumulacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TipoAcumulacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoAcumulacao)
				If Not value Then
					SetColumnValue(Columns.TipoAcumulacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoAcumulacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean read as False when null, like ExportarME.
		''' </summary>
		<XmlAttribute("ExportarMEVencimento")> _
		Public Property ExportarMEVencimento() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarMEVencimento)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ExportarMEVencimento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ExportarMEVencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarMEVencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarMEVencimento)
				If Not value Then
					SetColumnValue(Columns.ExportarMEVencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ExportarMEVencimento, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A null reads as False.
		''' </summary>
		<XmlAttribute("SubstituicaoTemporaria")> _
		Public Property SubstituicaoTemporaria() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SubstituicaoTemporaria)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SubstituicaoTemporaria, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SubstituicaoTemporariaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SubstituicaoTemporaria) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SubstituicaoTemporaria)
				If Not value Then
					SetColumnValue(Columns.SubstituicaoTemporaria, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SubstituicaoTemporaria, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A null SITUACAO reads as 0. DescricaoSituacao is a separate string and is not updated by
		''' this setter.
		''' </summary>
		<XmlAttribute("Situacao")> _
		Public Property Situacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Situacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Situacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SituacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Situacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Situacao)
				If Not value Then
					SetColumnValue(Columns.Situacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Situacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Plain string with no link to Situacao in this class.
		''' </summary>
		<XmlAttribute("DescricaoSituacao")> _
		Public Property DescricaoSituacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoSituacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoSituacao, value)
			End Set
		End Property

		''' <summary>
		''' Nullable Boolean read as False when null.
		''' </summary>
		<XmlAttribute("AfectoCantina")> _
		Public Property AfectoCantina() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AfectoCantina)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AfectoCantina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AfectoCantinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AfectoCantina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AfectoCantina)
				If Not value Then
					SetColumnValue(Columns.AfectoCantina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AfectoCantina, False)
				End If
			End Set
		End Property

		''' <summary>
		''' CodMEGrupoDocenciaDanca and CodMEGrupoDocenciaMusica are independent strings with no
		''' null substitution.
		''' </summary>
		<XmlAttribute("CodMEGrupoDocenciaDanca")> _
		Public Property CodMEGrupoDocenciaDanca() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodMEGrupoDocenciaDanca)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodMEGrupoDocenciaDanca, value)
			End Set
		End Property

		<XmlAttribute("CodMEGrupoDocenciaMusica")> _
		Public Property CodMEGrupoDocenciaMusica() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodMEGrupoDocenciaMusica)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodMEGrupoDocenciaMusica, value)
			End Set
		End Property

		''' <summary>
		''' CLPre, CL1Ciclo, CL2Ciclo, CL3Ciclo and CLSec are five separate Int32 properties. Each
		''' reads a null as 0 and has its own HasValue flag, so setting one never affects the
		''' others.
		''' </summary>
		<XmlAttribute("CLPre")> _
		Public Property CLPre() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CLPre)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CLPre, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CLPreHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CLPre) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CLPre)
				If Not value Then
					SetColumnValue(Columns.CLPre, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CLPre, 0)
				End If
			End Set
		End Property

		<XmlAttribute("CL1Ciclo")> _
		Public Property CL1Ciclo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CL1Ciclo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CL1Ciclo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CL1CicloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CL1Ciclo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CL1Ciclo)
				If Not value Then
					SetColumnValue(Columns.CL1Ciclo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CL1Ciclo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("CL2Ciclo")> _
		Public Property CL2Ciclo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CL2Ciclo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CL2Ciclo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CL2CicloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CL2Ciclo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CL2Ciclo)
				If Not value Then
					SetColumnValue(Columns.CL2Ciclo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CL2Ciclo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("CL3Ciclo")> _
		Public Property CL3Ciclo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CL3Ciclo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CL3Ciclo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CL3CicloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CL3Ciclo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CL3Ciclo)
				If Not value Then
					SetColumnValue(Columns.CL3Ciclo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CL3Ciclo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The last of the five Int32 properties, with the same 0-for-null rule.
		''' </summary>
		<XmlAttribute("CLSec")> _
		Public Property CLSec() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CLSec)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CLSec, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CLSecHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CLSec) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CLSec)
				If Not value Then
					SetColumnValue(Columns.CLSec, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CLSec, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String column for CentroCustos.
		''' </summary>
		<XmlAttribute("CentroCustos")> _
		Public Property CentroCustos() As String
			Get
				Return GetColumnValue(Of String)(Columns.CentroCustos)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CentroCustos, value)
			End Set
		End Property

		''' <summary>
		''' Nullable Boolean read as False when null.
		''' </summary>
		<XmlAttribute("InscritoCGA15Dez")> _
		Public Property InscritoCGA15Dez() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.InscritoCGA15Dez)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.InscritoCGA15Dez, value)
			End Set
		End Property

		''' <summary>
		''' False clears to null; True stores False only when the column is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property InscritoCGA15DezHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.InscritoCGA15Dez) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.InscritoCGA15Dez)
				If Not value Then
					SetColumnValue(Columns.InscritoCGA15Dez, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.InscritoCGA15Dez, False)
				End If
			End Set
		End Property

		''' <summary>
		''' The last property. Like the other strings, it has no null substitution and no HasValue
		''' companion.
		''' </summary>
		<XmlAttribute("Telemovel")> _
		Public Property Telemovel() As String
			Get
				Return GetColumnValue(Of String)(Columns.Telemovel)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Telemovel, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor reads Schema.Columns by position and triggers the schema build on
		''' first use. Index 0 is PK_Pessoal only while its Columns.Add block stays first in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DocenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NumprocColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 matches NOME, the fourth column added.
		''' </summary>
		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ExportarMEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ActivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property CfColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property VinculoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Id_CodPostalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroMinimoHorasTrabColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property CaixaReligiosaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaSSFuncinarioDescCGAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaSSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property SegurancaSocialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property NacionalidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property DistritoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property ConcelhoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property FreguesiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property HabilitDocenciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property MoradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		''' <summary>
		''' Index 22 is DATA_NAS. Counting Columns.Add calls from zero in GetTableSchema checks any
		''' of these indexes.
		''' </summary>
		Public Shared ReadOnly Property Data_NasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property SexoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property GrColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property DataConcProfColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property TelefColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		Public Shared ReadOnly Property HorasLectivasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		Public Shared ReadOnly Property HorasNLectivasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		Public Shared ReadOnly Property InicioVinculoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		Public Shared ReadOnly Property TermoVinculoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(31)
			End Get
		End Property

		Public Shared ReadOnly Property TipoIdentificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(32)
			End Get
		End Property

		Public Shared ReadOnly Property DescrIdentificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(33)
			End Get
		End Property

		''' <summary>
		''' Index 34 corresponds to Numero_Cga, the thirty-fifth column added.
		''' </summary>
		Public Shared ReadOnly Property Numero_CgaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(34)
			End Get
		End Property

		Public Shared ReadOnly Property TipoAcumulacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(35)
			End Get
		End Property

		Public Shared ReadOnly Property ExportarMEVencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(36)
			End Get
		End Property

		Public Shared ReadOnly Property SubstituicaoTemporariaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(37)
			End Get
		End Property

		Public Shared ReadOnly Property SituacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(38)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoSituacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(39)
			End Get
		End Property

		Public Shared ReadOnly Property AfectoCantinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(40)
			End Get
		End Property

		Public Shared ReadOnly Property CodMEGrupoDocenciaDancaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(41)
			End Get
		End Property

		Public Shared ReadOnly Property CodMEGrupoDocenciaMusicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(42)
			End Get
		End Property

		Public Shared ReadOnly Property CLPreColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(43)
			End Get
		End Property

		Public Shared ReadOnly Property CL1CicloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(44)
			End Get
		End Property

		Public Shared ReadOnly Property CL2CicloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(45)
			End Get
		End Property

		Public Shared ReadOnly Property CL3CicloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(46)
			End Get
		End Property

		Public Shared ReadOnly Property CLSecColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(47)
			End Get
		End Property

		Public Shared ReadOnly Property CentroCustosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(48)
			End Get
		End Property

		Public Shared ReadOnly Property InscritoCGA15DezColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(49)
			End Get
		End Property

		''' <summary>
		''' Index 50 is the highest valid position, since exactly 51 columns are added.
		''' </summary>
		Public Shared ReadOnly Property TelemovelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(50)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each shared string is the database column name that the properties pass to
		''' GetColumnValue and SetColumnValue, so it must equal a ColumnName in GetTableSchema. x
		''' exists because a VB Structure must declare at least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The strings use the database spelling, which differs from the member name in places:
			''' Pk_Pessoal maps to "PK_Pessoal", and Docente and Nome map to upper-case names.
			''' </summary>
			Public Shared Pk_Pessoal As String = "PK_Pessoal"
			Public Shared Docente As String = "DOCENTE"
			Public Shared Numproc As String = "NUMPROC"
			Public Shared Nome As String = "NOME"
			Public Shared Deleted As String = "Deleted"
			Public Shared ExportarME As String = "ExportarME"
			Public Shared Activo As String = "Activo"
			Public Shared Cf As String = "CF"
			Public Shared Vinculo As String = "Vinculo"
			''' <summary>
			''' Id_CodPostal maps to "ID_CodPostal". The property and XML attribute keep the member
			''' spelling, while every database lookup uses this string.
			''' </summary>
			Public Shared Id_CodPostal As String = "ID_CodPostal"
			Public Shared Email As String = "EMAIL"
			Public Shared NumeroMinimoHorasTrab As String = "NumeroMinimoHorasTrab"
			Public Shared CaixaReligiosa As String = "CaixaReligiosa"
			Public Shared TaxaSSFuncinarioDescCGA As String = "TaxaSSFuncinarioDescCGA"
			Public Shared TaxaSS As String = "TaxaSS"
			Public Shared SegurancaSocial As String = "SegurancaSocial"
			Public Shared Nacionalidade As String = "Nacionalidade"
			Public Shared Distrito As String = "Distrito"
			Public Shared Concelho As String = "Concelho"
			Public Shared Freguesia As String = "Freguesia"
			Public Shared HabilitDocencia As String = "HabilitDocencia"
			Public Shared Morada As String = "MORADA"
			Public Shared Data_Nas As String = "DATA_NAS"
			Public Shared Sexo As String = "Sexo"
			Public Shared Gr As String = "GR"
			Public Shared DataConcProf As String = "DataConcProf"
			Public Shared Telef As String = "TELEF"
			Public Shared HorasLectivas As String = "HorasLectivas"
			Public Shared HorasNLectivas As String = "HorasNLectivas"
			Public Shared Escalao As String = "ESCALAO"
			Public Shared InicioVinculo As String = "InicioVinculo"
			Public Shared TermoVinculo As String = "TermoVinculo"
			Public Shared TipoIdentificacao As String = "TipoIdentificacao"
			Public Shared DescrIdentificacao As String = "DescrIdentificacao"
			Public Shared Numero_Cga As String = "Numero_Cga"
			Public Shared TipoAcumulacao As String = "TipoAcumulacao"
			Public Shared ExportarMEVencimento As String = "ExportarMEVencimento"
			Public Shared SubstituicaoTemporaria As String = "SubstituicaoTemporaria"
			Public Shared Situacao As String = "Situacao"
			Public Shared DescricaoSituacao As String = "DescricaoSituacao"
			Public Shared AfectoCantina As String = "AfectoCantina"
			Public Shared CodMEGrupoDocenciaDanca As String = "CodMEGrupoDocenciaDanca"
			Public Shared CodMEGrupoDocenciaMusica As String = "CodMEGrupoDocenciaMusica"
			Public Shared CLPre As String = "CLPre"
			Public Shared CL1Ciclo As String = "CL1Ciclo"
			Public Shared CL2Ciclo As String = "CL2Ciclo"
			Public Shared CL3Ciclo As String = "CL3Ciclo"
			Public Shared CLSec As String = "CLSec"
			Public Shared CentroCustos As String = "CentroCustos"
			Public Shared InscritoCGA15Dez As String = "InscritoCGA15Dez"
			''' <summary>
			''' Telemovel is the 51st name. Adding a column takes a name here, a Columns.Add block
			''' and a typed accessor whose index matches the block's position.
			''' </summary>
			Public Shared Telemovel As String = "Telemovel"
		End Structure
#End Region
	End Class
End Namespace
