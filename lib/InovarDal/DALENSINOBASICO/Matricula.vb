Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Matricula table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Matricula
		Inherits ActiveRecord(Of Matricula)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Constructor for a brand-new row. SetSQLProps must run first because SetDefaults and
		''' every later GetColumnValue or SetColumnValue call look columns up in the shared schema.
		''' Defaults are then applied, and MarkNew flags the instance as not yet in the database.
		''' </summary>
		Public Sub New()
			' On the first construction in the process this builds and registers the 74-column
			' M_Matricula schema. Every later call returns at once through the IsSchemaInitialized
			' guard in GetTableSchema.
			SetSQLProps()
			InitSetDefaults()
			' Only the two new-row constructors call MarkNew. The loading constructors below never
			' do, so this call is what separates a fresh record from one read from the table.
			MarkNew()
		End Sub

		''' <summary>
		''' Second way to create a new row. InitSetDefaults is skipped entirely. With
		''' useDatabaseDefaults True, ForceDefaults supplies the starting values instead; with False
		''' no defaults are applied at all. Either way the record is still marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			' The schema is still needed here even when no defaults are applied, because MarkNew
			' and any later property access work against the shared column list.
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Private wrapper so that the default constructor and both loading constructors reach the
		''' base SetDefaults through one call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key. The key is matched against PK_Matricula, which is
		''' index 0 and the only column flagged IsPrimaryKey in GetTableSchema. Defaults are applied
		''' first and are then replaced by the values the load supplies. MarkNew is not called.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column instead of the key. columnName is a database column name,
		''' as held in the Columns structure values (for example "FK_Aluno", not the property
		''' spelling Fk_Aluno). columnValue is the value that column must hold.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point used by every constructor and by the Schema property. It only
		''' delegates to GetTableSchema, which holds the once-only guard.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Shared, lazily built table description. The first read on a type that has never been
		''' constructed triggers SetSQLProps, so CreateQuery and all the typed column accessors
		''' below work without any instance.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' BaseSchema stays Nothing until GetTableSchema has finished and assigned it, so
				' this test also covers the case where no constructor has run yet.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Builds the column metadata for M_Matricula once per process. Each column is appended in
		''' a fixed order, and that position is the index every XxxColumn accessor below reads:
		''' Pk_Matricula is 0 and EscalaoAlternativo2 is 73. Inserting, removing or reordering a
		''' block here shifts those indices, so the accessors must be changed with it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' IsSchemaInitialized comes from the base class. Once it is true the whole body is
			' skipped, so the column list is never rebuilt or extended at run time.
			If Not IsSchemaInitialized Then
				' The provider name here must be the same string used for registration at the end
				' of this method. The table is described as M_Matricula in schema dbo.
				Dim schema As New TableSchema.Table("M_Matricula", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Index 0, the identity key. It is the only column that is not nullable and the
				' only one with AutoIncrement and IsPrimaryKey set, so its value comes from the
				' database on insert.
				Dim colvarPk_Matricula As New TableSchema.TableColumn(schema)
				colvarPk_Matricula.ColumnName = "PK_Matricula"
				colvarPk_Matricula.DataType = DbType.Int32
				colvarPk_Matricula.MaxLength = 0
				colvarPk_Matricula.AutoIncrement = True
				colvarPk_Matricula.IsNullable = False
				colvarPk_Matricula.IsPrimaryKey = True
				colvarPk_Matricula.IsForeignKey = False
				colvarPk_Matricula.IsReadOnly = False
				schema.Columns.Add(colvarPk_Matricula)

				' Index 1, first of the nullable Boolean flags. The AbandonouApoio property reads
				' a NULL here as False, and AbandonouApoioHasValue reports whether it is NULL.
				Dim colvarAbandonouApoio As New TableSchema.TableColumn(schema)
				colvarAbandonouApoio.ColumnName = "AbandonouApoio"
				colvarAbandonouApoio.DataType = DbType.Boolean
				colvarAbandonouApoio.MaxLength = 0
				colvarAbandonouApoio.AutoIncrement = False
				colvarAbandonouApoio.IsNullable = True
				colvarAbandonouApoio.IsPrimaryKey = False
				colvarAbandonouApoio.IsForeignKey = False
				colvarAbandonouApoio.IsReadOnly = False
				schema.Columns.Add(colvarAbandonouApoio)

				' Index 2, nullable Boolean. MaxLength is 0 here and on every other column in this
				' table, the String columns included.
				Dim colvarActividadeOrientacao As New TableSchema.TableColumn(schema)
				colvarActividadeOrientacao.ColumnName = "ActividadeOrientacao"
				colvarActividadeOrientacao.DataType = DbType.Boolean
				colvarActividadeOrientacao.MaxLength = 0
				colvarActividadeOrientacao.AutoIncrement = False
				colvarActividadeOrientacao.IsNullable = True
				colvarActividadeOrientacao.IsPrimaryKey = False
				colvarActividadeOrientacao.IsForeignKey = False
				colvarActividadeOrientacao.IsReadOnly = False
				schema.Columns.Add(colvarActividadeOrientacao)

				' Index 3, nullable Boolean. Read back as False when the row holds NULL.
				Dim colvarAdmitidoExameCasosEspeciais As New TableSchema.TableColumn(schema)
				colvarAdmitidoExameCasosEspeciais.ColumnName = "AdmitidoExameCasosEspeciais"
				colvarAdmitidoExameCasosEspeciais.DataType = DbType.Boolean
				colvarAdmitidoExameCasosEspeciais.MaxLength = 0
				colvarAdmitidoExameCasosEspeciais.AutoIncrement = False
				colvarAdmitidoExameCasosEspeciais.IsNullable = True
				colvarAdmitidoExameCasosEspeciais.IsPrimaryKey = False
				colvarAdmitidoExameCasosEspeciais.IsForeignKey = False
				colvarAdmitidoExameCasosEspeciais.IsReadOnly = False
				schema.Columns.Add(colvarAdmitidoExameCasosEspeciais)

				' Index 4, nullable Boolean. The name Aec is used unchanged as the Columns field,
				' the property and the XML attribute.
				Dim colvarAec As New TableSchema.TableColumn(schema)
				colvarAec.ColumnName = "Aec"
				colvarAec.DataType = DbType.Boolean
				colvarAec.MaxLength = 0
				colvarAec.AutoIncrement = False
				colvarAec.IsNullable = True
				colvarAec.IsPrimaryKey = False
				colvarAec.IsForeignKey = False
				colvarAec.IsReadOnly = False
				schema.Columns.Add(colvarAec)

				' Index 5, nullable Boolean. IsReadOnly is False on this and every other column,
				' the identity key included, so all 74 are declared writable.
				Dim colvarAlunoComEnsinoArticulado As New TableSchema.TableColumn(schema)
				colvarAlunoComEnsinoArticulado.ColumnName = "AlunoComEnsinoArticulado"
				colvarAlunoComEnsinoArticulado.DataType = DbType.Boolean
				colvarAlunoComEnsinoArticulado.MaxLength = 0
				colvarAlunoComEnsinoArticulado.AutoIncrement = False
				colvarAlunoComEnsinoArticulado.IsNullable = True
				colvarAlunoComEnsinoArticulado.IsPrimaryKey = False
				colvarAlunoComEnsinoArticulado.IsForeignKey = False
				colvarAlunoComEnsinoArticulado.IsReadOnly = False
				schema.Columns.Add(colvarAlunoComEnsinoArticulado)

				' Index 6, nullable Boolean. IsForeignKey is False here as on every column in the
				' schema.
				Dim colvarAlunoComNEE As New TableSchema.TableColumn(schema)
				colvarAlunoComNEE.ColumnName = "AlunoComNEE"
				colvarAlunoComNEE.DataType = DbType.Boolean
				colvarAlunoComNEE.MaxLength = 0
				colvarAlunoComNEE.AutoIncrement = False
				colvarAlunoComNEE.IsNullable = True
				colvarAlunoComNEE.IsPrimaryKey = False
				colvarAlunoComNEE.IsForeignKey = False
				colvarAlunoComNEE.IsReadOnly = False
				schema.Columns.Add(colvarAlunoComNEE)

				' Index 7, nullable Boolean. The related DataConclusaoPIEF (index 19, DateTime)
				' and NivelPIEF (index 53, Int32) are each nullable on their own, and the schema
				' ties none of the three together.
				Dim colvarAlunoPIEF As New TableSchema.TableColumn(schema)
				colvarAlunoPIEF.ColumnName = "AlunoPIEF"
				colvarAlunoPIEF.DataType = DbType.Boolean
				colvarAlunoPIEF.MaxLength = 0
				colvarAlunoPIEF.AutoIncrement = False
				colvarAlunoPIEF.IsNullable = True
				colvarAlunoPIEF.IsPrimaryKey = False
				colvarAlunoPIEF.IsForeignKey = False
				colvarAlunoPIEF.IsReadOnly = False
				schema.Columns.Add(colvarAlunoPIEF)

				' Indices 8 to 13 are six consecutive nullable Boolean AutorizaSair columns. This
				' is the first, at index 8.
				Dim colvarAutorizaSairAcompanhado As New TableSchema.TableColumn(schema)
				colvarAutorizaSairAcompanhado.ColumnName = "AutorizaSairAcompanhado"
				colvarAutorizaSairAcompanhado.DataType = DbType.Boolean
				colvarAutorizaSairAcompanhado.MaxLength = 0
				colvarAutorizaSairAcompanhado.AutoIncrement = False
				colvarAutorizaSairAcompanhado.IsNullable = True
				colvarAutorizaSairAcompanhado.IsPrimaryKey = False
				colvarAutorizaSairAcompanhado.IsForeignKey = False
				colvarAutorizaSairAcompanhado.IsReadOnly = False
				schema.Columns.Add(colvarAutorizaSairAcompanhado)

				' Index 9, second of the AutorizaSair group, nullable Boolean.
				Dim colvarAutorizaSairAlmoco As New TableSchema.TableColumn(schema)
				colvarAutorizaSairAlmoco.ColumnName = "AutorizaSairAlmoco"
				colvarAutorizaSairAlmoco.DataType = DbType.Boolean
				colvarAutorizaSairAlmoco.MaxLength = 0
				colvarAutorizaSairAlmoco.AutoIncrement = False
				colvarAutorizaSairAlmoco.IsNullable = True
				colvarAutorizaSairAlmoco.IsPrimaryKey = False
				colvarAutorizaSairAlmoco.IsForeignKey = False
				colvarAutorizaSairAlmoco.IsReadOnly = False
				schema.Columns.Add(colvarAutorizaSairAlmoco)

				' Index 10, nullable Boolean, third AutorizaSair column.
				Dim colvarAutorizaSairFuros As New TableSchema.TableColumn(schema)
				colvarAutorizaSairFuros.ColumnName = "AutorizaSairFuros"
				colvarAutorizaSairFuros.DataType = DbType.Boolean
				colvarAutorizaSairFuros.MaxLength = 0
				colvarAutorizaSairFuros.AutoIncrement = False
				colvarAutorizaSairFuros.IsNullable = True
				colvarAutorizaSairFuros.IsPrimaryKey = False
				colvarAutorizaSairFuros.IsForeignKey = False
				colvarAutorizaSairFuros.IsReadOnly = False
				schema.Columns.Add(colvarAutorizaSairFuros)

				' Index 11, nullable Boolean, fourth AutorizaSair column.
				Dim colvarAutorizaSairIntervalos As New TableSchema.TableColumn(schema)
				colvarAutorizaSairIntervalos.ColumnName = "AutorizaSairIntervalos"
				colvarAutorizaSairIntervalos.DataType = DbType.Boolean
				colvarAutorizaSairIntervalos.MaxLength = 0
				colvarAutorizaSairIntervalos.AutoIncrement = False
				colvarAutorizaSairIntervalos.IsNullable = True
				colvarAutorizaSairIntervalos.IsPrimaryKey = False
				colvarAutorizaSairIntervalos.IsForeignKey = False
				colvarAutorizaSairIntervalos.IsReadOnly = False
				schema.Columns.Add(colvarAutorizaSairIntervalos)

				' Index 12, nullable Boolean, fifth AutorizaSair column.
				Dim colvarAutorizaSairLivre As New TableSchema.TableColumn(schema)
				colvarAutorizaSairLivre.ColumnName = "AutorizaSairLivre"
				colvarAutorizaSairLivre.DataType = DbType.Boolean
				colvarAutorizaSairLivre.MaxLength = 0
				colvarAutorizaSairLivre.AutoIncrement = False
				colvarAutorizaSairLivre.IsNullable = True
				colvarAutorizaSairLivre.IsPrimaryKey = False
				colvarAutorizaSairLivre.IsForeignKey = False
				colvarAutorizaSairLivre.IsReadOnly = False
				schema.Columns.Add(colvarAutorizaSairLivre)

				' Index 13, last of the AutorizaSair group. The next column breaks the Boolean run
				' with a String.
				Dim colvarAutorizaSairTempo As New TableSchema.TableColumn(schema)
				colvarAutorizaSairTempo.ColumnName = "AutorizaSairTempo"
				colvarAutorizaSairTempo.DataType = DbType.Boolean
				colvarAutorizaSairTempo.MaxLength = 0
				colvarAutorizaSairTempo.AutoIncrement = False
				colvarAutorizaSairTempo.IsNullable = True
				colvarAutorizaSairTempo.IsPrimaryKey = False
				colvarAutorizaSairTempo.IsForeignKey = False
				colvarAutorizaSairTempo.IsReadOnly = False
				schema.Columns.Add(colvarAutorizaSairTempo)

				' Index 14, the first String column. It is declared as DbType.String rather than a
				' number, so its property exposes text and no numeric fallback is ever
				' substituted.
				Dim colvarCapitacaoAgregadoFamiliar As New TableSchema.TableColumn(schema)
				colvarCapitacaoAgregadoFamiliar.ColumnName = "CapitacaoAgregadoFamiliar"
				colvarCapitacaoAgregadoFamiliar.DataType = DbType.String
				colvarCapitacaoAgregadoFamiliar.MaxLength = 0
				colvarCapitacaoAgregadoFamiliar.AutoIncrement = False
				colvarCapitacaoAgregadoFamiliar.IsNullable = True
				colvarCapitacaoAgregadoFamiliar.IsPrimaryKey = False
				colvarCapitacaoAgregadoFamiliar.IsForeignKey = False
				colvarCapitacaoAgregadoFamiliar.IsReadOnly = False
				schema.Columns.Add(colvarCapitacaoAgregadoFamiliar)

				' Index 15, nullable Boolean.
				Dim colvarCei As New TableSchema.TableColumn(schema)
				colvarCei.ColumnName = "Cei"
				colvarCei.DataType = DbType.Boolean
				colvarCei.MaxLength = 0
				colvarCei.AutoIncrement = False
				colvarCei.IsNullable = True
				colvarCei.IsPrimaryKey = False
				colvarCei.IsForeignKey = False
				colvarCei.IsReadOnly = False
				schema.Columns.Add(colvarCei)

				' Index 16, String. CreatedBy, CreatedOn, ModifiedBy and ModifiedOn are declared
				' here as ordinary nullable, writable columns with no special flag.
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

				' Index 17, nullable DateTime. The CreatedOn property returns 1 January 1900 when
				' this is NULL.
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

				' Index 18, nullable Boolean.
				Dim colvarCurriculoAlternativo As New TableSchema.TableColumn(schema)
				colvarCurriculoAlternativo.ColumnName = "CurriculoAlternativo"
				colvarCurriculoAlternativo.DataType = DbType.Boolean
				colvarCurriculoAlternativo.MaxLength = 0
				colvarCurriculoAlternativo.AutoIncrement = False
				colvarCurriculoAlternativo.IsNullable = True
				colvarCurriculoAlternativo.IsPrimaryKey = False
				colvarCurriculoAlternativo.IsForeignKey = False
				colvarCurriculoAlternativo.IsReadOnly = False
				schema.Columns.Add(colvarCurriculoAlternativo)

				' Index 19, first of four DateTime columns in a row (19 to 22). It is nullable,
				' like every column except the key.
				Dim colvarDataConclusaoPIEF As New TableSchema.TableColumn(schema)
				colvarDataConclusaoPIEF.ColumnName = "DataConclusaoPIEF"
				colvarDataConclusaoPIEF.DataType = DbType.DateTime
				colvarDataConclusaoPIEF.MaxLength = 0
				colvarDataConclusaoPIEF.AutoIncrement = False
				colvarDataConclusaoPIEF.IsNullable = True
				colvarDataConclusaoPIEF.IsPrimaryKey = False
				colvarDataConclusaoPIEF.IsForeignKey = False
				colvarDataConclusaoPIEF.IsReadOnly = False
				schema.Columns.Add(colvarDataConclusaoPIEF)

				' Index 20, nullable DateTime.
				Dim colvarDataInicioContrato As New TableSchema.TableColumn(schema)
				colvarDataInicioContrato.ColumnName = "DataInicioContrato"
				colvarDataInicioContrato.DataType = DbType.DateTime
				colvarDataInicioContrato.MaxLength = 0
				colvarDataInicioContrato.AutoIncrement = False
				colvarDataInicioContrato.IsNullable = True
				colvarDataInicioContrato.IsPrimaryKey = False
				colvarDataInicioContrato.IsForeignKey = False
				colvarDataInicioContrato.IsReadOnly = False
				schema.Columns.Add(colvarDataInicioContrato)

				' Index 21, nullable DateTime. A NULL here surfaces as 1900-01-01 through the
				' DataMatricula property.
				Dim colvarDataMatricula As New TableSchema.TableColumn(schema)
				colvarDataMatricula.ColumnName = "DataMatricula"
				colvarDataMatricula.DataType = DbType.DateTime
				colvarDataMatricula.MaxLength = 0
				colvarDataMatricula.AutoIncrement = False
				colvarDataMatricula.IsNullable = True
				colvarDataMatricula.IsPrimaryKey = False
				colvarDataMatricula.IsForeignKey = False
				colvarDataMatricula.IsReadOnly = False
				schema.Columns.Add(colvarDataMatricula)

				' Index 22, nullable DateTime. It shares a name with FK_SituacaoDaMatricula at
				' index 42, but the schema does not link the two.
				Dim colvarDataSituacaoDaMatricula As New TableSchema.TableColumn(schema)
				colvarDataSituacaoDaMatricula.ColumnName = "DataSituacaoDaMatricula"
				colvarDataSituacaoDaMatricula.DataType = DbType.DateTime
				colvarDataSituacaoDaMatricula.MaxLength = 0
				colvarDataSituacaoDaMatricula.AutoIncrement = False
				colvarDataSituacaoDaMatricula.IsNullable = True
				colvarDataSituacaoDaMatricula.IsPrimaryKey = False
				colvarDataSituacaoDaMatricula.IsForeignKey = False
				colvarDataSituacaoDaMatricula.IsReadOnly = False
				schema.Columns.Add(colvarDataSituacaoDaMatricula)

				' Index 23, nullable Boolean. The similar SubDelegadoTurma flag is at index 58,
				' and nothing in this class stops both being True.
				Dim colvarDelegadoTurma As New TableSchema.TableColumn(schema)
				colvarDelegadoTurma.ColumnName = "DelegadoTurma"
				colvarDelegadoTurma.DataType = DbType.Boolean
				colvarDelegadoTurma.MaxLength = 0
				colvarDelegadoTurma.AutoIncrement = False
				colvarDelegadoTurma.IsNullable = True
				colvarDelegadoTurma.IsPrimaryKey = False
				colvarDelegadoTurma.IsForeignKey = False
				colvarDelegadoTurma.IsReadOnly = False
				schema.Columns.Add(colvarDelegadoTurma)

				' Index 24, nullable Int32. The underscore and digits are part of the database
				' column name, and the same text is reused for the property and the XML attribute.
				Dim colvarDespacho50_2005 As New TableSchema.TableColumn(schema)
				colvarDespacho50_2005.ColumnName = "Despacho50_2005"
				colvarDespacho50_2005.DataType = DbType.Int32
				colvarDespacho50_2005.MaxLength = 0
				colvarDespacho50_2005.AutoIncrement = False
				colvarDespacho50_2005.IsNullable = True
				colvarDespacho50_2005.IsPrimaryKey = False
				colvarDespacho50_2005.IsForeignKey = False
				colvarDespacho50_2005.IsReadOnly = False
				schema.Columns.Add(colvarDespacho50_2005)

				' Index 25, nullable Boolean.
				Dim colvarEncaminhadoEncEdc As New TableSchema.TableColumn(schema)
				colvarEncaminhadoEncEdc.ColumnName = "EncaminhadoEncEdc"
				colvarEncaminhadoEncEdc.DataType = DbType.Boolean
				colvarEncaminhadoEncEdc.MaxLength = 0
				colvarEncaminhadoEncEdc.AutoIncrement = False
				colvarEncaminhadoEncEdc.IsNullable = True
				colvarEncaminhadoEncEdc.IsPrimaryKey = False
				colvarEncaminhadoEncEdc.IsForeignKey = False
				colvarEncaminhadoEncEdc.IsReadOnly = False
				schema.Columns.Add(colvarEncaminhadoEncEdc)

				' Index 26, a DateTime among the Boolean Encaminhado flags. EncaminhadoValidade at
				' index 28 is the other DateTime in that group.
				Dim colvarEncaminhadoInicio As New TableSchema.TableColumn(schema)
				colvarEncaminhadoInicio.ColumnName = "EncaminhadoInicio"
				colvarEncaminhadoInicio.DataType = DbType.DateTime
				colvarEncaminhadoInicio.MaxLength = 0
				colvarEncaminhadoInicio.AutoIncrement = False
				colvarEncaminhadoInicio.IsNullable = True
				colvarEncaminhadoInicio.IsPrimaryKey = False
				colvarEncaminhadoInicio.IsForeignKey = False
				colvarEncaminhadoInicio.IsReadOnly = False
				schema.Columns.Add(colvarEncaminhadoInicio)

				' Index 27, nullable Boolean.
				Dim colvarEncaminhadoOrganismoEstatal As New TableSchema.TableColumn(schema)
				colvarEncaminhadoOrganismoEstatal.ColumnName = "EncaminhadoOrganismoEstatal"
				colvarEncaminhadoOrganismoEstatal.DataType = DbType.Boolean
				colvarEncaminhadoOrganismoEstatal.MaxLength = 0
				colvarEncaminhadoOrganismoEstatal.AutoIncrement = False
				colvarEncaminhadoOrganismoEstatal.IsNullable = True
				colvarEncaminhadoOrganismoEstatal.IsPrimaryKey = False
				colvarEncaminhadoOrganismoEstatal.IsForeignKey = False
				colvarEncaminhadoOrganismoEstatal.IsReadOnly = False
				schema.Columns.Add(colvarEncaminhadoOrganismoEstatal)

				' Index 28, nullable DateTime. No ordering against EncaminhadoInicio is enforced
				' anywhere in this class.
				Dim colvarEncaminhadoValidade As New TableSchema.TableColumn(schema)
				colvarEncaminhadoValidade.ColumnName = "EncaminhadoValidade"
				colvarEncaminhadoValidade.DataType = DbType.DateTime
				colvarEncaminhadoValidade.MaxLength = 0
				colvarEncaminhadoValidade.AutoIncrement = False
				colvarEncaminhadoValidade.IsNullable = True
				colvarEncaminhadoValidade.IsPrimaryKey = False
				colvarEncaminhadoValidade.IsForeignKey = False
				colvarEncaminhadoValidade.IsReadOnly = False
				schema.Columns.Add(colvarEncaminhadoValidade)

				' Index 29, nullable Boolean. The similarly named EnsinoArtisticoSupletivo is much
				' later, at index 71.
				Dim colvarEnsinoArtisticoIntegrado As New TableSchema.TableColumn(schema)
				colvarEnsinoArtisticoIntegrado.ColumnName = "EnsinoArtisticoIntegrado"
				colvarEnsinoArtisticoIntegrado.DataType = DbType.Boolean
				colvarEnsinoArtisticoIntegrado.MaxLength = 0
				colvarEnsinoArtisticoIntegrado.AutoIncrement = False
				colvarEnsinoArtisticoIntegrado.IsNullable = True
				colvarEnsinoArtisticoIntegrado.IsPrimaryKey = False
				colvarEnsinoArtisticoIntegrado.IsForeignKey = False
				colvarEnsinoArtisticoIntegrado.IsReadOnly = False
				schema.Columns.Add(colvarEnsinoArtisticoIntegrado)

				' Index 30, nullable Int32. The other Escalao columns (EscalaoAse,
				' EscalaoEIniciativas, EscalaoAlternativo1 and EscalaoAlternativo2) are Strings.
				Dim colvarEscalaoAbonoFamilia As New TableSchema.TableColumn(schema)
				colvarEscalaoAbonoFamilia.ColumnName = "EscalaoAbonoFamilia"
				colvarEscalaoAbonoFamilia.DataType = DbType.Int32
				colvarEscalaoAbonoFamilia.MaxLength = 0
				colvarEscalaoAbonoFamilia.AutoIncrement = False
				colvarEscalaoAbonoFamilia.IsNullable = True
				colvarEscalaoAbonoFamilia.IsPrimaryKey = False
				colvarEscalaoAbonoFamilia.IsForeignKey = False
				colvarEscalaoAbonoFamilia.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoAbonoFamilia)

				' Index 31, String, so its property has no null fallback and no HasValue
				' companion.
				Dim colvarEscalaoAse As New TableSchema.TableColumn(schema)
				colvarEscalaoAse.ColumnName = "EscalaoAse"
				colvarEscalaoAse.DataType = DbType.String
				colvarEscalaoAse.MaxLength = 0
				colvarEscalaoAse.AutoIncrement = False
				colvarEscalaoAse.IsNullable = True
				colvarEscalaoAse.IsPrimaryKey = False
				colvarEscalaoAse.IsForeignKey = False
				colvarEscalaoAse.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoAse)

				' Index 32, String.
				Dim colvarEscalaoEIniciativas As New TableSchema.TableColumn(schema)
				colvarEscalaoEIniciativas.ColumnName = "EscalaoEIniciativas"
				colvarEscalaoEIniciativas.DataType = DbType.String
				colvarEscalaoEIniciativas.MaxLength = 0
				colvarEscalaoEIniciativas.AutoIncrement = False
				colvarEscalaoEIniciativas.IsNullable = True
				colvarEscalaoEIniciativas.IsPrimaryKey = False
				colvarEscalaoEIniciativas.IsForeignKey = False
				colvarEscalaoEIniciativas.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoEIniciativas)

				' Index 33, nullable Boolean.
				Dim colvarExportaAlunoMISI As New TableSchema.TableColumn(schema)
				colvarExportaAlunoMISI.ColumnName = "ExportaAlunoMISI"
				colvarExportaAlunoMISI.DataType = DbType.Boolean
				colvarExportaAlunoMISI.MaxLength = 0
				colvarExportaAlunoMISI.AutoIncrement = False
				colvarExportaAlunoMISI.IsNullable = True
				colvarExportaAlunoMISI.IsPrimaryKey = False
				colvarExportaAlunoMISI.IsForeignKey = False
				colvarExportaAlunoMISI.IsReadOnly = False
				schema.Columns.Add(colvarExportaAlunoMISI)

				' Index 34, String with no further constraint in the schema.
				Dim colvarExtra As New TableSchema.TableColumn(schema)
				colvarExtra.ColumnName = "Extra"
				colvarExtra.DataType = DbType.String
				colvarExtra.MaxLength = 0
				colvarExtra.AutoIncrement = False
				colvarExtra.IsNullable = True
				colvarExtra.IsPrimaryKey = False
				colvarExtra.IsForeignKey = False
				colvarExtra.IsReadOnly = False
				schema.Columns.Add(colvarExtra)

				' Indices 35 to 45 are the FK_ columns in alphabetical order. All are nullable
				' Int32 with IsForeignKey False, so the schema describes no relation to other
				' tables. The database names keep the upper-case FK_ prefix, while the properties
				' spell it Fk_.
				Dim colvarFk_AlineaAverbamento As New TableSchema.TableColumn(schema)
				colvarFk_AlineaAverbamento.ColumnName = "FK_AlineaAverbamento"
				colvarFk_AlineaAverbamento.DataType = DbType.Int32
				colvarFk_AlineaAverbamento.MaxLength = 0
				colvarFk_AlineaAverbamento.AutoIncrement = False
				colvarFk_AlineaAverbamento.IsNullable = True
				colvarFk_AlineaAverbamento.IsPrimaryKey = False
				colvarFk_AlineaAverbamento.IsForeignKey = False
				colvarFk_AlineaAverbamento.IsReadOnly = False
				schema.Columns.Add(colvarFk_AlineaAverbamento)

				' Index 36, nullable Int32. A NULL here reads as Fk_Aluno = 0.
				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = False
				colvarFk_Aluno.IsReadOnly = False
				schema.Columns.Add(colvarFk_Aluno)

				' Index 37, nullable Int32 in the FK_ run.
				Dim colvarFk_AnoNaTurma As New TableSchema.TableColumn(schema)
				colvarFk_AnoNaTurma.ColumnName = "FK_AnoNaTurma"
				colvarFk_AnoNaTurma.DataType = DbType.Int32
				colvarFk_AnoNaTurma.MaxLength = 0
				colvarFk_AnoNaTurma.AutoIncrement = False
				colvarFk_AnoNaTurma.IsNullable = True
				colvarFk_AnoNaTurma.IsPrimaryKey = False
				colvarFk_AnoNaTurma.IsForeignKey = False
				colvarFk_AnoNaTurma.IsReadOnly = False
				schema.Columns.Add(colvarFk_AnoNaTurma)

				' Index 38, nullable Int32 in the FK_ run.
				Dim colvarFk_EncarregadoEducacao As New TableSchema.TableColumn(schema)
				colvarFk_EncarregadoEducacao.ColumnName = "FK_EncarregadoEducacao"
				colvarFk_EncarregadoEducacao.DataType = DbType.Int32
				colvarFk_EncarregadoEducacao.MaxLength = 0
				colvarFk_EncarregadoEducacao.AutoIncrement = False
				colvarFk_EncarregadoEducacao.IsNullable = True
				colvarFk_EncarregadoEducacao.IsPrimaryKey = False
				colvarFk_EncarregadoEducacao.IsForeignKey = False
				colvarFk_EncarregadoEducacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_EncarregadoEducacao)

				' Index 39, nullable Int32 in the FK_ run.
				Dim colvarFk_EscolaRegular As New TableSchema.TableColumn(schema)
				colvarFk_EscolaRegular.ColumnName = "FK_EscolaRegular"
				colvarFk_EscolaRegular.DataType = DbType.Int32
				colvarFk_EscolaRegular.MaxLength = 0
				colvarFk_EscolaRegular.AutoIncrement = False
				colvarFk_EscolaRegular.IsNullable = True
				colvarFk_EscolaRegular.IsPrimaryKey = False
				colvarFk_EscolaRegular.IsForeignKey = False
				colvarFk_EscolaRegular.IsReadOnly = False
				schema.Columns.Add(colvarFk_EscolaRegular)

				' Index 40, nullable Int32. It shares a name with the Boolean NaoSujeitoAvaliacao
				' at index 52, with no constraint between them here.
				Dim colvarFk_MotivoNaoSujeitoAvaliacao As New TableSchema.TableColumn(schema)
				colvarFk_MotivoNaoSujeitoAvaliacao.ColumnName = "FK_MotivoNaoSujeitoAvaliacao"
				colvarFk_MotivoNaoSujeitoAvaliacao.DataType = DbType.Int32
				colvarFk_MotivoNaoSujeitoAvaliacao.MaxLength = 0
				colvarFk_MotivoNaoSujeitoAvaliacao.AutoIncrement = False
				colvarFk_MotivoNaoSujeitoAvaliacao.IsNullable = True
				colvarFk_MotivoNaoSujeitoAvaliacao.IsPrimaryKey = False
				colvarFk_MotivoNaoSujeitoAvaliacao.IsForeignKey = False
				colvarFk_MotivoNaoSujeitoAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_MotivoNaoSujeitoAvaliacao)

				' Index 41, nullable Int32. It is separate from the NivelPIEF integer at index 53.
				Dim colvarFk_Nivel As New TableSchema.TableColumn(schema)
				colvarFk_Nivel.ColumnName = "FK_Nivel"
				colvarFk_Nivel.DataType = DbType.Int32
				colvarFk_Nivel.MaxLength = 0
				colvarFk_Nivel.AutoIncrement = False
				colvarFk_Nivel.IsNullable = True
				colvarFk_Nivel.IsPrimaryKey = False
				colvarFk_Nivel.IsForeignKey = False
				colvarFk_Nivel.IsReadOnly = False
				schema.Columns.Add(colvarFk_Nivel)

				' Index 42, nullable Int32 in the FK_ run.
				Dim colvarFk_SituacaoDaMatricula As New TableSchema.TableColumn(schema)
				colvarFk_SituacaoDaMatricula.ColumnName = "FK_SituacaoDaMatricula"
				colvarFk_SituacaoDaMatricula.DataType = DbType.Int32
				colvarFk_SituacaoDaMatricula.MaxLength = 0
				colvarFk_SituacaoDaMatricula.AutoIncrement = False
				colvarFk_SituacaoDaMatricula.IsNullable = True
				colvarFk_SituacaoDaMatricula.IsPrimaryKey = False
				colvarFk_SituacaoDaMatricula.IsForeignKey = False
				colvarFk_SituacaoDaMatricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_SituacaoDaMatricula)

				' Index 43, nullable Int32 in the FK_ run.
				Dim colvarFk_TipoContratoME As New TableSchema.TableColumn(schema)
				colvarFk_TipoContratoME.ColumnName = "FK_TipoContratoME"
				colvarFk_TipoContratoME.DataType = DbType.Int32
				colvarFk_TipoContratoME.MaxLength = 0
				colvarFk_TipoContratoME.AutoIncrement = False
				colvarFk_TipoContratoME.IsNullable = True
				colvarFk_TipoContratoME.IsPrimaryKey = False
				colvarFk_TipoContratoME.IsForeignKey = False
				colvarFk_TipoContratoME.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoContratoME)

				' Index 44, nullable Int32 in the FK_ run.
				Dim colvarFk_TipoEnsino As New TableSchema.TableColumn(schema)
				colvarFk_TipoEnsino.ColumnName = "FK_TipoEnsino"
				colvarFk_TipoEnsino.DataType = DbType.Int32
				colvarFk_TipoEnsino.MaxLength = 0
				colvarFk_TipoEnsino.AutoIncrement = False
				colvarFk_TipoEnsino.IsNullable = True
				colvarFk_TipoEnsino.IsPrimaryKey = False
				colvarFk_TipoEnsino.IsForeignKey = False
				colvarFk_TipoEnsino.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoEnsino)

				' Index 45, last of the alphabetical FK_ run. The later FK_AnoRegular (65) and
				' FK_Instrumento (66) sit outside it.
				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = False
				colvarFk_Turma.IsReadOnly = False
				schema.Columns.Add(colvarFk_Turma)

				' Index 46, Double, so fractional values are kept. HorasApoio at index 47 is also
				' Double.
				Dim colvarHorasActividade As New TableSchema.TableColumn(schema)
				colvarHorasActividade.ColumnName = "HorasActividade"
				colvarHorasActividade.DataType = DbType.Double
				colvarHorasActividade.MaxLength = 0
				colvarHorasActividade.AutoIncrement = False
				colvarHorasActividade.IsNullable = True
				colvarHorasActividade.IsPrimaryKey = False
				colvarHorasActividade.IsForeignKey = False
				colvarHorasActividade.IsReadOnly = False
				schema.Columns.Add(colvarHorasActividade)

				' Index 47, nullable Double.
				Dim colvarHorasApoio As New TableSchema.TableColumn(schema)
				colvarHorasApoio.ColumnName = "HorasApoio"
				colvarHorasApoio.DataType = DbType.Double
				colvarHorasApoio.MaxLength = 0
				colvarHorasApoio.AutoIncrement = False
				colvarHorasApoio.IsNullable = True
				colvarHorasApoio.IsPrimaryKey = False
				colvarHorasApoio.IsForeignKey = False
				colvarHorasApoio.IsReadOnly = False
				schema.Columns.Add(colvarHorasApoio)

				' Index 48, Int32 rather than Double, unlike the two Horas columns just before it,
				' so only whole numbers fit.
				Dim colvarHorasSPO As New TableSchema.TableColumn(schema)
				colvarHorasSPO.ColumnName = "HorasSPO"
				colvarHorasSPO.DataType = DbType.Int32
				colvarHorasSPO.MaxLength = 0
				colvarHorasSPO.AutoIncrement = False
				colvarHorasSPO.IsNullable = True
				colvarHorasSPO.IsPrimaryKey = False
				colvarHorasSPO.IsForeignKey = False
				colvarHorasSPO.IsReadOnly = False
				schema.Columns.Add(colvarHorasSPO)

				' Index 49, nullable Int32. Read back as 0 when NULL.
				Dim colvarIDMatriculaMISI As New TableSchema.TableColumn(schema)
				colvarIDMatriculaMISI.ColumnName = "IDMatriculaMISI"
				colvarIDMatriculaMISI.DataType = DbType.Int32
				colvarIDMatriculaMISI.MaxLength = 0
				colvarIDMatriculaMISI.AutoIncrement = False
				colvarIDMatriculaMISI.IsNullable = True
				colvarIDMatriculaMISI.IsPrimaryKey = False
				colvarIDMatriculaMISI.IsForeignKey = False
				colvarIDMatriculaMISI.IsReadOnly = False
				schema.Columns.Add(colvarIDMatriculaMISI)

				' Index 50, String.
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

				' Index 51, nullable DateTime, with the same 1900-01-01 fallback as CreatedOn.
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

				' Index 52, nullable Boolean.
				Dim colvarNaoSujeitoAvaliacao As New TableSchema.TableColumn(schema)
				colvarNaoSujeitoAvaliacao.ColumnName = "NaoSujeitoAvaliacao"
				colvarNaoSujeitoAvaliacao.DataType = DbType.Boolean
				colvarNaoSujeitoAvaliacao.MaxLength = 0
				colvarNaoSujeitoAvaliacao.AutoIncrement = False
				colvarNaoSujeitoAvaliacao.IsNullable = True
				colvarNaoSujeitoAvaliacao.IsPrimaryKey = False
				colvarNaoSujeitoAvaliacao.IsForeignKey = False
				colvarNaoSujeitoAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarNaoSujeitoAvaliacao)

				' Index 53, nullable Int32.
				Dim colvarNivelPIEF As New TableSchema.TableColumn(schema)
				colvarNivelPIEF.ColumnName = "NivelPIEF"
				colvarNivelPIEF.DataType = DbType.Int32
				colvarNivelPIEF.MaxLength = 0
				colvarNivelPIEF.AutoIncrement = False
				colvarNivelPIEF.IsNullable = True
				colvarNivelPIEF.IsPrimaryKey = False
				colvarNivelPIEF.IsForeignKey = False
				colvarNivelPIEF.IsReadOnly = False
				schema.Columns.Add(colvarNivelPIEF)

				' Index 54, nullable Int32.
				Dim colvarNumeroOrdemTurma As New TableSchema.TableColumn(schema)
				colvarNumeroOrdemTurma.ColumnName = "NumeroOrdemTurma"
				colvarNumeroOrdemTurma.DataType = DbType.Int32
				colvarNumeroOrdemTurma.MaxLength = 0
				colvarNumeroOrdemTurma.AutoIncrement = False
				colvarNumeroOrdemTurma.IsNullable = True
				colvarNumeroOrdemTurma.IsPrimaryKey = False
				colvarNumeroOrdemTurma.IsForeignKey = False
				colvarNumeroOrdemTurma.IsReadOnly = False
				schema.Columns.Add(colvarNumeroOrdemTurma)

				' Index 55, String.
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

				' Index 56, declared as String rather than Boolean, so the property exposes text.
				Dim colvarReduzTurma As New TableSchema.TableColumn(schema)
				colvarReduzTurma.ColumnName = "ReduzTurma"
				colvarReduzTurma.DataType = DbType.String
				colvarReduzTurma.MaxLength = 0
				colvarReduzTurma.AutoIncrement = False
				colvarReduzTurma.IsNullable = True
				colvarReduzTurma.IsPrimaryKey = False
				colvarReduzTurma.IsForeignKey = False
				colvarReduzTurma.IsReadOnly = False
				schema.Columns.Add(colvarReduzTurma)

				' Index 57, nullable Boolean.
				Dim colvarRepresentanteDosPais As New TableSchema.TableColumn(schema)
				colvarRepresentanteDosPais.ColumnName = "RepresentanteDosPais"
				colvarRepresentanteDosPais.DataType = DbType.Boolean
				colvarRepresentanteDosPais.MaxLength = 0
				colvarRepresentanteDosPais.AutoIncrement = False
				colvarRepresentanteDosPais.IsNullable = True
				colvarRepresentanteDosPais.IsPrimaryKey = False
				colvarRepresentanteDosPais.IsForeignKey = False
				colvarRepresentanteDosPais.IsReadOnly = False
				schema.Columns.Add(colvarRepresentanteDosPais)

				' Index 58. The database name is SubDelegadoTurma with a capital D, while the
				' variable and property spell it Subdelegado. The Columns structure carries the
				' database spelling.
				Dim colvarSubdelegadoTurma As New TableSchema.TableColumn(schema)
				colvarSubdelegadoTurma.ColumnName = "SubDelegadoTurma"
				colvarSubdelegadoTurma.DataType = DbType.Boolean
				colvarSubdelegadoTurma.MaxLength = 0
				colvarSubdelegadoTurma.AutoIncrement = False
				colvarSubdelegadoTurma.IsNullable = True
				colvarSubdelegadoTurma.IsPrimaryKey = False
				colvarSubdelegadoTurma.IsForeignKey = False
				colvarSubdelegadoTurma.IsReadOnly = False
				schema.Columns.Add(colvarSubdelegadoTurma)

				' Index 59, nullable Boolean.
				Dim colvarTemComputador As New TableSchema.TableColumn(schema)
				colvarTemComputador.ColumnName = "TemComputador"
				colvarTemComputador.DataType = DbType.Boolean
				colvarTemComputador.MaxLength = 0
				colvarTemComputador.AutoIncrement = False
				colvarTemComputador.IsNullable = True
				colvarTemComputador.IsPrimaryKey = False
				colvarTemComputador.IsForeignKey = False
				colvarTemComputador.IsReadOnly = False
				schema.Columns.Add(colvarTemComputador)

				' Index 60, nullable Boolean.
				Dim colvarTemInternet As New TableSchema.TableColumn(schema)
				colvarTemInternet.ColumnName = "TemInternet"
				colvarTemInternet.DataType = DbType.Boolean
				colvarTemInternet.MaxLength = 0
				colvarTemInternet.AutoIncrement = False
				colvarTemInternet.IsNullable = True
				colvarTemInternet.IsPrimaryKey = False
				colvarTemInternet.IsForeignKey = False
				colvarTemInternet.IsReadOnly = False
				schema.Columns.Add(colvarTemInternet)

				' Index 61, nullable Boolean.
				Dim colvarTrabalhadorEstudante As New TableSchema.TableColumn(schema)
				colvarTrabalhadorEstudante.ColumnName = "TrabalhadorEstudante"
				colvarTrabalhadorEstudante.DataType = DbType.Boolean
				colvarTrabalhadorEstudante.MaxLength = 0
				colvarTrabalhadorEstudante.AutoIncrement = False
				colvarTrabalhadorEstudante.IsNullable = True
				colvarTrabalhadorEstudante.IsPrimaryKey = False
				colvarTrabalhadorEstudante.IsForeignKey = False
				colvarTrabalhadorEstudante.IsReadOnly = False
				schema.Columns.Add(colvarTrabalhadorEstudante)

				' Index 62, String.
				Dim colvarTransitaExtenso As New TableSchema.TableColumn(schema)
				colvarTransitaExtenso.ColumnName = "TransitaExtenso"
				colvarTransitaExtenso.DataType = DbType.String
				colvarTransitaExtenso.MaxLength = 0
				colvarTransitaExtenso.AutoIncrement = False
				colvarTransitaExtenso.IsNullable = True
				colvarTransitaExtenso.IsPrimaryKey = False
				colvarTransitaExtenso.IsForeignKey = False
				colvarTransitaExtenso.IsReadOnly = False
				schema.Columns.Add(colvarTransitaExtenso)

				' Index 63, nullable Boolean.
				Dim colvarUsaTransporte As New TableSchema.TableColumn(schema)
				colvarUsaTransporte.ColumnName = "UsaTransporte"
				colvarUsaTransporte.DataType = DbType.Boolean
				colvarUsaTransporte.MaxLength = 0
				colvarUsaTransporte.AutoIncrement = False
				colvarUsaTransporte.IsNullable = True
				colvarUsaTransporte.IsPrimaryKey = False
				colvarUsaTransporte.IsForeignKey = False
				colvarUsaTransporte.IsReadOnly = False
				schema.Columns.Add(colvarUsaTransporte)

				' Index 64, the last column in alphabetical order. The nine added after it (65 to
				' 73) follow their own order, so an index cannot be worked out from a column's
				' name.
				Dim colvarZona As New TableSchema.TableColumn(schema)
				colvarZona.ColumnName = "Zona"
				colvarZona.DataType = DbType.Int32
				colvarZona.MaxLength = 0
				colvarZona.AutoIncrement = False
				colvarZona.IsNullable = True
				colvarZona.IsPrimaryKey = False
				colvarZona.IsForeignKey = False
				colvarZona.IsReadOnly = False
				schema.Columns.Add(colvarZona)

				' Index 65, nullable Int32. It has the FK_ prefix but sits outside the 35 to 45
				' group.
				Dim colvarFk_AnoRegular As New TableSchema.TableColumn(schema)
				colvarFk_AnoRegular.ColumnName = "FK_AnoRegular"
				colvarFk_AnoRegular.DataType = DbType.Int32
				colvarFk_AnoRegular.MaxLength = 0
				colvarFk_AnoRegular.AutoIncrement = False
				colvarFk_AnoRegular.IsNullable = True
				colvarFk_AnoRegular.IsPrimaryKey = False
				colvarFk_AnoRegular.IsForeignKey = False
				colvarFk_AnoRegular.IsReadOnly = False
				schema.Columns.Add(colvarFk_AnoRegular)

				' Index 66, nullable Int32.
				Dim colvarFk_Instrumento As New TableSchema.TableColumn(schema)
				colvarFk_Instrumento.ColumnName = "FK_Instrumento"
				colvarFk_Instrumento.DataType = DbType.Int32
				colvarFk_Instrumento.MaxLength = 0
				colvarFk_Instrumento.AutoIncrement = False
				colvarFk_Instrumento.IsNullable = True
				colvarFk_Instrumento.IsPrimaryKey = False
				colvarFk_Instrumento.IsForeignKey = False
				colvarFk_Instrumento.IsReadOnly = False
				schema.Columns.Add(colvarFk_Instrumento)

				' Index 67, String.
				Dim colvarTurmaRegular As New TableSchema.TableColumn(schema)
				colvarTurmaRegular.ColumnName = "TurmaRegular"
				colvarTurmaRegular.DataType = DbType.String
				colvarTurmaRegular.MaxLength = 0
				colvarTurmaRegular.AutoIncrement = False
				colvarTurmaRegular.IsNullable = True
				colvarTurmaRegular.IsPrimaryKey = False
				colvarTurmaRegular.IsForeignKey = False
				colvarTurmaRegular.IsReadOnly = False
				schema.Columns.Add(colvarTurmaRegular)

				' Index 68, nullable DateTime, with the 1900-01-01 fallback.
				Dim colvarDataAlteracaoEscalao As New TableSchema.TableColumn(schema)
				colvarDataAlteracaoEscalao.ColumnName = "DataAlteracaoEscalao"
				colvarDataAlteracaoEscalao.DataType = DbType.DateTime
				colvarDataAlteracaoEscalao.MaxLength = 0
				colvarDataAlteracaoEscalao.AutoIncrement = False
				colvarDataAlteracaoEscalao.IsNullable = True
				colvarDataAlteracaoEscalao.IsPrimaryKey = False
				colvarDataAlteracaoEscalao.IsForeignKey = False
				colvarDataAlteracaoEscalao.IsReadOnly = False
				schema.Columns.Add(colvarDataAlteracaoEscalao)

				' Index 69, nullable Boolean.
				Dim colvarAaaf As New TableSchema.TableColumn(schema)
				colvarAaaf.ColumnName = "Aaaf"
				colvarAaaf.DataType = DbType.Boolean
				colvarAaaf.MaxLength = 0
				colvarAaaf.AutoIncrement = False
				colvarAaaf.IsNullable = True
				colvarAaaf.IsPrimaryKey = False
				colvarAaaf.IsForeignKey = False
				colvarAaaf.IsReadOnly = False
				schema.Columns.Add(colvarAaaf)

				' Index 70, nullable Boolean.
				Dim colvarCaf As New TableSchema.TableColumn(schema)
				colvarCaf.ColumnName = "Caf"
				colvarCaf.DataType = DbType.Boolean
				colvarCaf.MaxLength = 0
				colvarCaf.AutoIncrement = False
				colvarCaf.IsNullable = True
				colvarCaf.IsPrimaryKey = False
				colvarCaf.IsForeignKey = False
				colvarCaf.IsReadOnly = False
				schema.Columns.Add(colvarCaf)

				' Index 71, nullable Boolean.
				Dim colvarEnsinoArtisticoSupletivo As New TableSchema.TableColumn(schema)
				colvarEnsinoArtisticoSupletivo.ColumnName = "EnsinoArtisticoSupletivo"
				colvarEnsinoArtisticoSupletivo.DataType = DbType.Boolean
				colvarEnsinoArtisticoSupletivo.MaxLength = 0
				colvarEnsinoArtisticoSupletivo.AutoIncrement = False
				colvarEnsinoArtisticoSupletivo.IsNullable = True
				colvarEnsinoArtisticoSupletivo.IsPrimaryKey = False
				colvarEnsinoArtisticoSupletivo.IsForeignKey = False
				colvarEnsinoArtisticoSupletivo.IsReadOnly = False
				schema.Columns.Add(colvarEnsinoArtisticoSupletivo)

				' Index 72, String.
				Dim colvarEscalaoAlternativo1 As New TableSchema.TableColumn(schema)
				colvarEscalaoAlternativo1.ColumnName = "EscalaoAlternativo1"
				colvarEscalaoAlternativo1.DataType = DbType.String
				colvarEscalaoAlternativo1.MaxLength = 0
				colvarEscalaoAlternativo1.AutoIncrement = False
				colvarEscalaoAlternativo1.IsNullable = True
				colvarEscalaoAlternativo1.IsPrimaryKey = False
				colvarEscalaoAlternativo1.IsForeignKey = False
				colvarEscalaoAlternativo1.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoAlternativo1)

				' Index 73, the last column. EscalaoAlternativo2Column reads Columns(73), so
				' exactly 74 columns must be added here for the accessors to line up.
				Dim colvarEscalaoAlternativo2 As New TableSchema.TableColumn(schema)
				colvarEscalaoAlternativo2.ColumnName = "EscalaoAlternativo2"
				colvarEscalaoAlternativo2.DataType = DbType.String
				colvarEscalaoAlternativo2.MaxLength = 0
				colvarEscalaoAlternativo2.AutoIncrement = False
				colvarEscalaoAlternativo2.IsNullable = True
				colvarEscalaoAlternativo2.IsPrimaryKey = False
				colvarEscalaoAlternativo2.IsForeignKey = False
				colvarEscalaoAlternativo2.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoAlternativo2)

				' Assigned only after all 74 columns are in place. The Schema property tests this
				' field, so assigning it earlier would expose a partial column list.
				BaseSchema = schema
				' Registers the finished schema with the provider under the table name, so that
				' work routed through that provider can find the description of M_Matricula.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_Matricula", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a SubSonic Query on this table through the Schema property. If no instance exists
		''' yet, this also triggers the one-time schema build.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer with no Nullable wrapper and no HasValue companion,
		''' because PK_Matricula is the one non-nullable column. The XML attribute is spelled
		''' Pk_Matricula, while the database column is PK_Matricula.
		''' </summary>
		<XmlAttribute("Pk_Matricula")> _
		Public Property Pk_Matricula() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Matricula)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Matricula, value)
			End Set
		End Property

		''' <summary>
		''' Nullable Boolean exposed as Boolean. A NULL in the row reads as False, so False here may
		''' mean a stored False or no value; AbandonouApoioHasValue tells the two apart. Assigning
		''' always stores a real value, so after AbandonouApoio = False, HasValue reads True.
		''' </summary>
		<XmlAttribute("AbandonouApoio")> _
		Public Property AbandonouApoio() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AbandonouApoio)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AbandonouApoio, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so only the substituted Boolean is serialized, and a NULL column
		''' comes back from an XML round trip as a stored False. Setter: False clears the column to
		''' Nothing. True writes False only when the column is NULL and leaves an existing True or
		''' False untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property AbandonouApoioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AbandonouApoio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AbandonouApoio)
				If Not value Then
					SetColumnValue(Columns.AbandonouApoio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AbandonouApoio, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads index 2 as Nullable(Of Boolean) first and unwraps it only after the Is Nothing
		''' test, so an empty value gives False instead of failing on .Value.
		''' </summary>
		<XmlAttribute("ActividadeOrientacao")> _
		Public Property ActividadeOrientacao() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ActividadeOrientacao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ActividadeOrientacao, value)
			End Set
		End Property

		''' <summary>
		''' Worked cases. Column NULL, set True: the column becomes False and this getter reads
		''' True. Column True, set True: nothing changes. Any value, set False: the column becomes
		''' NULL and the flag property reads False.
		''' </summary>
		<XmlIgnore()> _
		Public Property ActividadeOrientacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ActividadeOrientacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ActividadeOrientacao)
				If Not value Then
					SetColumnValue(Columns.ActividadeOrientacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ActividadeOrientacao, False)
				End If
			End Set
		End Property

		''' <summary>
		''' The setter passes the Boolean straight to SetColumnValue, so after any assignment the
		''' column is no longer NULL.
		''' </summary>
		<XmlAttribute("AdmitidoExameCasosEspeciais")> _
		Public Property AdmitidoExameCasosEspeciais() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AdmitidoExameCasosEspeciais)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AdmitidoExameCasosEspeciais, value)
			End Set
		End Property

		''' <summary>
		''' Reading the raw Nullable(Of Boolean) is the only way to see NULL for this column, since
		''' the property above folds NULL into False.
		''' </summary>
		<XmlIgnore()> _
		Public Property AdmitidoExameCasosEspeciaisHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AdmitidoExameCasosEspeciais) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AdmitidoExameCasosEspeciais)
				If Not value Then
					SetColumnValue(Columns.AdmitidoExameCasosEspeciais, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AdmitidoExameCasosEspeciais, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Stored under the column name Aec. False comes back both for a stored False and for NULL.
		''' </summary>
		<XmlAttribute("Aec")> _
		Public Property Aec() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Aec)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Aec, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a row whose Aec already holds True or False changes nothing; only the
		''' NULL case is filled in, with False.
		''' </summary>
		<XmlIgnore()> _
		Public Property AecHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Aec) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Aec)
				If Not value Then
					SetColumnValue(Columns.Aec, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Aec, False)
				End If
			End Set
		End Property

		''' <summary>
		''' The XML attribute name equals the property name, and XML output writes the substituted
		''' False when the column is NULL.
		''' </summary>
		<XmlAttribute("AlunoComEnsinoArticulado")> _
		Public Property AlunoComEnsinoArticulado() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoComEnsinoArticulado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AlunoComEnsinoArticulado, value)
			End Set
		End Property

		''' <summary>
		''' Assigning False here does not store False. It erases the column to Nothing, after which
		''' both this property and AlunoComEnsinoArticulado read False.
		''' </summary>
		<XmlIgnore()> _
		Public Property AlunoComEnsinoArticuladoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoComEnsinoArticulado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoComEnsinoArticulado)
				If Not value Then
					SetColumnValue(Columns.AlunoComEnsinoArticulado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AlunoComEnsinoArticulado, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 6. For a NULL row the getter returns False without touching columnValue.Value.
		''' </summary>
		<XmlAttribute("AlunoComNEE")> _
		Public Property AlunoComNEE() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoComNEE)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AlunoComNEE, value)
			End Set
		End Property

		''' <summary>
		''' To store NULL, set AlunoComNEEHasValue = False. Assigning AlunoComNEE itself can only
		''' store True or False.
		''' </summary>
		<XmlIgnore()> _
		Public Property AlunoComNEEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoComNEE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoComNEE)
				If Not value Then
					SetColumnValue(Columns.AlunoComNEE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AlunoComNEE, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False. DataConclusaoPIEF and NivelPIEF are separate properties with their
		''' own fallbacks (1900-01-01 and 0), and nothing here keeps the three consistent.
		''' </summary>
		<XmlAttribute("AlunoPIEF")> _
		Public Property AlunoPIEF() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoPIEF)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AlunoPIEF, value)
			End Set
		End Property

		''' <summary>
		''' True exactly when the row holds either True or False for AlunoPIEF.
		''' </summary>
		<XmlIgnore()> _
		Public Property AlunoPIEFHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoPIEF) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoPIEF)
				If Not value Then
					SetColumnValue(Columns.AlunoPIEF, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AlunoPIEF, False)
				End If
			End Set
		End Property

		''' <summary>
		''' First of six AutorizaSair properties (indices 8 to 13). Each reads and writes only its
		''' own column, so setting one never changes the others.
		''' </summary>
		<XmlAttribute("AutorizaSairAcompanhado")> _
		Public Property AutorizaSairAcompanhado() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairAcompanhado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AutorizaSairAcompanhado, value)
			End Set
		End Property

		''' <summary>
		''' Turning this on for a NULL column writes False into the row, so the column then holds
		''' False rather than NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property AutorizaSairAcompanhadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairAcompanhado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairAcompanhado)
				If Not value Then
					SetColumnValue(Columns.AutorizaSairAcompanhado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AutorizaSairAcompanhado, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 9. A NULL column reads as False, the same value a caller gets after explicitly
		''' storing False.
		''' </summary>
		<XmlAttribute("AutorizaSairAlmoco")> _
		Public Property AutorizaSairAlmoco() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairAlmoco)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AutorizaSairAlmoco, value)
			End Set
		End Property

		''' <summary>
		''' Setter leaves a stored value alone when asked for True, so it can be used to make sure
		''' the column is non-NULL without overwriting an existing True.
		''' </summary>
		<XmlIgnore()> _
		Public Property AutorizaSairAlmocoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairAlmoco) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairAlmoco)
				If Not value Then
					SetColumnValue(Columns.AutorizaSairAlmoco, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AutorizaSairAlmoco, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 10. The getter never returns NULL to callers; check AutorizaSairFurosHasValue when
		''' NULL and False must be handled differently.
		''' </summary>
		<XmlAttribute("AutorizaSairFuros")> _
		Public Property AutorizaSairFuros() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairFuros)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AutorizaSairFuros, value)
			End Set
		End Property

		''' <summary>
		''' Getter compares the raw nullable against Nothing. The setter either clears to Nothing or
		''' fills a NULL with False.
		''' </summary>
		<XmlIgnore()> _
		Public Property AutorizaSairFurosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairFuros) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairFuros)
				If Not value Then
					SetColumnValue(Columns.AutorizaSairFuros, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AutorizaSairFuros, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 11. The getter maps NULL to False, and the setter always writes the given Boolean.
		''' </summary>
		<XmlAttribute("AutorizaSairIntervalos")> _
		Public Property AutorizaSairIntervalos() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairIntervalos)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AutorizaSairIntervalos, value)
			End Set
		End Property

		''' <summary>
		''' Example: a freshly loaded row with NULL here reads AutorizaSairIntervalos = False and
		''' AutorizaSairIntervalosHasValue = False. Setting HasValue True flips the second to True
		''' and stores False.
		''' </summary>
		<XmlIgnore()> _
		Public Property AutorizaSairIntervalosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairIntervalos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairIntervalos)
				If Not value Then
					SetColumnValue(Columns.AutorizaSairIntervalos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AutorizaSairIntervalos, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 12. The XML attribute AutorizaSairLivre is emitted for every instance, carrying
		''' False when the column is NULL.
		''' </summary>
		<XmlAttribute("AutorizaSairLivre")> _
		Public Property AutorizaSairLivre() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairLivre)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AutorizaSairLivre, value)
			End Set
		End Property

		''' <summary>
		''' Because this is XmlIgnore, XML deserialization never restores a NULL for this column;
		''' only this setter, with False, can.
		''' </summary>
		<XmlIgnore()> _
		Public Property AutorizaSairLivreHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairLivre) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairLivre)
				If Not value Then
					SetColumnValue(Columns.AutorizaSairLivre, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AutorizaSairLivre, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 13, last of the AutorizaSair group, with the same NULL-to-False mapping.
		''' </summary>
		<XmlAttribute("AutorizaSairTempo")> _
		Public Property AutorizaSairTempo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairTempo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AutorizaSairTempo, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column. True only fills a NULL, with False.
		''' </summary>
		<XmlIgnore()> _
		Public Property AutorizaSairTempoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairTempo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairTempo)
				If Not value Then
					SetColumnValue(Columns.AutorizaSairTempo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AutorizaSairTempo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String column with no fallback: the getter returns whatever GetColumnValue(Of String)
		''' yields, and there is no HasValue companion, so callers test the returned string itself.
		''' </summary>
		<XmlAttribute("CapitacaoAgregadoFamiliar")> _
		Public Property CapitacaoAgregadoFamiliar() As String
			Get
				Return GetColumnValue(Of String)(Columns.CapitacaoAgregadoFamiliar)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CapitacaoAgregadoFamiliar, value)
			End Set
		End Property

		''' <summary>
		''' Index 15. NULL reads as False.
		''' </summary>
		<XmlAttribute("Cei")> _
		Public Property Cei() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Cei)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Cei, value)
			End Set
		End Property

		''' <summary>
		''' Getter reports whether Cei is non-NULL. The setter can clear it (False) or ensure a
		''' value (True, writing False only if it was NULL).
		''' </summary>
		<XmlIgnore()> _
		Public Property CeiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Cei) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Cei)
				If Not value Then
					SetColumnValue(Columns.Cei, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Cei, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String property over index 16, passed through unchanged in both directions.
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
		''' Nullable DateTime exposed as DateTime with 1 January 1900 as the fallback for NULL. A
		''' stored 1900-01-01 and a NULL look the same here; CreatedOnHasValue separates them.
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
		''' Turning this on for a NULL row writes 1900-01-01 into CreatedOn, so that date, not NULL,
		''' is what the row then holds. Turning it off clears the column to Nothing.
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
		''' Index 18. NULL reads as False.
		''' </summary>
		<XmlAttribute("CurriculoAlternativo")> _
		Public Property CurriculoAlternativo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.CurriculoAlternativo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.CurriculoAlternativo, value)
			End Set
		End Property

		''' <summary>
		''' Same clear-or-fill rule as the other flags. True on a NULL row stores False.
		''' </summary>
		<XmlIgnore()> _
		Public Property CurriculoAlternativoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.CurriculoAlternativo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.CurriculoAlternativo)
				If Not value Then
					SetColumnValue(Columns.CurriculoAlternativo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CurriculoAlternativo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns 1900-01-01 when the completion date is NULL. Comparisons such as "before some
		''' date" will treat a missing date as very early unless DataConclusaoPIEFHasValue is
		''' checked first.
		''' </summary>
		<XmlAttribute("DataConclusaoPIEF")> _
		Public Property DataConclusaoPIEF() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusaoPIEF)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataConclusaoPIEF, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL row stores 1900-01-01. Setting False stores Nothing. Setting True
		''' on a row that already has a date leaves that date.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataConclusaoPIEFHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusaoPIEF) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusaoPIEF)
				If Not value Then
					SetColumnValue(Columns.DataConclusaoPIEF, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataConclusaoPIEF, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Index 20. NULL reads as the 1900-01-01 fallback, and the setter always stores the
		''' DateTime it is given.
		''' </summary>
		<XmlAttribute("DataInicioContrato")> _
		Public Property DataInicioContrato() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicioContrato)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataInicioContrato, value)
			End Set
		End Property

		''' <summary>
		''' Worked case: column NULL, set True, then DataInicioContrato reads 1900-01-01 and this
		''' getter reads True.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataInicioContratoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicioContrato) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicioContrato)
				If Not value Then
					SetColumnValue(Columns.DataInicioContrato, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataInicioContrato, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Index 21. A NULL date reads as 1900-01-01, never as DateTime.MinValue.
		''' </summary>
		<XmlAttribute("DataMatricula")> _
		Public Property DataMatricula() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataMatricula)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataMatricula, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so an XML round trip turns a NULL DataMatricula into a stored
		''' 1900-01-01.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataMatricula)
				If Not value Then
					SetColumnValue(Columns.DataMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataMatricula, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Index 22. NULL reads as 1900-01-01. Fk_SituacaoDaMatricula is a separate property, and
		''' nothing here updates one when the other changes.
		''' </summary>
		<XmlAttribute("DataSituacaoDaMatricula")> _
		Public Property DataSituacaoDaMatricula() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSituacaoDaMatricula)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataSituacaoDaMatricula, value)
			End Set
		End Property

		''' <summary>
		''' Clear with False. With True, a NULL date is filled with 1900-01-01 and an existing date
		''' is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataSituacaoDaMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSituacaoDaMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSituacaoDaMatricula)
				If Not value Then
					SetColumnValue(Columns.DataSituacaoDaMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSituacaoDaMatricula, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Index 23. NULL reads as False, independent of SubdelegadoTurma.
		''' </summary>
		<XmlAttribute("DelegadoTurma")> _
		Public Property DelegadoTurma() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.DelegadoTurma)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.DelegadoTurma, value)
			End Set
		End Property

		''' <summary>
		''' Getter checks only for NULL, not the stored Boolean.
		''' </summary>
		<XmlIgnore()> _
		Public Property DelegadoTurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.DelegadoTurma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.DelegadoTurma)
				If Not value Then
					SetColumnValue(Columns.DelegadoTurma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DelegadoTurma, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable Int32 exposed as Integer with 0 for NULL. Because 0 can also be stored,
		''' Despacho50_2005HasValue is the only way to tell an empty column from a stored 0.
		''' </summary>
		<XmlAttribute("Despacho50_2005")> _
		Public Property Despacho50_2005() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Despacho50_2005)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Despacho50_2005, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL column writes 0. False writes Nothing. True on a non-NULL column keeps
		''' the stored number.
		''' </summary>
		<XmlIgnore()> _
		Public Property Despacho50_2005HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Despacho50_2005) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Despacho50_2005)
				If Not value Then
					SetColumnValue(Columns.Despacho50_2005, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Despacho50_2005, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 25. NULL reads as False.
		''' </summary>
		<XmlAttribute("EncaminhadoEncEdc")> _
		Public Property EncaminhadoEncEdc() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EncaminhadoEncEdc)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EncaminhadoEncEdc, value)
			End Set
		End Property

		''' <summary>
		''' Same clear-or-fill-with-False rule as the other Boolean HasValue properties.
		''' </summary>
		<XmlIgnore()> _
		Public Property EncaminhadoEncEdcHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EncaminhadoEncEdc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EncaminhadoEncEdc)
				If Not value Then
					SetColumnValue(Columns.EncaminhadoEncEdc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EncaminhadoEncEdc, False)
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime with the 1900-01-01 fallback, read from index 26 of a group that is otherwise
		''' mostly Boolean.
		''' </summary>
		<XmlAttribute("EncaminhadoInicio")> _
		Public Property EncaminhadoInicio() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.EncaminhadoInicio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.EncaminhadoInicio, value)
			End Set
		End Property

		''' <summary>
		''' Filling a NULL here writes 1900-01-01, which is then indistinguishable from a real start
		''' date except through this property.
		''' </summary>
		<XmlIgnore()> _
		Public Property EncaminhadoInicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.EncaminhadoInicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.EncaminhadoInicio)
				If Not value Then
					SetColumnValue(Columns.EncaminhadoInicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EncaminhadoInicio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Index 27. NULL reads as False.
		''' </summary>
		<XmlAttribute("EncaminhadoOrganismoEstatal")> _
		Public Property EncaminhadoOrganismoEstatal() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EncaminhadoOrganismoEstatal)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EncaminhadoOrganismoEstatal, value)
			End Set
		End Property

		''' <summary>
		''' False erases the column. True leaves any stored value and writes False only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property EncaminhadoOrganismoEstatalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EncaminhadoOrganismoEstatal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EncaminhadoOrganismoEstatal)
				If Not value Then
					SetColumnValue(Columns.EncaminhadoOrganismoEstatal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EncaminhadoOrganismoEstatal, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns 1900-01-01 for NULL. Compared with EncaminhadoInicio, two NULL columns read as
		''' equal dates.
		''' </summary>
		<XmlAttribute("EncaminhadoValidade")> _
		Public Property EncaminhadoValidade() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.EncaminhadoValidade)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.EncaminhadoValidade, value)
			End Set
		End Property

		''' <summary>
		''' True on NULL stores 1900-01-01. False stores Nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property EncaminhadoValidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.EncaminhadoValidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.EncaminhadoValidade)
				If Not value Then
					SetColumnValue(Columns.EncaminhadoValidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EncaminhadoValidade, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Index 29. NULL reads as False. EnsinoArtisticoSupletivo is a separate column read
		''' through its own property.
		''' </summary>
		<XmlAttribute("EnsinoArtisticoIntegrado")> _
		Public Property EnsinoArtisticoIntegrado() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EnsinoArtisticoIntegrado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EnsinoArtisticoIntegrado, value)
			End Set
		End Property

		''' <summary>
		''' Reports NULL versus stored for index 29. The setter follows the shared clear-or-fill
		''' rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property EnsinoArtisticoIntegradoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EnsinoArtisticoIntegrado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EnsinoArtisticoIntegrado)
				If Not value Then
					SetColumnValue(Columns.EnsinoArtisticoIntegrado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EnsinoArtisticoIntegrado, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer column among otherwise textual Escalao columns. NULL reads as 0.
		''' </summary>
		<XmlAttribute("EscalaoAbonoFamilia")> _
		Public Property EscalaoAbonoFamilia() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscalaoAbonoFamilia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.EscalaoAbonoFamilia, value)
			End Set
		End Property

		''' <summary>
		''' True on NULL writes 0. A caller reading EscalaoAbonoFamilia afterwards sees 0 either
		''' way, so only this property shows the change.
		''' </summary>
		<XmlIgnore()> _
		Public Property EscalaoAbonoFamiliaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.EscalaoAbonoFamilia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscalaoAbonoFamilia)
				If Not value Then
					SetColumnValue(Columns.EscalaoAbonoFamilia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EscalaoAbonoFamilia, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String, returned as GetColumnValue(Of String) gives it. There is no numeric conversion
		''' or default.
		''' </summary>
		<XmlAttribute("EscalaoAse")> _
		Public Property EscalaoAse() As String
			Get
				Return GetColumnValue(Of String)(Columns.EscalaoAse)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoAse, value)
			End Set
		End Property

		''' <summary>
		''' String over index 32, passed through unchanged.
		''' </summary>
		<XmlAttribute("EscalaoEIniciativas")> _
		Public Property EscalaoEIniciativas() As String
			Get
				Return GetColumnValue(Of String)(Columns.EscalaoEIniciativas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoEIniciativas, value)
			End Set
		End Property

		''' <summary>
		''' Index 33. NULL reads as False.
		''' </summary>
		<XmlAttribute("ExportaAlunoMISI")> _
		Public Property ExportaAlunoMISI() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportaAlunoMISI)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ExportaAlunoMISI, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this out of XML output. A NULL column therefore serializes as
		''' ExportaAlunoMISI="False".
		''' </summary>
		<XmlIgnore()> _
		Public Property ExportaAlunoMISIHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportaAlunoMISI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportaAlunoMISI)
				If Not value Then
					SetColumnValue(Columns.ExportaAlunoMISI, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ExportaAlunoMISI, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String over index 34, no HasValue companion.
		''' </summary>
		<XmlAttribute("Extra")> _
		Public Property Extra() As String
			Get
				Return GetColumnValue(Of String)(Columns.Extra)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Extra, value)
			End Set
		End Property

		''' <summary>
		''' Integer view of FK_AlineaAverbamento. NULL comes back as 0, so 0 from this getter can
		''' mean either a stored 0 or no value.
		''' </summary>
		<XmlAttribute("Fk_AlineaAverbamento")> _
		Public Property Fk_AlineaAverbamento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AlineaAverbamento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AlineaAverbamento, value)
			End Set
		End Property

		''' <summary>
		''' True on NULL stores 0. False stores Nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AlineaAverbamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AlineaAverbamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AlineaAverbamento)
				If Not value Then
					SetColumnValue(Columns.Fk_AlineaAverbamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AlineaAverbamento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL FK_Aluno reads as 0. The database column name is FK_Aluno, taken from
		''' Columns.Fk_Aluno.
		''' </summary>
		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Aluno, value)
			End Set
		End Property

		''' <summary>
		''' Worked case: a new record whose FK_Aluno was never set reads Fk_Aluno = 0 and
		''' Fk_AlunoHasValue = False. Assigning Fk_Aluno = 0 stores 0 and flips HasValue to True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 37. NULL reads as 0.
		''' </summary>
		<XmlAttribute("Fk_AnoNaTurma")> _
		Public Property Fk_AnoNaTurma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoNaTurma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AnoNaTurma, value)
			End Set
		End Property

		''' <summary>
		''' Clear with False. Fill a NULL with 0 using True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AnoNaTurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoNaTurma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoNaTurma)
				If Not value Then
					SetColumnValue(Columns.Fk_AnoNaTurma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AnoNaTurma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 38. NULL reads as 0, and the setter stores the given Integer.
		''' </summary>
		<XmlAttribute("Fk_EncarregadoEducacao")> _
		Public Property Fk_EncarregadoEducacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncarregadoEducacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EncarregadoEducacao, value)
			End Set
		End Property

		''' <summary>
		''' Getter tests the raw nullable. The setter never overwrites an existing number.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EncarregadoEducacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncarregadoEducacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncarregadoEducacao)
				If Not value Then
					SetColumnValue(Columns.Fk_EncarregadoEducacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EncarregadoEducacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 39. NULL reads as 0.
		''' </summary>
		<XmlAttribute("Fk_EscolaRegular")> _
		Public Property Fk_EscolaRegular() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaRegular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EscolaRegular, value)
			End Set
		End Property

		''' <summary>
		''' Same clear-or-fill-with-0 rule as the other Integer HasValue properties.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaRegularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaRegular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaRegular)
				If Not value Then
					SetColumnValue(Columns.Fk_EscolaRegular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EscolaRegular, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 40. NULL reads as 0. The Boolean NaoSujeitoAvaliacao is read separately, and
		''' neither property updates the other.
		''' </summary>
		<XmlAttribute("Fk_MotivoNaoSujeitoAvaliacao")> _
		Public Property Fk_MotivoNaoSujeitoAvaliacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoNaoSujeitoAvaliacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MotivoNaoSujeitoAvaliacao, value)
			End Set
		End Property

		''' <summary>
		''' True writes 0 only when the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MotivoNaoSujeitoAvaliacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoNaoSujeitoAvaliacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoNaoSujeitoAvaliacao)
				If Not value Then
					SetColumnValue(Columns.Fk_MotivoNaoSujeitoAvaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MotivoNaoSujeitoAvaliacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 41. NULL reads as 0.
		''' </summary>
		<XmlAttribute("Fk_Nivel")> _
		Public Property Fk_Nivel() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Nivel)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Nivel, value)
			End Set
		End Property

		''' <summary>
		''' False stores Nothing. True on a stored value is a no-op.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_NivelHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Nivel) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Nivel)
				If Not value Then
					SetColumnValue(Columns.Fk_Nivel, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Nivel, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 42. NULL reads as 0. DataSituacaoDaMatricula is not touched when this is set.
		''' </summary>
		<XmlAttribute("Fk_SituacaoDaMatricula")> _
		Public Property Fk_SituacaoDaMatricula() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoDaMatricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_SituacaoDaMatricula, value)
			End Set
		End Property

		''' <summary>
		''' Reports NULL versus stored for index 42, with the clear-or-fill-with-0 setter.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SituacaoDaMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoDaMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoDaMatricula)
				If Not value Then
					SetColumnValue(Columns.Fk_SituacaoDaMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_SituacaoDaMatricula, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 43. NULL reads as 0.
		''' </summary>
		<XmlAttribute("Fk_TipoContratoME")> _
		Public Property Fk_TipoContratoME() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoContratoME)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoContratoME, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL column writes 0. False clears.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TipoContratoMEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoContratoME) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoContratoME)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoContratoME, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoContratoME, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 44. NULL reads as 0.
		''' </summary>
		<XmlAttribute("Fk_TipoEnsino")> _
		Public Property Fk_TipoEnsino() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoEnsino, value)
			End Set
		End Property

		''' <summary>
		''' Getter is True whenever FK_TipoEnsino holds any number, 0 included.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TipoEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoEnsino, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 45, last of the alphabetical FK_ run. NULL reads as 0.
		''' </summary>
		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma, value)
			End Set
		End Property

		''' <summary>
		''' Clear with False. Fill a NULL with 0 using True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double column. The Integer literal 0 returned for NULL widens to 0.0, so callers always
		''' get a Double.
		''' </summary>
		<XmlAttribute("HorasActividade")> _
		Public Property HorasActividade() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasActividade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.HorasActividade, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL column writes the literal 0 through SetColumnValue. False clears the
		''' column.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorasActividadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.HorasActividade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasActividade)
				If Not value Then
					SetColumnValue(Columns.HorasActividade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasActividade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 47, Double. NULL reads as 0.0.
		''' </summary>
		<XmlAttribute("HorasApoio")> _
		Public Property HorasApoio() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasApoio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.HorasApoio, value)
			End Set
		End Property

		''' <summary>
		''' Same rule as HorasActividadeHasValue: fill a NULL with 0, or clear.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorasApoioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.HorasApoio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasApoio)
				If Not value Then
					SetColumnValue(Columns.HorasApoio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasApoio, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer, unlike the two Double Horas properties, so fractional hours cannot be stored
		''' here. NULL reads as 0.
		''' </summary>
		<XmlAttribute("HorasSPO")> _
		Public Property HorasSPO() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasSPO)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.HorasSPO, value)
			End Set
		End Property

		''' <summary>
		''' True on NULL stores 0. False stores Nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorasSPOHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.HorasSPO) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasSPO)
				If Not value Then
					SetColumnValue(Columns.HorasSPO, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasSPO, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 49. NULL reads as 0.
		''' </summary>
		<XmlAttribute("IDMatriculaMISI")> _
		Public Property IDMatriculaMISI() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDMatriculaMISI)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDMatriculaMISI, value)
			End Set
		End Property

		''' <summary>
		''' Only this property distinguishes a stored 0 from NULL for IDMatriculaMISI.
		''' </summary>
		<XmlIgnore()> _
		Public Property IDMatriculaMISIHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDMatriculaMISI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDMatriculaMISI)
				If Not value Then
					SetColumnValue(Columns.IDMatriculaMISI, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDMatriculaMISI, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String over index 50, passed through unchanged.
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
		''' Same 1900-01-01 fallback as CreatedOn. A NULL ModifiedOn and a stored 1900-01-01 read
		''' the same.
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
		''' True on NULL writes 1900-01-01. False clears.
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
		''' Index 52. NULL reads as False.
		''' </summary>
		<XmlAttribute("NaoSujeitoAvaliacao")> _
		Public Property NaoSujeitoAvaliacao() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NaoSujeitoAvaliacao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NaoSujeitoAvaliacao, value)
			End Set
		End Property

		''' <summary>
		''' Clear-or-fill-with-False rule, as for every Boolean HasValue property here.
		''' </summary>
		<XmlIgnore()> _
		Public Property NaoSujeitoAvaliacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NaoSujeitoAvaliacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NaoSujeitoAvaliacao)
				If Not value Then
					SetColumnValue(Columns.NaoSujeitoAvaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NaoSujeitoAvaliacao, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 53. NULL reads as 0.
		''' </summary>
		<XmlAttribute("NivelPIEF")> _
		Public Property NivelPIEF() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NivelPIEF)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NivelPIEF, value)
			End Set
		End Property

		''' <summary>
		''' Fill a NULL with 0 using True. Clear with False.
		''' </summary>
		<XmlIgnore()> _
		Public Property NivelPIEFHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NivelPIEF) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NivelPIEF)
				If Not value Then
					SetColumnValue(Columns.NivelPIEF, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NivelPIEF, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 54. NULL reads as 0, so rows with no value and rows numbered 0 look alike here.
		''' </summary>
		<XmlAttribute("NumeroOrdemTurma")> _
		Public Property NumeroOrdemTurma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroOrdemTurma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroOrdemTurma, value)
			End Set
		End Property

		''' <summary>
		''' Use this to tell those two cases apart, or to clear the column.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroOrdemTurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroOrdemTurma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroOrdemTurma)
				If Not value Then
					SetColumnValue(Columns.NumeroOrdemTurma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroOrdemTurma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String over index 55, with no HasValue companion.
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
		''' Exposed as String because the schema declares the column as DbType.String.
		''' </summary>
		<XmlAttribute("ReduzTurma")> _
		Public Property ReduzTurma() As String
			Get
				Return GetColumnValue(Of String)(Columns.ReduzTurma)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ReduzTurma, value)
			End Set
		End Property

		''' <summary>
		''' Index 57. NULL reads as False.
		''' </summary>
		<XmlAttribute("RepresentanteDosPais")> _
		Public Property RepresentanteDosPais() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RepresentanteDosPais)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RepresentanteDosPais, value)
			End Set
		End Property

		''' <summary>
		''' Same clear-or-fill rule. True on NULL stores False.
		''' </summary>
		<XmlIgnore()> _
		Public Property RepresentanteDosPaisHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RepresentanteDosPais) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RepresentanteDosPais)
				If Not value Then
					SetColumnValue(Columns.RepresentanteDosPais, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RepresentanteDosPais, False)
				End If
			End Set
		End Property

		''' <summary>
		''' The property and Columns field are spelled SubdelegadoTurma, but the value they use is
		''' the database name SubDelegadoTurma, so the lookup matches the schema. The XML attribute
		''' keeps the lower-case spelling.
		''' </summary>
		<XmlAttribute("SubdelegadoTurma")> _
		Public Property SubdelegadoTurma() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SubdelegadoTurma)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SubdelegadoTurma, value)
			End Set
		End Property

		''' <summary>
		''' Reports NULL versus stored for index 58. False clears and True fills a NULL with False.
		''' </summary>
		<XmlIgnore()> _
		Public Property SubdelegadoTurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SubdelegadoTurma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SubdelegadoTurma)
				If Not value Then
					SetColumnValue(Columns.SubdelegadoTurma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SubdelegadoTurma, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 59. NULL reads as False.
		''' </summary>
		<XmlAttribute("TemComputador")> _
		Public Property TemComputador() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemComputador)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemComputador, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so a NULL TemComputador serializes as False.
		''' </summary>
		<XmlIgnore()> _
		Public Property TemComputadorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemComputador) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemComputador)
				If Not value Then
					SetColumnValue(Columns.TemComputador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemComputador, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 60. NULL reads as False.
		''' </summary>
		<XmlAttribute("TemInternet")> _
		Public Property TemInternet() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemInternet)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemInternet, value)
			End Set
		End Property

		''' <summary>
		''' Clear with False. True writes False only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property TemInternetHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemInternet) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemInternet)
				If Not value Then
					SetColumnValue(Columns.TemInternet, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemInternet, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 61. NULL reads as False.
		''' </summary>
		<XmlAttribute("TrabalhadorEstudante")> _
		Public Property TrabalhadorEstudante() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TrabalhadorEstudante)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TrabalhadorEstudante, value)
			End Set
		End Property

		''' <summary>
		''' Getter checks the raw value. The setter never overwrites a stored True.
		''' </summary>
		<XmlIgnore()> _
		Public Property TrabalhadorEstudanteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TrabalhadorEstudante) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TrabalhadorEstudante)
				If Not value Then
					SetColumnValue(Columns.TrabalhadorEstudante, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TrabalhadorEstudante, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String over index 62, passed through unchanged.
		''' </summary>
		<XmlAttribute("TransitaExtenso")> _
		Public Property TransitaExtenso() As String
			Get
				Return GetColumnValue(Of String)(Columns.TransitaExtenso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TransitaExtenso, value)
			End Set
		End Property

		''' <summary>
		''' Index 63. NULL reads as False.
		''' </summary>
		<XmlAttribute("UsaTransporte")> _
		Public Property UsaTransporte() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaTransporte)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.UsaTransporte, value)
			End Set
		End Property

		''' <summary>
		''' Clear-or-fill-with-False rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property UsaTransporteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaTransporte) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaTransporte)
				If Not value Then
					SetColumnValue(Columns.UsaTransporte, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.UsaTransporte, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer over index 64. NULL reads as 0.
		''' </summary>
		<XmlAttribute("Zona")> _
		Public Property Zona() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Zona)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Zona, value)
			End Set
		End Property

		''' <summary>
		''' True on NULL stores 0. False stores Nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property ZonaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Zona) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Zona)
				If Not value Then
					SetColumnValue(Columns.Zona, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Zona, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 65, outside the alphabetical FK_ run but handled the same way: NULL reads as 0.
		''' </summary>
		<XmlAttribute("Fk_AnoRegular")> _
		Public Property Fk_AnoRegular() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoRegular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AnoRegular, value)
			End Set
		End Property

		''' <summary>
		''' Same clear-or-fill-with-0 rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AnoRegularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoRegular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoRegular)
				If Not value Then
					SetColumnValue(Columns.Fk_AnoRegular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AnoRegular, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 66. NULL reads as 0.
		''' </summary>
		<XmlAttribute("Fk_Instrumento")> _
		Public Property Fk_Instrumento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Instrumento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Instrumento, value)
			End Set
		End Property

		''' <summary>
		''' Only this property distinguishes a NULL FK_Instrumento from a stored 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_InstrumentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Instrumento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Instrumento)
				If Not value Then
					SetColumnValue(Columns.Fk_Instrumento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Instrumento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String over index 67.
		''' </summary>
		<XmlAttribute("TurmaRegular")> _
		Public Property TurmaRegular() As String
			Get
				Return GetColumnValue(Of String)(Columns.TurmaRegular)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TurmaRegular, value)
			End Set
		End Property

		''' <summary>
		''' DateTime with the 1900-01-01 fallback for NULL.
		''' </summary>
		<XmlAttribute("DataAlteracaoEscalao")> _
		Public Property DataAlteracaoEscalao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAlteracaoEscalao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataAlteracaoEscalao, value)
			End Set
		End Property

		''' <summary>
		''' True on NULL stores 1900-01-01. False clears. An existing date is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataAlteracaoEscalaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAlteracaoEscalao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAlteracaoEscalao)
				If Not value Then
					SetColumnValue(Columns.DataAlteracaoEscalao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataAlteracaoEscalao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Index 69. NULL reads as False.
		''' </summary>
		<XmlAttribute("Aaaf")> _
		Public Property Aaaf() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Aaaf)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Aaaf, value)
			End Set
		End Property

		''' <summary>
		''' Clear-or-fill-with-False rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property AaafHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Aaaf) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Aaaf)
				If Not value Then
					SetColumnValue(Columns.Aaaf, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Aaaf, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 70. NULL reads as False.
		''' </summary>
		<XmlAttribute("Caf")> _
		Public Property Caf() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Caf)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Caf, value)
			End Set
		End Property

		''' <summary>
		''' Getter tests for NULL only. The setter follows the shared rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property CafHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Caf) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Caf)
				If Not value Then
					SetColumnValue(Columns.Caf, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Caf, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 71. NULL reads as False. EnsinoArtisticoIntegrado is a separate column.
		''' </summary>
		<XmlAttribute("EnsinoArtisticoSupletivo")> _
		Public Property EnsinoArtisticoSupletivo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EnsinoArtisticoSupletivo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EnsinoArtisticoSupletivo, value)
			End Set
		End Property

		''' <summary>
		''' False clears. True fills a NULL with False.
		''' </summary>
		<XmlIgnore()> _
		Public Property EnsinoArtisticoSupletivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EnsinoArtisticoSupletivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EnsinoArtisticoSupletivo)
				If Not value Then
					SetColumnValue(Columns.EnsinoArtisticoSupletivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EnsinoArtisticoSupletivo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String over index 72, no fallback.
		''' </summary>
		<XmlAttribute("EscalaoAlternativo1")> _
		Public Property EscalaoAlternativo1() As String
			Get
				Return GetColumnValue(Of String)(Columns.EscalaoAlternativo1)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoAlternativo1, value)
			End Set
		End Property

		''' <summary>
		''' String over index 73, the last column in the schema.
		''' </summary>
		<XmlAttribute("EscalaoAlternativo2")> _
		Public Property EscalaoAlternativo2() As String
			Get
				Return GetColumnValue(Of String)(Columns.EscalaoAlternativo2)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoAlternativo2, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed accessors fetch columns by position, not by name. Each index must equal the order
		''' of the blocks in GetTableSchema, and going through Schema ensures the columns exist
		''' before indexing.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Columns(1), the second block added.
		''' </summary>
		Public Shared ReadOnly Property AbandonouApoioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Columns(2).
		''' </summary>
		Public Shared ReadOnly Property ActividadeOrientacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Columns(3).
		''' </summary>
		Public Shared ReadOnly Property AdmitidoExameCasosEspeciaisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Columns(4).
		''' </summary>
		Public Shared ReadOnly Property AecColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Columns(5).
		''' </summary>
		Public Shared ReadOnly Property AlunoComEnsinoArticuladoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Columns(6).
		''' </summary>
		Public Shared ReadOnly Property AlunoComNEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Columns(7).
		''' </summary>
		Public Shared ReadOnly Property AlunoPIEFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Columns(8), first of the AutorizaSair group.
		''' </summary>
		Public Shared ReadOnly Property AutorizaSairAcompanhadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Columns(9).
		''' </summary>
		Public Shared ReadOnly Property AutorizaSairAlmocoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Columns(10).
		''' </summary>
		Public Shared ReadOnly Property AutorizaSairFurosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Columns(11).
		''' </summary>
		Public Shared ReadOnly Property AutorizaSairIntervalosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Columns(12).
		''' </summary>
		Public Shared ReadOnly Property AutorizaSairLivreColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Columns(13), last of the AutorizaSair group.
		''' </summary>
		Public Shared ReadOnly Property AutorizaSairTempoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Columns(14), the first String column.
		''' </summary>
		Public Shared ReadOnly Property CapitacaoAgregadoFamiliarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		''' <summary>
		''' Columns(15).
		''' </summary>
		Public Shared ReadOnly Property CeiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		''' <summary>
		''' Columns(16).
		''' </summary>
		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		''' <summary>
		''' Columns(17).
		''' </summary>
		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		''' <summary>
		''' Columns(18).
		''' </summary>
		Public Shared ReadOnly Property CurriculoAlternativoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		''' <summary>
		''' Columns(19), first of the four consecutive DateTime columns.
		''' </summary>
		Public Shared ReadOnly Property DataConclusaoPIEFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		''' <summary>
		''' Columns(20).
		''' </summary>
		Public Shared ReadOnly Property DataInicioContratoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		''' <summary>
		''' Columns(21).
		''' </summary>
		Public Shared ReadOnly Property DataMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		''' <summary>
		''' Columns(22).
		''' </summary>
		Public Shared ReadOnly Property DataSituacaoDaMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		''' <summary>
		''' Columns(23).
		''' </summary>
		Public Shared ReadOnly Property DelegadoTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		''' <summary>
		''' Columns(24).
		''' </summary>
		Public Shared ReadOnly Property Despacho50_2005Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		''' <summary>
		''' Columns(25).
		''' </summary>
		Public Shared ReadOnly Property EncaminhadoEncEdcColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		''' <summary>
		''' Columns(26).
		''' </summary>
		Public Shared ReadOnly Property EncaminhadoInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		''' <summary>
		''' Columns(27).
		''' </summary>
		Public Shared ReadOnly Property EncaminhadoOrganismoEstatalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		''' <summary>
		''' Columns(28).
		''' </summary>
		Public Shared ReadOnly Property EncaminhadoValidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		''' <summary>
		''' Columns(29).
		''' </summary>
		Public Shared ReadOnly Property EnsinoArtisticoIntegradoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		''' <summary>
		''' Columns(30).
		''' </summary>
		Public Shared ReadOnly Property EscalaoAbonoFamiliaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		''' <summary>
		''' Columns(31).
		''' </summary>
		Public Shared ReadOnly Property EscalaoAseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(31)
			End Get
		End Property

		''' <summary>
		''' Columns(32).
		''' </summary>
		Public Shared ReadOnly Property EscalaoEIniciativasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(32)
			End Get
		End Property

		''' <summary>
		''' Columns(33).
		''' </summary>
		Public Shared ReadOnly Property ExportaAlunoMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(33)
			End Get
		End Property

		''' <summary>
		''' Columns(34).
		''' </summary>
		Public Shared ReadOnly Property ExtraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(34)
			End Get
		End Property

		''' <summary>
		''' Columns(35), first of the FK_ run that ends at 45.
		''' </summary>
		Public Shared ReadOnly Property Fk_AlineaAverbamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(35)
			End Get
		End Property

		''' <summary>
		''' Columns(36).
		''' </summary>
		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(36)
			End Get
		End Property

		''' <summary>
		''' Columns(37).
		''' </summary>
		Public Shared ReadOnly Property Fk_AnoNaTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(37)
			End Get
		End Property

		''' <summary>
		''' Columns(38).
		''' </summary>
		Public Shared ReadOnly Property Fk_EncarregadoEducacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(38)
			End Get
		End Property

		''' <summary>
		''' Columns(39).
		''' </summary>
		Public Shared ReadOnly Property Fk_EscolaRegularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(39)
			End Get
		End Property

		''' <summary>
		''' Columns(40).
		''' </summary>
		Public Shared ReadOnly Property Fk_MotivoNaoSujeitoAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(40)
			End Get
		End Property

		''' <summary>
		''' Columns(41).
		''' </summary>
		Public Shared ReadOnly Property Fk_NivelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(41)
			End Get
		End Property

		''' <summary>
		''' Columns(42).
		''' </summary>
		Public Shared ReadOnly Property Fk_SituacaoDaMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(42)
			End Get
		End Property

		''' <summary>
		''' Columns(43).
		''' </summary>
		Public Shared ReadOnly Property Fk_TipoContratoMEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(43)
			End Get
		End Property

		''' <summary>
		''' Columns(44).
		''' </summary>
		Public Shared ReadOnly Property Fk_TipoEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(44)
			End Get
		End Property

		''' <summary>
		''' Columns(45), last of the alphabetical FK_ run.
		''' </summary>
		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(45)
			End Get
		End Property

		''' <summary>
		''' Columns(46).
		''' </summary>
		Public Shared ReadOnly Property HorasActividadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(46)
			End Get
		End Property

		''' <summary>
		''' Columns(47).
		''' </summary>
		Public Shared ReadOnly Property HorasApoioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(47)
			End Get
		End Property

		''' <summary>
		''' Columns(48).
		''' </summary>
		Public Shared ReadOnly Property HorasSPOColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(48)
			End Get
		End Property

		''' <summary>
		''' Columns(49).
		''' </summary>
		Public Shared ReadOnly Property IDMatriculaMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(49)
			End Get
		End Property

		''' <summary>
		''' Columns(50).
		''' </summary>
		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(50)
			End Get
		End Property

		''' <summary>
		''' Columns(51).
		''' </summary>
		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(51)
			End Get
		End Property

		''' <summary>
		''' Columns(52).
		''' </summary>
		Public Shared ReadOnly Property NaoSujeitoAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(52)
			End Get
		End Property

		''' <summary>
		''' Columns(53).
		''' </summary>
		Public Shared ReadOnly Property NivelPIEFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(53)
			End Get
		End Property

		''' <summary>
		''' Columns(54).
		''' </summary>
		Public Shared ReadOnly Property NumeroOrdemTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(54)
			End Get
		End Property

		''' <summary>
		''' Columns(55).
		''' </summary>
		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(55)
			End Get
		End Property

		''' <summary>
		''' Columns(56).
		''' </summary>
		Public Shared ReadOnly Property ReduzTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(56)
			End Get
		End Property

		''' <summary>
		''' Columns(57).
		''' </summary>
		Public Shared ReadOnly Property RepresentanteDosPaisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(57)
			End Get
		End Property

		''' <summary>
		''' Columns(58), the column named SubDelegadoTurma in the database.
		''' </summary>
		Public Shared ReadOnly Property SubdelegadoTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(58)
			End Get
		End Property

		''' <summary>
		''' Columns(59).
		''' </summary>
		Public Shared ReadOnly Property TemComputadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(59)
			End Get
		End Property

		''' <summary>
		''' Columns(60).
		''' </summary>
		Public Shared ReadOnly Property TemInternetColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(60)
			End Get
		End Property

		''' <summary>
		''' Columns(61).
		''' </summary>
		Public Shared ReadOnly Property TrabalhadorEstudanteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(61)
			End Get
		End Property

		''' <summary>
		''' Columns(62).
		''' </summary>
		Public Shared ReadOnly Property TransitaExtensoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(62)
			End Get
		End Property

		''' <summary>
		''' Columns(63).
		''' </summary>
		Public Shared ReadOnly Property UsaTransporteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(63)
			End Get
		End Property

		''' <summary>
		''' Columns(64), the last alphabetical column.
		''' </summary>
		Public Shared ReadOnly Property ZonaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(64)
			End Get
		End Property

		''' <summary>
		''' Columns(65), first of the nine columns appended after Zona.
		''' </summary>
		Public Shared ReadOnly Property Fk_AnoRegularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(65)
			End Get
		End Property

		''' <summary>
		''' Columns(66).
		''' </summary>
		Public Shared ReadOnly Property Fk_InstrumentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(66)
			End Get
		End Property

		''' <summary>
		''' Columns(67).
		''' </summary>
		Public Shared ReadOnly Property TurmaRegularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(67)
			End Get
		End Property

		''' <summary>
		''' Columns(68).
		''' </summary>
		Public Shared ReadOnly Property DataAlteracaoEscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(68)
			End Get
		End Property

		''' <summary>
		''' Columns(69).
		''' </summary>
		Public Shared ReadOnly Property AaafColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(69)
			End Get
		End Property

		''' <summary>
		''' Columns(70).
		''' </summary>
		Public Shared ReadOnly Property CafColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(70)
			End Get
		End Property

		''' <summary>
		''' Columns(71).
		''' </summary>
		Public Shared ReadOnly Property EnsinoArtisticoSupletivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(71)
			End Get
		End Property

		''' <summary>
		''' Columns(72).
		''' </summary>
		Public Shared ReadOnly Property EscalaoAlternativo1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(72)
			End Get
		End Property

		''' <summary>
		''' Columns(73), the highest valid index. A higher one would fall outside the 74 columns
		''' added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property EscalaoAlternativo2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(73)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names held as shared strings, used as the key by every GetColumnValue
		''' and SetColumnValue call above. Each value must equal a ColumnName set in GetTableSchema.
		''' Field names follow the property spelling, while values follow the database spelling, for
		''' example Fk_Aluno holds "FK_Aluno".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member. This field meets
			''' that rule and is not read anywhere in the class.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Value uses upper-case PK as in the schema, while the field and property use Pk_.
			''' </summary>
			Public Shared Pk_Matricula As String = "PK_Matricula"
			''' <summary>
			''' These are Public Shared fields rather than constants, so assigning a different
			''' string to one at run time would change the column every property using it reads and
			''' writes.
			''' </summary>
			Public Shared AbandonouApoio As String = "AbandonouApoio"
			Public Shared ActividadeOrientacao As String = "ActividadeOrientacao"
			Public Shared AdmitidoExameCasosEspeciais As String = "AdmitidoExameCasosEspeciais"
			Public Shared Aec As String = "Aec"
			Public Shared AlunoComEnsinoArticulado As String = "AlunoComEnsinoArticulado"
			Public Shared AlunoComNEE As String = "AlunoComNEE"
			Public Shared AlunoPIEF As String = "AlunoPIEF"
			Public Shared AutorizaSairAcompanhado As String = "AutorizaSairAcompanhado"
			Public Shared AutorizaSairAlmoco As String = "AutorizaSairAlmoco"
			Public Shared AutorizaSairFuros As String = "AutorizaSairFuros"
			Public Shared AutorizaSairIntervalos As String = "AutorizaSairIntervalos"
			Public Shared AutorizaSairLivre As String = "AutorizaSairLivre"
			Public Shared AutorizaSairTempo As String = "AutorizaSairTempo"
			Public Shared CapitacaoAgregadoFamiliar As String = "CapitacaoAgregadoFamiliar"
			Public Shared Cei As String = "Cei"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared CurriculoAlternativo As String = "CurriculoAlternativo"
			Public Shared DataConclusaoPIEF As String = "DataConclusaoPIEF"
			Public Shared DataInicioContrato As String = "DataInicioContrato"
			Public Shared DataMatricula As String = "DataMatricula"
			Public Shared DataSituacaoDaMatricula As String = "DataSituacaoDaMatricula"
			Public Shared DelegadoTurma As String = "DelegadoTurma"
			''' <summary>
			''' The value repeats the database column name exactly, digits and underscore included.
			''' </summary>
			Public Shared Despacho50_2005 As String = "Despacho50_2005"
			Public Shared EncaminhadoEncEdc As String = "EncaminhadoEncEdc"
			Public Shared EncaminhadoInicio As String = "EncaminhadoInicio"
			Public Shared EncaminhadoOrganismoEstatal As String = "EncaminhadoOrganismoEstatal"
			Public Shared EncaminhadoValidade As String = "EncaminhadoValidade"
			Public Shared EnsinoArtisticoIntegrado As String = "EnsinoArtisticoIntegrado"
			Public Shared EscalaoAbonoFamilia As String = "EscalaoAbonoFamilia"
			Public Shared EscalaoAse As String = "EscalaoAse"
			Public Shared EscalaoEIniciativas As String = "EscalaoEIniciativas"
			Public Shared ExportaAlunoMISI As String = "ExportaAlunoMISI"
			Public Shared Extra As String = "Extra"
			''' <summary>
			''' First of the Fk_ fields whose values keep the database's upper-case FK_ prefix.
			''' </summary>
			Public Shared Fk_AlineaAverbamento As String = "FK_AlineaAverbamento"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_AnoNaTurma As String = "FK_AnoNaTurma"
			Public Shared Fk_EncarregadoEducacao As String = "FK_EncarregadoEducacao"
			Public Shared Fk_EscolaRegular As String = "FK_EscolaRegular"
			Public Shared Fk_MotivoNaoSujeitoAvaliacao As String = "FK_MotivoNaoSujeitoAvaliacao"
			Public Shared Fk_Nivel As String = "FK_Nivel"
			Public Shared Fk_SituacaoDaMatricula As String = "FK_SituacaoDaMatricula"
			Public Shared Fk_TipoContratoME As String = "FK_TipoContratoME"
			Public Shared Fk_TipoEnsino As String = "FK_TipoEnsino"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared HorasActividade As String = "HorasActividade"
			Public Shared HorasApoio As String = "HorasApoio"
			Public Shared HorasSPO As String = "HorasSPO"
			Public Shared IDMatriculaMISI As String = "IDMatriculaMISI"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared NaoSujeitoAvaliacao As String = "NaoSujeitoAvaliacao"
			Public Shared NivelPIEF As String = "NivelPIEF"
			Public Shared NumeroOrdemTurma As String = "NumeroOrdemTurma"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared ReduzTurma As String = "ReduzTurma"
			Public Shared RepresentanteDosPais As String = "RepresentanteDosPais"
			''' <summary>
			''' The value is "SubDelegadoTurma", matching the schema's capital D even though the
			''' field is named SubdelegadoTurma. Lookups use the value, so the field name need not
			''' match as long as this string agrees with GetTableSchema.
			''' </summary>
			Public Shared SubdelegadoTurma As String = "SubDelegadoTurma"
			Public Shared TemComputador As String = "TemComputador"
			Public Shared TemInternet As String = "TemInternet"
			Public Shared TrabalhadorEstudante As String = "TrabalhadorEstudante"
			Public Shared TransitaExtenso As String = "TransitaExtenso"
			Public Shared UsaTransporte As String = "UsaTransporte"
			Public Shared Zona As String = "Zona"
			''' <summary>
			''' Values for the nine columns added after Zona follow the same rule: each equals the
			''' ColumnName given in its schema block.
			''' </summary>
			Public Shared Fk_AnoRegular As String = "FK_AnoRegular"
			Public Shared Fk_Instrumento As String = "FK_Instrumento"
			Public Shared TurmaRegular As String = "TurmaRegular"
			Public Shared DataAlteracaoEscalao As String = "DataAlteracaoEscalao"
			Public Shared Aaaf As String = "Aaaf"
			Public Shared Caf As String = "Caf"
			Public Shared EnsinoArtisticoSupletivo As String = "EnsinoArtisticoSupletivo"
			Public Shared EscalaoAlternativo1 As String = "EscalaoAlternativo1"
			Public Shared EscalaoAlternativo2 As String = "EscalaoAlternativo2"
		End Structure
#End Region
	End Class
End Namespace
