Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Matricula table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Matricula
		Inherits ActiveRecord(Of Matricula)

#Region ".ctors and Default Settings"
		''' <summary>
		''' New-record constructor: the schema must exist before any column value can be read or
		''' written, so SetSQLProps runs first, then InitSetDefaults fills the columns through the
		''' base SetDefaults, and MarkNew comes last so that a later save of this instance inserts a
		''' row rather than updating one.
		''' </summary>
		Public Sub New()
			' Cheap after the first call in the process, because GetTableSchema returns at once
			' when IsSchemaInitialized is already True.
			SetSQLProps()
			InitSetDefaults()
			' Marking the record new after the defaults are set means the default values become
			' part of the insert; PK_Matricula is AutoIncrement, so its value comes from the
			' database.
			MarkNew()
		End Sub

		''' <summary>
		''' New-record constructor that skips InitSetDefaults. With useDatabaseDefaults True the
		''' base ForceDefaults is applied; with False the columns keep whatever state SetSQLProps
		''' leaves them in. Either way MarkNew makes the next save an insert.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			' The only branch in the constructors; passing False gives a record with no defaults
			' applied at all.
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Thin wrapper over the base SetDefaults, called by the parameterless, key and
		''' column/value constructors, so all three start from the same default state before any
		''' load.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Existing-record constructor: defaults are applied first and then overwritten by whatever
		''' LoadByKey reads for the row whose primary key, PK_Matricula, equals keyID.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			' keyID is typed Object, so its type is not checked at compile time; it is passed to
			' LoadByKey as given, and the primary key is the Int32 column PK_Matricula.
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a single column and value. columnName must be a database column name, so pass a
		''' member of the Columns structure (for example Columns.Fk_Aluno, which holds "FK_Aluno")
		''' rather than a property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			' As in the key constructor, values loaded here replace the defaults set on the line
			' above.
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared so that the shared Schema property can call it without an instance; every
		''' constructor and Schema route through here, and the guard in GetTableSchema makes repeat
		''' calls return without rebuilding.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Shared table definition used by the typed column accessors, CreateQuery and outside
		''' query code; MISIService, for instance, joins LinhaMatricula to this table through
		''' Matricula.Pk_MatriculaColumn. The schema is built on first use, so it works before any
		''' Matricula has been constructed.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' BaseSchema stays Nothing until GetTableSchema assigns it at the very end of the
				' build, so this test triggers the build on first access.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				' After the build this is the same schema object that GetTableSchema registered
				' with the provider.
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Builds the in-memory description of dbo.M_Matricula, one TableColumn per database
		''' column, then publishes it. The order of the Columns.Add calls fixes the indexes used by
		''' the typed column accessors further down: PK_Matricula is 0 and DataAlteracaoEscalao is
		''' 54. Inserting, removing or reordering a column here shifts every later index and makes
		''' those accessors return the wrong column.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' Skips the whole build once the schema is initialized, which is what makes
			' SetSQLProps safe to call from every constructor.
			If Not IsSchemaInitialized Then
				' Provider "SubSonicProvider" is the same one whose DefaultConnectionString
				' MISIService uses for its raw SQL, so the ActiveRecord queries and the
				' hand-written SQL reach the same database.
				Dim schema As New TableSchema.Table("M_Matricula", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				' An empty collection is created first; each column below is appended to it in
				' turn.
				schema.Columns = New TableSchema.TableColumnCollection()
				' Queries built from this schema qualify the table with the dbo schema.
				schema.SchemaName = "dbo"

				' The only column in this schema flagged both IsPrimaryKey and AutoIncrement, so
				' it is the key LoadByKey matches and the value the database assigns when a new
				' record is inserted.
				Dim colvarPk_Matricula As New TableSchema.TableColumn(schema)
				colvarPk_Matricula.ColumnName = "PK_Matricula"
				colvarPk_Matricula.DataType = DbType.Int32
				colvarPk_Matricula.MaxLength = 0
				' AutoIncrement True means the insert leaves this column to the database.
				colvarPk_Matricula.AutoIncrement = True
				colvarPk_Matricula.IsNullable = False
				colvarPk_Matricula.IsPrimaryKey = True
				colvarPk_Matricula.IsForeignKey = False
				colvarPk_Matricula.IsReadOnly = False
				schema.Columns.Add(colvarPk_Matricula)

				' First of many nullable bit columns. MaxLength is 0 for every non-string type in
				' this schema; the Boolean property for each such column maps NULL to False.
				Dim colvarAlunoCEI As New TableSchema.TableColumn(schema)
				colvarAlunoCEI.ColumnName = "AlunoCEI"
				colvarAlunoCEI.DataType = DbType.Boolean
				colvarAlunoCEI.MaxLength = 0
				colvarAlunoCEI.AutoIncrement = False
				colvarAlunoCEI.IsNullable = True
				colvarAlunoCEI.IsPrimaryKey = False
				colvarAlunoCEI.IsForeignKey = False
				colvarAlunoCEI.IsReadOnly = False
				schema.Columns.Add(colvarAlunoCEI)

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

				' The database spells this column CodigoMISI_NEE, while the property and the
				' Columns field use CodigoMISI_Nee; string lookups must use the value held in
				' Columns.CodigoMISI_Nee.
				Dim colvarCodigoMISI_Nee As New TableSchema.TableColumn(schema)
				colvarCodigoMISI_Nee.ColumnName = "CodigoMISI_NEE"
				colvarCodigoMISI_Nee.DataType = DbType.Int32
				colvarCodigoMISI_Nee.MaxLength = 0
				colvarCodigoMISI_Nee.AutoIncrement = False
				colvarCodigoMISI_Nee.IsNullable = True
				colvarCodigoMISI_Nee.IsPrimaryKey = False
				colvarCodigoMISI_Nee.IsForeignKey = False
				colvarCodigoMISI_Nee.IsReadOnly = False
				schema.Columns.Add(colvarCodigoMISI_Nee)

				' Nullable DateTime; the DateTime properties for such columns show NULL as 1
				' January 1900.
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

				' MISIService reads this column straight from the database with a Max aggregate
				' aliased "DataCriacao" and uses it as the date of the attending situation.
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

				' Nullable DateTime with the same 1900 sentinel rule as the other date columns.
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

				' Nullable Int32; the matching property reads NULL as 0.
				Dim colvarEncarregadoEducacao As New TableSchema.TableColumn(schema)
				colvarEncarregadoEducacao.ColumnName = "EncarregadoEducacao"
				colvarEncarregadoEducacao.DataType = DbType.Int32
				colvarEncarregadoEducacao.MaxLength = 0
				colvarEncarregadoEducacao.AutoIncrement = False
				colvarEncarregadoEducacao.IsNullable = True
				colvarEncarregadoEducacao.IsPrimaryKey = False
				colvarEncarregadoEducacao.IsForeignKey = False
				colvarEncarregadoEducacao.IsReadOnly = False
				schema.Columns.Add(colvarEncarregadoEducacao)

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

				' String column declared with MaxLength 0, as are most string columns here; only
				' Extra (8000), Encaminhamento_Cooperacao, EscalaoEIniciativas, Grau_Patrocinio
				' (50 each) and EscolaEnsinoRegular_Patrocinio (255) carry a length.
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

				' The longest declared string column in this schema, at 8000.
				Dim colvarExtra As New TableSchema.TableColumn(schema)
				colvarExtra.ColumnName = "Extra"
				colvarExtra.DataType = DbType.String
				colvarExtra.MaxLength = 8000
				colvarExtra.AutoIncrement = False
				colvarExtra.IsNullable = True
				colvarExtra.IsPrimaryKey = False
				colvarExtra.IsForeignKey = False
				colvarExtra.IsReadOnly = False
				schema.Columns.Add(colvarExtra)

				' Not flagged as a foreign key, so no ForeignKeyTableName is recorded for it;
				' MISIService groups on it as "FK_Aluno" and reads it to build a
				' DALIDENT.IdentAluno.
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

				' The only column in this schema flagged IsForeignKey, with its referenced table,
				' D_Averbamento, recorded on the next lines.
				Dim colvarFk_Averbamento As New TableSchema.TableColumn(schema)
				colvarFk_Averbamento.ColumnName = "FK_Averbamento"
				colvarFk_Averbamento.DataType = DbType.Int32
				colvarFk_Averbamento.MaxLength = 0
				colvarFk_Averbamento.AutoIncrement = False
				colvarFk_Averbamento.IsNullable = True
				colvarFk_Averbamento.IsPrimaryKey = False
				colvarFk_Averbamento.IsForeignKey = True
				colvarFk_Averbamento.IsReadOnly = False
				' ForeignKeyTableName is set only for this column; every other column leaves it
				' unset.
				colvarFk_Averbamento.ForeignKeyTableName = "D_Averbamento"
				schema.Columns.Add(colvarFk_Averbamento)

				' Nullable Int32 and not flagged as a foreign key. MISIService derives the MISI
				' situation from LinhaMatricula.Fk_SituacaoMatricula on the enrolment lines, not
				' from this column.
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

				' String column with no declared length and no HasValue companion on its property.
				Dim colvarHabilitacaoPrincipalSeNecessario As New TableSchema.TableColumn(schema)
				colvarHabilitacaoPrincipalSeNecessario.ColumnName = "HabilitacaoPrincipalSeNecessario"
				colvarHabilitacaoPrincipalSeNecessario.DataType = DbType.String
				colvarHabilitacaoPrincipalSeNecessario.MaxLength = 0
				colvarHabilitacaoPrincipalSeNecessario.AutoIncrement = False
				colvarHabilitacaoPrincipalSeNecessario.IsNullable = True
				colvarHabilitacaoPrincipalSeNecessario.IsPrimaryKey = False
				colvarHabilitacaoPrincipalSeNecessario.IsForeignKey = False
				colvarHabilitacaoPrincipalSeNecessario.IsReadOnly = False
				schema.Columns.Add(colvarHabilitacaoPrincipalSeNecessario)

				' Nullable bit; read through MatriculaActiva, where NULL and False look the same.
				Dim colvarMatriculaActiva As New TableSchema.TableColumn(schema)
				colvarMatriculaActiva.ColumnName = "MatriculaActiva"
				colvarMatriculaActiva.DataType = DbType.Boolean
				colvarMatriculaActiva.MaxLength = 0
				colvarMatriculaActiva.AutoIncrement = False
				colvarMatriculaActiva.IsNullable = True
				colvarMatriculaActiva.IsPrimaryKey = False
				colvarMatriculaActiva.IsForeignKey = False
				colvarMatriculaActiva.IsReadOnly = False
				schema.Columns.Add(colvarMatriculaActiva)

				' Audit-style DateTime kept as a plain nullable column; nothing in this class
				' fills it automatically.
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

				Dim colvarRepresentantePais As New TableSchema.TableColumn(schema)
				colvarRepresentantePais.ColumnName = "RepresentantePais"
				colvarRepresentantePais.DataType = DbType.Boolean
				colvarRepresentantePais.MaxLength = 0
				colvarRepresentantePais.AutoIncrement = False
				colvarRepresentantePais.IsNullable = True
				colvarRepresentantePais.IsPrimaryKey = False
				colvarRepresentantePais.IsForeignKey = False
				colvarRepresentantePais.IsReadOnly = False
				schema.Columns.Add(colvarRepresentantePais)

				Dim colvarSubDelegadoTurma As New TableSchema.TableColumn(schema)
				colvarSubDelegadoTurma.ColumnName = "SubDelegadoTurma"
				colvarSubDelegadoTurma.DataType = DbType.Boolean
				colvarSubDelegadoTurma.MaxLength = 0
				colvarSubDelegadoTurma.AutoIncrement = False
				colvarSubDelegadoTurma.IsNullable = True
				colvarSubDelegadoTurma.IsPrimaryKey = False
				colvarSubDelegadoTurma.IsForeignKey = False
				colvarSubDelegadoTurma.IsReadOnly = False
				schema.Columns.Add(colvarSubDelegadoTurma)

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

				' Nullable float column, exposed as Double with NULL read as 0.
				Dim colvarCapitacao_Desenvolvimento As New TableSchema.TableColumn(schema)
				colvarCapitacao_Desenvolvimento.ColumnName = "Capitacao_Desenvolvimento"
				colvarCapitacao_Desenvolvimento.DataType = DbType.Double
				colvarCapitacao_Desenvolvimento.MaxLength = 0
				colvarCapitacao_Desenvolvimento.AutoIncrement = False
				colvarCapitacao_Desenvolvimento.IsNullable = True
				colvarCapitacao_Desenvolvimento.IsPrimaryKey = False
				colvarCapitacao_Desenvolvimento.IsForeignKey = False
				colvarCapitacao_Desenvolvimento.IsReadOnly = False
				schema.Columns.Add(colvarCapitacao_Desenvolvimento)

				' String column paired with ModifiedBy further down; neither has a declared
				' length.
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

				' Int32 column, read as 0 when NULL, like every other Int32 property except the
				' non-nullable key.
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

				' String limited to 50 in the schema, the same length as EscalaoEIniciativas and
				' Grau_Patrocinio.
				Dim colvarEncaminhamento_Cooperacao As New TableSchema.TableColumn(schema)
				colvarEncaminhamento_Cooperacao.ColumnName = "Encaminhamento_Cooperacao"
				colvarEncaminhamento_Cooperacao.DataType = DbType.String
				colvarEncaminhamento_Cooperacao.MaxLength = 50
				colvarEncaminhamento_Cooperacao.AutoIncrement = False
				colvarEncaminhamento_Cooperacao.IsNullable = True
				colvarEncaminhamento_Cooperacao.IsPrimaryKey = False
				colvarEncaminhamento_Cooperacao.IsForeignKey = False
				colvarEncaminhamento_Cooperacao.IsReadOnly = False
				schema.Columns.Add(colvarEncaminhamento_Cooperacao)

				Dim colvarEscalaoEIniciativas As New TableSchema.TableColumn(schema)
				colvarEscalaoEIniciativas.ColumnName = "EscalaoEIniciativas"
				colvarEscalaoEIniciativas.DataType = DbType.String
				colvarEscalaoEIniciativas.MaxLength = 50
				colvarEscalaoEIniciativas.AutoIncrement = False
				colvarEscalaoEIniciativas.IsNullable = True
				colvarEscalaoEIniciativas.IsPrimaryKey = False
				colvarEscalaoEIniciativas.IsForeignKey = False
				colvarEscalaoEIniciativas.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoEIniciativas)

				' String declared with length 255, the only column of that size in this schema.
				Dim colvarEscolaEnsinoRegular_Patrocinio As New TableSchema.TableColumn(schema)
				colvarEscolaEnsinoRegular_Patrocinio.ColumnName = "EscolaEnsinoRegular_Patrocinio"
				colvarEscolaEnsinoRegular_Patrocinio.DataType = DbType.String
				colvarEscolaEnsinoRegular_Patrocinio.MaxLength = 255
				colvarEscolaEnsinoRegular_Patrocinio.AutoIncrement = False
				colvarEscolaEnsinoRegular_Patrocinio.IsNullable = True
				colvarEscolaEnsinoRegular_Patrocinio.IsPrimaryKey = False
				colvarEscolaEnsinoRegular_Patrocinio.IsForeignKey = False
				colvarEscolaEnsinoRegular_Patrocinio.IsReadOnly = False
				schema.Columns.Add(colvarEscolaEnsinoRegular_Patrocinio)

				' Nullable bit flag read through ExportarMISI; a NULL reads as False there.
				Dim colvarExportarMISI As New TableSchema.TableColumn(schema)
				colvarExportarMISI.ColumnName = "ExportarMISI"
				colvarExportarMISI.DataType = DbType.Boolean
				colvarExportarMISI.MaxLength = 0
				colvarExportarMISI.AutoIncrement = False
				colvarExportarMISI.IsNullable = True
				colvarExportarMISI.IsPrimaryKey = False
				colvarExportarMISI.IsForeignKey = False
				colvarExportarMISI.IsReadOnly = False
				schema.Columns.Add(colvarExportarMISI)

				Dim colvarExportarParaFSE As New TableSchema.TableColumn(schema)
				colvarExportarParaFSE.ColumnName = "ExportarParaFSE"
				colvarExportarParaFSE.DataType = DbType.Boolean
				colvarExportarParaFSE.MaxLength = 0
				colvarExportarParaFSE.AutoIncrement = False
				colvarExportarParaFSE.IsNullable = True
				colvarExportarParaFSE.IsPrimaryKey = False
				colvarExportarParaFSE.IsForeignKey = False
				colvarExportarParaFSE.IsReadOnly = False
				schema.Columns.Add(colvarExportarParaFSE)

				' Int32 holding a reference value but not flagged as a foreign key in this schema.
				Dim colvarFk_ContratoME As New TableSchema.TableColumn(schema)
				colvarFk_ContratoME.ColumnName = "FK_ContratoME"
				colvarFk_ContratoME.DataType = DbType.Int32
				colvarFk_ContratoME.MaxLength = 0
				colvarFk_ContratoME.AutoIncrement = False
				colvarFk_ContratoME.IsNullable = True
				colvarFk_ContratoME.IsPrimaryKey = False
				colvarFk_ContratoME.IsForeignKey = False
				colvarFk_ContratoME.IsReadOnly = False
				schema.Columns.Add(colvarFk_ContratoME)

				Dim colvarGrau_Patrocinio As New TableSchema.TableColumn(schema)
				colvarGrau_Patrocinio.ColumnName = "Grau_Patrocinio"
				colvarGrau_Patrocinio.DataType = DbType.String
				colvarGrau_Patrocinio.MaxLength = 50
				colvarGrau_Patrocinio.AutoIncrement = False
				colvarGrau_Patrocinio.IsNullable = True
				colvarGrau_Patrocinio.IsPrimaryKey = False
				colvarGrau_Patrocinio.IsForeignKey = False
				colvarGrau_Patrocinio.IsReadOnly = False
				schema.Columns.Add(colvarGrau_Patrocinio)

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

				' Nullable Int32; no referenced table is recorded for it.
				Dim colvarIDRegime_Patrocinio As New TableSchema.TableColumn(schema)
				colvarIDRegime_Patrocinio.ColumnName = "IDRegime_Patrocinio"
				colvarIDRegime_Patrocinio.DataType = DbType.Int32
				colvarIDRegime_Patrocinio.MaxLength = 0
				colvarIDRegime_Patrocinio.AutoIncrement = False
				colvarIDRegime_Patrocinio.IsNullable = True
				colvarIDRegime_Patrocinio.IsPrimaryKey = False
				colvarIDRegime_Patrocinio.IsForeignKey = False
				colvarIDRegime_Patrocinio.IsReadOnly = False
				schema.Columns.Add(colvarIDRegime_Patrocinio)

				Dim colvarInicio_Cooperacao As New TableSchema.TableColumn(schema)
				colvarInicio_Cooperacao.ColumnName = "Inicio_Cooperacao"
				colvarInicio_Cooperacao.DataType = DbType.DateTime
				colvarInicio_Cooperacao.MaxLength = 0
				colvarInicio_Cooperacao.AutoIncrement = False
				colvarInicio_Cooperacao.IsNullable = True
				colvarInicio_Cooperacao.IsPrimaryKey = False
				colvarInicio_Cooperacao.IsForeignKey = False
				colvarInicio_Cooperacao.IsReadOnly = False
				schema.Columns.Add(colvarInicio_Cooperacao)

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

				Dim colvarValidade_Cooperacao As New TableSchema.TableColumn(schema)
				colvarValidade_Cooperacao.ColumnName = "Validade_Cooperacao"
				colvarValidade_Cooperacao.DataType = DbType.DateTime
				colvarValidade_Cooperacao.MaxLength = 0
				colvarValidade_Cooperacao.AutoIncrement = False
				colvarValidade_Cooperacao.IsNullable = True
				colvarValidade_Cooperacao.IsPrimaryKey = False
				colvarValidade_Cooperacao.IsForeignKey = False
				colvarValidade_Cooperacao.IsReadOnly = False
				schema.Columns.Add(colvarValidade_Cooperacao)

				' Nullable Int32 read as 0 when NULL.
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

				Dim colvarAutorizaSairIntervalo As New TableSchema.TableColumn(schema)
				colvarAutorizaSairIntervalo.ColumnName = "AutorizaSairIntervalo"
				colvarAutorizaSairIntervalo.DataType = DbType.Boolean
				colvarAutorizaSairIntervalo.MaxLength = 0
				colvarAutorizaSairIntervalo.AutoIncrement = False
				colvarAutorizaSairIntervalo.IsNullable = True
				colvarAutorizaSairIntervalo.IsPrimaryKey = False
				colvarAutorizaSairIntervalo.IsForeignKey = False
				colvarAutorizaSairIntervalo.IsReadOnly = False
				schema.Columns.Add(colvarAutorizaSairIntervalo)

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

				' Position 52 here is the index AlunoRepetenteColumn returns, so appending new
				' columns after the last one keeps every existing index valid.
				Dim colvarAlunoRepetente As New TableSchema.TableColumn(schema)
				colvarAlunoRepetente.ColumnName = "AlunoRepetente"
				colvarAlunoRepetente.DataType = DbType.Boolean
				colvarAlunoRepetente.MaxLength = 0
				colvarAlunoRepetente.AutoIncrement = False
				colvarAlunoRepetente.IsNullable = True
				colvarAlunoRepetente.IsPrimaryKey = False
				colvarAlunoRepetente.IsForeignKey = False
				colvarAlunoRepetente.IsReadOnly = False
				schema.Columns.Add(colvarAlunoRepetente)

				' Nullable Int32 at position 53.
				Dim colvarNumeroALPortalMatriculas As New TableSchema.TableColumn(schema)
				colvarNumeroALPortalMatriculas.ColumnName = "NumeroALPortalMatriculas"
				colvarNumeroALPortalMatriculas.DataType = DbType.Int32
				colvarNumeroALPortalMatriculas.MaxLength = 0
				colvarNumeroALPortalMatriculas.AutoIncrement = False
				colvarNumeroALPortalMatriculas.IsNullable = True
				colvarNumeroALPortalMatriculas.IsPrimaryKey = False
				colvarNumeroALPortalMatriculas.IsForeignKey = False
				colvarNumeroALPortalMatriculas.IsReadOnly = False
				schema.Columns.Add(colvarNumeroALPortalMatriculas)

				' Last column added, index 54; DataAlteracaoEscalaoColumn depends on it staying
				' last or keeping this position.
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

				' BaseSchema is assigned only after all 55 columns are added, and Schema tests
				' this field to decide whether to build, so it never sees a partly filled column
				' list from this method.
				BaseSchema = schema
				' Registers the table with the provider under "M_Matricula", so provider-level
				' lookups by table name find this same schema object.
				DataService.Providers("SubSonicProvider").AddSchema("M_Matricula", schema)
			End If
		End Sub

		''' <summary>
		''' A Query bound to this table; it goes through Schema, so it also triggers the lazy schema
		''' build.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key property reads GetColumnValue(Of Integer) with no Nullable wrapper and has no
		''' HasValue companion, because PK_Matricula is the non-nullable primary key.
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
		''' Nullable bit exposed as a plain Boolean: NULL reads as False, so False here cannot tell
		''' "no" from "not recorded"; check AlunoCEIHasValue for that. The setter always stores a
		''' non-null value, so clearing the column goes through AlunoCEIHasValue = False.
		''' </summary>
		<XmlAttribute("AlunoCEI")> _
		Public Property AlunoCEI() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoCEI)
				' A Nullable(Of Boolean) that is Nothing stands for a NULL column value.
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AlunoCEI, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this helper out of the serialized XML. The getter is True when the
		''' column is not NULL. The setter writes NULL on False; on True it writes False only if the
		''' column was NULL, otherwise it keeps the stored value. Example: NULL column, set True,
		''' and AlunoCEI reads False with AlunoCEIHasValue True.
		''' </summary>
		<XmlIgnore()> _
		Public Property AlunoCEIHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoCEI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoCEI)
				If Not value Then
					' Setting HasValue to False always clears the column, whatever it held.
					SetColumnValue(Columns.AlunoCEI, Nothing)
				ElseIf columnValue Is Nothing Then
					' Reached only when True is assigned and the column was NULL; an existing True
					' or False is left unchanged.
					SetColumnValue(Columns.AlunoCEI, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-False mapping as AlunoCEI; a NULL and a stored False both read as False.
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
		''' Example: stored True, assign True here and the value stays True; assign False here and
		''' the column becomes NULL, after which AlunoComNEE reads False.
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
		''' Nullable Int32 read as 0 when NULL, so through this getter a stored 0 and a missing code
		''' look the same; use CodigoMISI_NeeHasValue to tell them apart.
		''' </summary>
		<XmlAttribute("CodigoMISI_Nee")> _
		Public Property CodigoMISI_Nee() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoMISI_Nee)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CodigoMISI_Nee, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores 0, which then reads the same as before but now
		''' counts as a value.
		''' </summary>
		<XmlIgnore()> _
		Public Property CodigoMISI_NeeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoMISI_Nee) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoMISI_Nee)
				If Not value Then
					SetColumnValue(Columns.CodigoMISI_Nee, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CodigoMISI_Nee, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable date exposed as DateTime with 1 January 1900 standing for NULL; compare against
		''' real dates only after checking DataInicioContratoHasValue, or a missing date looks
		''' earlier than any real one.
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
		''' Setting True on a NULL column stores 1 January 1900 as an actual date, which a later
		''' save would write to the database instead of NULL.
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
		''' NULL reads as 1 January 1900 here, but MISIService reads DataMatricula through SQL,
		''' where a NULL arrives as DBNull and becomes an empty date string instead.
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
		''' Same rule as the other date HasValue setters: False writes NULL, True on NULL writes 1
		''' January 1900, True on a set date keeps it.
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
		''' Date of the enrolment's situation, with the 1900 sentinel for NULL; MISIService dates
		''' situations from LinhaMatricula.DataSituacao instead.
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
		''' HasValue companion with the date pattern; assigning True to an existing date leaves that
		''' date in place.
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
		''' NULL reads as False; DelegadoTurmaHasValue tells a missing value from a stored False.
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
		''' Example: column NULL, set True, and DelegadoTurma now reads False with a stored value;
		''' set False, and the column returns to NULL.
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
		''' Nullable Int32 read as 0 when NULL.
		''' </summary>
		<XmlAttribute("EncarregadoEducacao")> _
		Public Property EncarregadoEducacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EncarregadoEducacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.EncarregadoEducacao, value)
			End Set
		End Property

		''' <summary>
		''' True on NULL stores 0; False stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property EncarregadoEducacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.EncarregadoEducacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EncarregadoEducacao)
				If Not value Then
					SetColumnValue(Columns.EncarregadoEducacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EncarregadoEducacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer column with NULL read as 0; use EscalaoAbonoFamiliaHasValue to know whether a
		''' value was recorded.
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
		''' Same Integer HasValue rule: True on NULL writes 0, True on a stored number keeps it.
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
		''' String properties have no HasValue companion and no substitute value; the getter returns
		''' what GetColumnValue(Of String) yields and the setter stores the given string as is.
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
		''' Declared with length 8000 in the schema; the setter does not check the length itself.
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
		''' NULL reads as 0, the same fallback MISIService applies with r.Try(Of
		''' Integer)("FK_Aluno", 0) when it reads this column from a query row.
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
		''' Example: NULL column, set True, and Fk_Aluno reads 0 with Fk_AlunoHasValue True; a 0 is
		''' then a stored value rather than a missing one.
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
		''' The one column the schema flags as a foreign key, to D_Averbamento; NULL reads as 0, so
		''' check Fk_AverbamentoHasValue before treating the value as a reference.
		''' </summary>
		<XmlAttribute("Fk_Averbamento")> _
		Public Property Fk_Averbamento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Averbamento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Averbamento, value)
			End Set
		End Property

		''' <summary>
		''' False clears the reference to NULL; True on NULL writes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AverbamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Averbamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Averbamento)
				If Not value Then
					SetColumnValue(Columns.Fk_Averbamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Averbamento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer situation value with NULL read as 0.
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
		''' HasValue companion with the Integer pattern: False writes NULL, True on NULL writes 0.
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
		''' Plain String property with no length declared in the schema and no HasValue companion.
		''' </summary>
		<XmlAttribute("HabilitacaoPrincipalSeNecessario")> _
		Public Property HabilitacaoPrincipalSeNecessario() As String
			Get
				Return GetColumnValue(Of String)(Columns.HabilitacaoPrincipalSeNecessario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HabilitacaoPrincipalSeNecessario, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, so an enrolment with no recorded state reads the same as one marked
		''' inactive.
		''' </summary>
		<XmlAttribute("MatriculaActiva")> _
		Public Property MatriculaActiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaActiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MatriculaActiva, value)
			End Set
		End Property

		''' <summary>
		''' Use this getter to tell a NULL MatriculaActiva from a stored False.
		''' </summary>
		<XmlIgnore()> _
		Public Property MatriculaActivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaActiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaActiva)
				If Not value Then
					SetColumnValue(Columns.MatriculaActiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MatriculaActiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Date with the 1900 sentinel for NULL; nothing in this class updates it on save.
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
		''' True on NULL stores 1 January 1900, so check this before assigning True if NULL should
		''' be kept.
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
		''' Integer read as 0 when NULL.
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
		''' Same Integer HasValue behaviour as the other numeric columns.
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
		''' Boolean with NULL read as False.
		''' </summary>
		<XmlAttribute("RepresentantePais")> _
		Public Property RepresentantePais() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RepresentantePais)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RepresentantePais, value)
			End Set
		End Property

		''' <summary>
		''' Example: stored False, set True here and the value stays False; only a NULL column is
		''' changed by assigning True.
		''' </summary>
		<XmlIgnore()> _
		Public Property RepresentantePaisHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RepresentantePais) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RepresentantePais)
				If Not value Then
					SetColumnValue(Columns.RepresentantePais, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RepresentantePais, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean with NULL read as False, paired with DelegadoTurma in the schema.
		''' </summary>
		<XmlAttribute("SubDelegadoTurma")> _
		Public Property SubDelegadoTurma() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SubDelegadoTurma)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SubDelegadoTurma, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL; True on NULL writes False.
		''' </summary>
		<XmlIgnore()> _
		Public Property SubDelegadoTurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SubDelegadoTurma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SubDelegadoTurma)
				If Not value Then
					SetColumnValue(Columns.SubDelegadoTurma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SubDelegadoTurma, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean with NULL read as False.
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
		''' Tells NULL from a stored False for TemComputador.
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
		''' Boolean with NULL read as False.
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
		''' Same Boolean HasValue rule as the properties above.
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
		''' Boolean with NULL read as False.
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
		''' Assigning False here is the only way, through this class, to store NULL in
		''' UsaTransporte, since its own setter takes a non-nullable Boolean.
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
		''' Boolean with NULL read as False.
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
		''' True on NULL writes False; True on a set value leaves it.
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
		''' Boolean with NULL read as False.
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
		''' Same Boolean HasValue rule.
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
		''' First of the AutorizaSair flags; each reads NULL as False independently of the others.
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
		''' Same Boolean HasValue rule.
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
		''' Boolean with NULL read as False.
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
		''' Same Boolean HasValue rule.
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
		''' Boolean with NULL read as False.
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
		''' Same Boolean HasValue rule.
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
		''' Nullable float exposed as Double; NULL reads as 0, which is also a valid stored amount,
		''' so use Capitacao_DesenvolvimentoHasValue to tell them apart.
		''' </summary>
		<XmlAttribute("Capitacao_Desenvolvimento")> _
		Public Property Capitacao_Desenvolvimento() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Capitacao_Desenvolvimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Capitacao_Desenvolvimento, value)
			End Set
		End Property

		''' <summary>
		''' True on NULL writes 0; False writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Capitacao_DesenvolvimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Capitacao_Desenvolvimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Capitacao_Desenvolvimento)
				If Not value Then
					SetColumnValue(Columns.Capitacao_Desenvolvimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Capitacao_Desenvolvimento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String with no HasValue companion; nothing in this class fills it automatically.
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
		''' Date with the 1900 sentinel for NULL.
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
		''' Same date HasValue rule: True on NULL writes 1 January 1900.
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
		''' Integer read as 0 when NULL.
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
		''' Same Integer HasValue rule.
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
		''' String declared with length 50 in the schema; the setter itself does not trim or check
		''' it.
		''' </summary>
		<XmlAttribute("Encaminhamento_Cooperacao")> _
		Public Property Encaminhamento_Cooperacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Encaminhamento_Cooperacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Encaminhamento_Cooperacao, value)
			End Set
		End Property

		''' <summary>
		''' String declared with length 50.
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
		''' String declared with length 255.
		''' </summary>
		<XmlAttribute("EscolaEnsinoRegular_Patrocinio")> _
		Public Property EscolaEnsinoRegular_Patrocinio() As String
			Get
				Return GetColumnValue(Of String)(Columns.EscolaEnsinoRegular_Patrocinio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscolaEnsinoRegular_Patrocinio, value)
			End Set
		End Property

		''' <summary>
		''' Boolean with NULL read as False, so an enrolment with no flag reads the same as one
		''' explicitly not marked for the MISI export.
		''' </summary>
		<XmlAttribute("ExportarMISI")> _
		Public Property ExportarMISI() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarMISI)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ExportarMISI, value)
			End Set
		End Property

		''' <summary>
		''' Use this to tell a NULL ExportarMISI from a stored False.
		''' </summary>
		<XmlIgnore()> _
		Public Property ExportarMISIHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarMISI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarMISI)
				If Not value Then
					SetColumnValue(Columns.ExportarMISI, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ExportarMISI, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean with NULL read as False.
		''' </summary>
		<XmlAttribute("ExportarParaFSE")> _
		Public Property ExportarParaFSE() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarParaFSE)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ExportarParaFSE, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean HasValue rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property ExportarParaFSEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarParaFSE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarParaFSE)
				If Not value Then
					SetColumnValue(Columns.ExportarParaFSE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ExportarParaFSE, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer read as 0 when NULL; no referenced table is recorded for it in the schema.
		''' </summary>
		<XmlAttribute("Fk_ContratoME")> _
		Public Property Fk_ContratoME() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ContratoME)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ContratoME, value)
			End Set
		End Property

		''' <summary>
		''' Same Integer HasValue rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ContratoMEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ContratoME) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ContratoME)
				If Not value Then
					SetColumnValue(Columns.Fk_ContratoME, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ContratoME, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String declared with length 50.
		''' </summary>
		<XmlAttribute("Grau_Patrocinio")> _
		Public Property Grau_Patrocinio() As String
			Get
				Return GetColumnValue(Of String)(Columns.Grau_Patrocinio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Grau_Patrocinio, value)
			End Set
		End Property

		''' <summary>
		''' Double with NULL read as 0.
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
		''' True on NULL writes 0; False writes NULL.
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
		''' Double with NULL read as 0.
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
		''' Same Double HasValue rule.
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
		''' Integer read as 0 when NULL.
		''' </summary>
		<XmlAttribute("IDRegime_Patrocinio")> _
		Public Property IDRegime_Patrocinio() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDRegime_Patrocinio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDRegime_Patrocinio, value)
			End Set
		End Property

		''' <summary>
		''' Same Integer HasValue rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property IDRegime_PatrocinioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDRegime_Patrocinio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDRegime_Patrocinio)
				If Not value Then
					SetColumnValue(Columns.IDRegime_Patrocinio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDRegime_Patrocinio, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Date with the 1900 sentinel for NULL.
		''' </summary>
		<XmlAttribute("Inicio_Cooperacao")> _
		Public Property Inicio_Cooperacao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio_Cooperacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Inicio_Cooperacao, value)
			End Set
		End Property

		''' <summary>
		''' Same date HasValue rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Inicio_CooperacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio_Cooperacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio_Cooperacao)
				If Not value Then
					SetColumnValue(Columns.Inicio_Cooperacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Inicio_Cooperacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' String with no HasValue companion.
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
		''' String with no declared length and no HasValue companion.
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
		''' Boolean with NULL read as False.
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
		''' Same Boolean HasValue rule.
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
		''' Date with the 1900 sentinel; compare with other dates only after checking
		''' Validade_CooperacaoHasValue.
		''' </summary>
		<XmlAttribute("Validade_Cooperacao")> _
		Public Property Validade_Cooperacao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Validade_Cooperacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Validade_Cooperacao, value)
			End Set
		End Property

		''' <summary>
		''' Same date HasValue rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Validade_CooperacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Validade_Cooperacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Validade_Cooperacao)
				If Not value Then
					SetColumnValue(Columns.Validade_Cooperacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Validade_Cooperacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Integer read as 0 when NULL.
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
		''' Same Integer HasValue rule.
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
		''' Boolean with NULL read as False.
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
		''' Same Boolean HasValue rule.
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
		''' Boolean with NULL read as False.
		''' </summary>
		<XmlAttribute("AutorizaSairIntervalo")> _
		Public Property AutorizaSairIntervalo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairIntervalo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AutorizaSairIntervalo, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean HasValue rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property AutorizaSairIntervaloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairIntervalo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AutorizaSairIntervalo)
				If Not value Then
					SetColumnValue(Columns.AutorizaSairIntervalo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AutorizaSairIntervalo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean with NULL read as False.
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
		''' Same Boolean HasValue rule.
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
		''' Boolean with NULL read as False.
		''' </summary>
		<XmlAttribute("AlunoRepetente")> _
		Public Property AlunoRepetente() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoRepetente)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AlunoRepetente, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean HasValue rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property AlunoRepetenteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoRepetente) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoRepetente)
				If Not value Then
					SetColumnValue(Columns.AlunoRepetente, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AlunoRepetente, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer read as 0 when NULL.
		''' </summary>
		<XmlAttribute("NumeroALPortalMatriculas")> _
		Public Property NumeroALPortalMatriculas() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroALPortalMatriculas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroALPortalMatriculas, value)
			End Set
		End Property

		''' <summary>
		''' Same Integer HasValue rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroALPortalMatriculasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroALPortalMatriculas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroALPortalMatriculas)
				If Not value Then
					SetColumnValue(Columns.NumeroALPortalMatriculas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroALPortalMatriculas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Date with the 1900 sentinel for NULL; the last column in the schema.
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
		''' Same date HasValue rule: True on NULL writes 1 January 1900.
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
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first column added in GetTableSchema. MISIService joins
		''' LinhaMatricula to this table on this column and groups or takes the Max on it. Going
		''' through Schema, these accessors also trigger the lazy schema build.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1; every typed accessor relies on the add order in GetTableSchema, not on the
		''' column name.
		''' </summary>
		Public Shared ReadOnly Property AlunoCEIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2.
		''' </summary>
		Public Shared ReadOnly Property AlunoComNEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3, the column spelled CodigoMISI_NEE in the database.
		''' </summary>
		Public Shared ReadOnly Property CodigoMISI_NeeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4.
		''' </summary>
		Public Shared ReadOnly Property DataInicioContratoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5; MISIService aggregates this column with Max under the alias "DataCriacao".
		''' </summary>
		Public Shared ReadOnly Property DataMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6.
		''' </summary>
		Public Shared ReadOnly Property DataSituacaoDaMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7.
		''' </summary>
		Public Shared ReadOnly Property DelegadoTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8.
		''' </summary>
		Public Shared ReadOnly Property EncarregadoEducacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9.
		''' </summary>
		Public Shared ReadOnly Property EscalaoAbonoFamiliaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10.
		''' </summary>
		Public Shared ReadOnly Property EscalaoAseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Index 11.
		''' </summary>
		Public Shared ReadOnly Property ExtraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Index 12; MISIService groups on this column under the alias "FK_Aluno" and later reads
		''' that alias back.
		''' </summary>
		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13, the only column whose schema entry has a ForeignKeyTableName.
		''' </summary>
		Public Shared ReadOnly Property Fk_AverbamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Index 14.
		''' </summary>
		Public Shared ReadOnly Property Fk_SituacaoDaMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		''' <summary>
		''' Index 15.
		''' </summary>
		Public Shared ReadOnly Property HabilitacaoPrincipalSeNecessarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		''' <summary>
		''' Index 16.
		''' </summary>
		Public Shared ReadOnly Property MatriculaActivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		''' <summary>
		''' Index 17.
		''' </summary>
		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		''' <summary>
		''' Index 18.
		''' </summary>
		Public Shared ReadOnly Property NumeroOrdemTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		''' <summary>
		''' Index 19.
		''' </summary>
		Public Shared ReadOnly Property RepresentantePaisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		''' <summary>
		''' Index 20.
		''' </summary>
		Public Shared ReadOnly Property SubDelegadoTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		''' <summary>
		''' Index 21.
		''' </summary>
		Public Shared ReadOnly Property TemComputadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		''' <summary>
		''' Index 22.
		''' </summary>
		Public Shared ReadOnly Property TemInternetColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		''' <summary>
		''' Index 23.
		''' </summary>
		Public Shared ReadOnly Property UsaTransporteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		''' <summary>
		''' Index 24.
		''' </summary>
		Public Shared ReadOnly Property AbandonouApoioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		''' <summary>
		''' Index 25.
		''' </summary>
		Public Shared ReadOnly Property ActividadeOrientacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		''' <summary>
		''' Index 26.
		''' </summary>
		Public Shared ReadOnly Property AutorizaSairAlmocoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		''' <summary>
		''' Index 27.
		''' </summary>
		Public Shared ReadOnly Property AutorizaSairLivreColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		''' <summary>
		''' Index 28.
		''' </summary>
		Public Shared ReadOnly Property AutorizaSairTempoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		''' <summary>
		''' Index 29.
		''' </summary>
		Public Shared ReadOnly Property Capitacao_DesenvolvimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		''' <summary>
		''' Index 30.
		''' </summary>
		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		''' <summary>
		''' Index 31.
		''' </summary>
		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(31)
			End Get
		End Property

		''' <summary>
		''' Index 32.
		''' </summary>
		Public Shared ReadOnly Property Despacho50_2005Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(32)
			End Get
		End Property

		''' <summary>
		''' Index 33.
		''' </summary>
		Public Shared ReadOnly Property Encaminhamento_CooperacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(33)
			End Get
		End Property

		''' <summary>
		''' Index 34.
		''' </summary>
		Public Shared ReadOnly Property EscalaoEIniciativasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(34)
			End Get
		End Property

		''' <summary>
		''' Index 35.
		''' </summary>
		Public Shared ReadOnly Property EscolaEnsinoRegular_PatrocinioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(35)
			End Get
		End Property

		''' <summary>
		''' Index 36.
		''' </summary>
		Public Shared ReadOnly Property ExportarMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(36)
			End Get
		End Property

		''' <summary>
		''' Index 37.
		''' </summary>
		Public Shared ReadOnly Property ExportarParaFSEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(37)
			End Get
		End Property

		''' <summary>
		''' Index 38.
		''' </summary>
		Public Shared ReadOnly Property Fk_ContratoMEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(38)
			End Get
		End Property

		''' <summary>
		''' Index 39.
		''' </summary>
		Public Shared ReadOnly Property Grau_PatrocinioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(39)
			End Get
		End Property

		''' <summary>
		''' Index 40.
		''' </summary>
		Public Shared ReadOnly Property HorasActividadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(40)
			End Get
		End Property

		''' <summary>
		''' Index 41.
		''' </summary>
		Public Shared ReadOnly Property HorasApoioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(41)
			End Get
		End Property

		''' <summary>
		''' Index 42.
		''' </summary>
		Public Shared ReadOnly Property IDRegime_PatrocinioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(42)
			End Get
		End Property

		''' <summary>
		''' Index 43.
		''' </summary>
		Public Shared ReadOnly Property Inicio_CooperacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(43)
			End Get
		End Property

		''' <summary>
		''' Index 44.
		''' </summary>
		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(44)
			End Get
		End Property

		''' <summary>
		''' Index 45.
		''' </summary>
		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(45)
			End Get
		End Property

		''' <summary>
		''' Index 46.
		''' </summary>
		Public Shared ReadOnly Property TrabalhadorEstudanteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(46)
			End Get
		End Property

		''' <summary>
		''' Index 47.
		''' </summary>
		Public Shared ReadOnly Property Validade_CooperacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(47)
			End Get
		End Property

		''' <summary>
		''' Index 48.
		''' </summary>
		Public Shared ReadOnly Property ZonaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(48)
			End Get
		End Property

		''' <summary>
		''' Index 49.
		''' </summary>
		Public Shared ReadOnly Property AutorizaSairFurosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(49)
			End Get
		End Property

		''' <summary>
		''' Index 50.
		''' </summary>
		Public Shared ReadOnly Property AutorizaSairIntervaloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(50)
			End Get
		End Property

		''' <summary>
		''' Index 51.
		''' </summary>
		Public Shared ReadOnly Property AutorizaSairAcompanhadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(51)
			End Get
		End Property

		''' <summary>
		''' Index 52.
		''' </summary>
		Public Shared ReadOnly Property AlunoRepetenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(52)
			End Get
		End Property

		''' <summary>
		''' Index 53.
		''' </summary>
		Public Shared ReadOnly Property NumeroALPortalMatriculasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(53)
			End Get
		End Property

		''' <summary>
		''' Index 54, the last column added; a new column appended after it would be index 55.
		''' </summary>
		Public Shared ReadOnly Property DataAlteracaoEscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(54)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database spellings of every column, used wherever a column is named by string:
		''' GetColumnValue and SetColumnValue in the properties, LoadByParam, and query filters such
		''' as MISIService's Where(Matricula.Columns.Pk_Matricula).
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member to compile; x is
			''' that member, since every column name below is Shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Holds "PK_Matricula" while the property is spelled Pk_Matricula; string lookups use
			''' the database spelling held here.
			''' </summary>
			Public Shared Pk_Matricula As String = "PK_Matricula"
			Public Shared AlunoCEI As String = "AlunoCEI"
			Public Shared AlunoComNEE As String = "AlunoComNEE"
			''' <summary>
			''' Holds "CodigoMISI_NEE", differing in case from the member name CodigoMISI_Nee.
			''' </summary>
			Public Shared CodigoMISI_Nee As String = "CodigoMISI_NEE"
			Public Shared DataInicioContrato As String = "DataInicioContrato"
			Public Shared DataMatricula As String = "DataMatricula"
			Public Shared DataSituacaoDaMatricula As String = "DataSituacaoDaMatricula"
			Public Shared DelegadoTurma As String = "DelegadoTurma"
			Public Shared EncarregadoEducacao As String = "EncarregadoEducacao"
			Public Shared EscalaoAbonoFamilia As String = "EscalaoAbonoFamilia"
			Public Shared EscalaoAse As String = "EscalaoAse"
			Public Shared Extra As String = "Extra"
			''' <summary>
			''' Holds "FK_Aluno"; pass this field, not the text "Fk_Aluno", to the column/value
			''' constructor.
			''' </summary>
			Public Shared Fk_Aluno As String = "FK_Aluno"
			''' <summary>
			''' Holds "FK_Averbamento", the column with the D_Averbamento reference.
			''' </summary>
			Public Shared Fk_Averbamento As String = "FK_Averbamento"
			''' <summary>
			''' Holds "FK_SituacaoDaMatricula".
			''' </summary>
			Public Shared Fk_SituacaoDaMatricula As String = "FK_SituacaoDaMatricula"
			Public Shared HabilitacaoPrincipalSeNecessario As String = "HabilitacaoPrincipalSeNecessario"
			Public Shared MatriculaActiva As String = "MatriculaActiva"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared NumeroOrdemTurma As String = "NumeroOrdemTurma"
			Public Shared RepresentantePais As String = "RepresentantePais"
			Public Shared SubDelegadoTurma As String = "SubDelegadoTurma"
			Public Shared TemComputador As String = "TemComputador"
			Public Shared TemInternet As String = "TemInternet"
			Public Shared UsaTransporte As String = "UsaTransporte"
			Public Shared AbandonouApoio As String = "AbandonouApoio"
			Public Shared ActividadeOrientacao As String = "ActividadeOrientacao"
			Public Shared AutorizaSairAlmoco As String = "AutorizaSairAlmoco"
			Public Shared AutorizaSairLivre As String = "AutorizaSairLivre"
			Public Shared AutorizaSairTempo As String = "AutorizaSairTempo"
			Public Shared Capitacao_Desenvolvimento As String = "Capitacao_Desenvolvimento"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared Despacho50_2005 As String = "Despacho50_2005"
			Public Shared Encaminhamento_Cooperacao As String = "Encaminhamento_Cooperacao"
			Public Shared EscalaoEIniciativas As String = "EscalaoEIniciativas"
			Public Shared EscolaEnsinoRegular_Patrocinio As String = "EscolaEnsinoRegular_Patrocinio"
			Public Shared ExportarMISI As String = "ExportarMISI"
			Public Shared ExportarParaFSE As String = "ExportarParaFSE"
			''' <summary>
			''' Holds "FK_ContratoME", again upper-case FK unlike the member name.
			''' </summary>
			Public Shared Fk_ContratoME As String = "FK_ContratoME"
			Public Shared Grau_Patrocinio As String = "Grau_Patrocinio"
			Public Shared HorasActividade As String = "HorasActividade"
			Public Shared HorasApoio As String = "HorasApoio"
			Public Shared IDRegime_Patrocinio As String = "IDRegime_Patrocinio"
			Public Shared Inicio_Cooperacao As String = "Inicio_Cooperacao"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared TrabalhadorEstudante As String = "TrabalhadorEstudante"
			Public Shared Validade_Cooperacao As String = "Validade_Cooperacao"
			Public Shared Zona As String = "Zona"
			Public Shared AutorizaSairFuros As String = "AutorizaSairFuros"
			Public Shared AutorizaSairIntervalo As String = "AutorizaSairIntervalo"
			Public Shared AutorizaSairAcompanhado As String = "AutorizaSairAcompanhado"
			Public Shared AlunoRepetente As String = "AlunoRepetente"
			Public Shared NumeroALPortalMatriculas As String = "NumeroALPortalMatriculas"
			''' <summary>
			''' Last name, matching the last column added to the schema and typed accessor index 54.
			''' </summary>
			Public Shared DataAlteracaoEscalao As String = "DataAlteracaoEscalao"
		End Structure
#End Region
	End Class
End Namespace
