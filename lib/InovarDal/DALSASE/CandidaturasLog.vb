Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_CandidaturasLog table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CandidaturasLog
		Inherits ActiveRecord(Of CandidaturasLog)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds an empty, unsaved record. The shared schema is set up first because the default
		''' and state calls all work against it. SetDefaults then runs through InitSetDefaults, and
		''' MarkNew flags the instance as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never goes through InitSetDefaults.
		''' ForceDefaults runs only when useDatabaseDefaults is True, so passing False gives a
		''' record marked new with no default step applied at all.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Private indirection over the base class's SetDefaults, shared by the parameterless, key
		''' and column-value constructors. The Boolean constructor is the only one that bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary-key value. Defaults are applied first and LoadByKey
		''' runs after them, so any value the load reads takes precedence. Unlike the first two
		''' constructors it does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Same sequence as the key constructor, but the row is located through LoadByParam with a
		''' column name and value. Names kept in the Columns structure, such as Columns.Fk_Aluno
		''' ("FK_Aluno"), are the spellings used as ColumnName in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before it touches column values, because GetColumnValue,
		''' SetColumnValue and the load calls all resolve columns through the schema that
		''' GetTableSchema builds. Being Shared, the work belongs to the type, not to each instance.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor for the type-wide schema. While BaseSchema is still Nothing it builds it
		''' through SetSQLProps, so the Typed Columns properties and CreateQuery work even before
		''' any instance has been constructed.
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
		''' Builds the column list for S_CandidaturasLog once, guarded by IsSchemaInitialized. The
		''' order of the Add calls is a contract: the Typed Columns region reads columns back by
		''' position. FK_Aluno is the second Add, so Fk_AlunoColumn returns Columns(1). Inserting a
		''' column anywhere but the end shifts every later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name and the provider name here are repeated in the AddSchema call at
				' the end of this block. Both pairs must stay identical so that the schema built
				' here and the one registered with the provider describe the same table on the
				' same provider.
				Dim schema As New TableSchema.Table("S_CandidaturasLog", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				' Schema qualifier for the table; every column below is attached to this same
				' schema object through its TableColumn constructor.
				schema.SchemaName = "dbo"

				' Position 0, the identity primary key and the only column with IsNullable False.
				' AutoIncrement marks it as assigned by the database on insert. Its property is
				' the only Integer accessor with no NULL-to-0 mapping and no HasValue companion.
				Dim colvarPk_CandidaturasLog As New TableSchema.TableColumn(schema)
				colvarPk_CandidaturasLog.ColumnName = "PK_CandidaturasLog"
				colvarPk_CandidaturasLog.DataType = DbType.Int32
				colvarPk_CandidaturasLog.MaxLength = 0
				colvarPk_CandidaturasLog.AutoIncrement = True
				colvarPk_CandidaturasLog.IsNullable = False
				colvarPk_CandidaturasLog.IsPrimaryKey = True
				colvarPk_CandidaturasLog.IsForeignKey = False
				colvarPk_CandidaturasLog.IsReadOnly = False
				schema.Columns.Add(colvarPk_CandidaturasLog)

				' Position 1. Every column from here to the end is nullable, which is why each
				' value-typed property reads it as Nullable(Of T) and has a HasValue companion.
				' The FK_ prefix is only part of the name, as IsForeignKey is False on each of
				' these columns.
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

				' Position 2, Int32 and nullable. The AnoLectivo property reads NULL as 0, so
				' AnoLectivoHasValue is the only way to tell an empty cell from a stored 0.
				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				' Position 3, DbType.String. String columns get no HasValue companion because a
				' String can itself be Nothing, and their getters pass the stored value through
				' unchanged.
				Dim colvarTipoLOG As New TableSchema.TableColumn(schema)
				colvarTipoLOG.ColumnName = "TipoLOG"
				colvarTipoLOG.DataType = DbType.String
				colvarTipoLOG.MaxLength = 0
				colvarTipoLOG.AutoIncrement = False
				colvarTipoLOG.IsNullable = True
				colvarTipoLOG.IsPrimaryKey = False
				colvarTipoLOG.IsForeignKey = False
				colvarTipoLOG.IsReadOnly = False
				schema.Columns.Add(colvarTipoLOG)

				' Position 4, Int32 and nullable. This is the last column before the _Inicial
				' group begins.
				Dim colvarFk_Candidatura As New TableSchema.TableColumn(schema)
				colvarFk_Candidatura.ColumnName = "FK_Candidatura"
				colvarFk_Candidatura.DataType = DbType.Int32
				colvarFk_Candidatura.MaxLength = 0
				colvarFk_Candidatura.AutoIncrement = False
				colvarFk_Candidatura.IsNullable = True
				colvarFk_Candidatura.IsPrimaryKey = False
				colvarFk_Candidatura.IsForeignKey = False
				colvarFk_Candidatura.IsReadOnly = False
				schema.Columns.Add(colvarFk_Candidatura)

				' Positions 5 to 28 carry the _Inicial suffix, and positions 29 to 52 repeat the
				' same 24 columns with the _Atual suffix in the same order. The two groups
				' therefore line up at an offset of 24: FK_Matricula_Inicial at 5 pairs with
				' FK_Matricula_Atual at 29.
				Dim colvarFk_Matricula_Inicial As New TableSchema.TableColumn(schema)
				colvarFk_Matricula_Inicial.ColumnName = "FK_Matricula_Inicial"
				colvarFk_Matricula_Inicial.DataType = DbType.Int32
				colvarFk_Matricula_Inicial.MaxLength = 0
				colvarFk_Matricula_Inicial.AutoIncrement = False
				colvarFk_Matricula_Inicial.IsNullable = True
				colvarFk_Matricula_Inicial.IsPrimaryKey = False
				colvarFk_Matricula_Inicial.IsForeignKey = False
				colvarFk_Matricula_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarFk_Matricula_Inicial)

				' Position 6, pairs with FK_Ano_Atual at 30. Its property maps NULL to 0.
				Dim colvarFk_Ano_Inicial As New TableSchema.TableColumn(schema)
				colvarFk_Ano_Inicial.ColumnName = "FK_Ano_Inicial"
				colvarFk_Ano_Inicial.DataType = DbType.Int32
				colvarFk_Ano_Inicial.MaxLength = 0
				colvarFk_Ano_Inicial.AutoIncrement = False
				colvarFk_Ano_Inicial.IsNullable = True
				colvarFk_Ano_Inicial.IsPrimaryKey = False
				colvarFk_Ano_Inicial.IsForeignKey = False
				colvarFk_Ano_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarFk_Ano_Inicial)

				' Position 7, pairs with FK_Turma_Atual at 31.
				Dim colvarFk_Turma_Inicial As New TableSchema.TableColumn(schema)
				colvarFk_Turma_Inicial.ColumnName = "FK_Turma_Inicial"
				colvarFk_Turma_Inicial.DataType = DbType.Int32
				colvarFk_Turma_Inicial.MaxLength = 0
				colvarFk_Turma_Inicial.AutoIncrement = False
				colvarFk_Turma_Inicial.IsNullable = True
				colvarFk_Turma_Inicial.IsPrimaryKey = False
				colvarFk_Turma_Inicial.IsForeignKey = False
				colvarFk_Turma_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarFk_Turma_Inicial)

				' Position 8, a String column paired with NomeTurma_Atual at 32; no HasValue
				' property exists for it.
				Dim colvarNomeTurma_Inicial As New TableSchema.TableColumn(schema)
				colvarNomeTurma_Inicial.ColumnName = "NomeTurma_Inicial"
				colvarNomeTurma_Inicial.DataType = DbType.String
				colvarNomeTurma_Inicial.MaxLength = 0
				colvarNomeTurma_Inicial.AutoIncrement = False
				colvarNomeTurma_Inicial.IsNullable = True
				colvarNomeTurma_Inicial.IsPrimaryKey = False
				colvarNomeTurma_Inicial.IsForeignKey = False
				colvarNomeTurma_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarNomeTurma_Inicial)

				' Position 9, the first Boolean column. Its property maps NULL to False, and the
				' HasValue setter writes False when asked to fill a NULL cell.
				Dim colvarRepetente_Inicial As New TableSchema.TableColumn(schema)
				colvarRepetente_Inicial.ColumnName = "Repetente_Inicial"
				colvarRepetente_Inicial.DataType = DbType.Boolean
				colvarRepetente_Inicial.MaxLength = 0
				colvarRepetente_Inicial.AutoIncrement = False
				colvarRepetente_Inicial.IsNullable = True
				colvarRepetente_Inicial.IsPrimaryKey = False
				colvarRepetente_Inicial.IsForeignKey = False
				colvarRepetente_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarRepetente_Inicial)

				' Position 10, pairs with FK_Escalao_Atual at 34.
				Dim colvarFk_Escalao_Inicial As New TableSchema.TableColumn(schema)
				colvarFk_Escalao_Inicial.ColumnName = "FK_Escalao_Inicial"
				colvarFk_Escalao_Inicial.DataType = DbType.Int32
				colvarFk_Escalao_Inicial.MaxLength = 0
				colvarFk_Escalao_Inicial.AutoIncrement = False
				colvarFk_Escalao_Inicial.IsNullable = True
				colvarFk_Escalao_Inicial.IsPrimaryKey = False
				colvarFk_Escalao_Inicial.IsForeignKey = False
				colvarFk_Escalao_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escalao_Inicial)

				' Position 11, the first Decimal column, paired with ValorCapitacao_Atual at 35. A
				' NULL cell reads as 0 through the property.
				Dim colvarValorCapitacao_Inicial As New TableSchema.TableColumn(schema)
				colvarValorCapitacao_Inicial.ColumnName = "ValorCapitacao_Inicial"
				colvarValorCapitacao_Inicial.DataType = DbType.Decimal
				colvarValorCapitacao_Inicial.MaxLength = 0
				colvarValorCapitacao_Inicial.AutoIncrement = False
				colvarValorCapitacao_Inicial.IsNullable = True
				colvarValorCapitacao_Inicial.IsPrimaryKey = False
				colvarValorCapitacao_Inicial.IsForeignKey = False
				colvarValorCapitacao_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarValorCapitacao_Inicial)

				' Position 12, Int32, paired with NumeroElementosAgregado_Atual at 36.
				Dim colvarNumeroElementosAgregado_Inicial As New TableSchema.TableColumn(schema)
				colvarNumeroElementosAgregado_Inicial.ColumnName = "NumeroElementosAgregado_Inicial"
				colvarNumeroElementosAgregado_Inicial.DataType = DbType.Int32
				colvarNumeroElementosAgregado_Inicial.MaxLength = 0
				colvarNumeroElementosAgregado_Inicial.AutoIncrement = False
				colvarNumeroElementosAgregado_Inicial.IsNullable = True
				colvarNumeroElementosAgregado_Inicial.IsPrimaryKey = False
				colvarNumeroElementosAgregado_Inicial.IsForeignKey = False
				colvarNumeroElementosAgregado_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarNumeroElementosAgregado_Inicial)

				' Position 13, Boolean, paired with MudouEscalaoManual_Atual at 37.
				Dim colvarMudouEscalaoManual_Inicial As New TableSchema.TableColumn(schema)
				colvarMudouEscalaoManual_Inicial.ColumnName = "MudouEscalaoManual_Inicial"
				colvarMudouEscalaoManual_Inicial.DataType = DbType.Boolean
				colvarMudouEscalaoManual_Inicial.MaxLength = 0
				colvarMudouEscalaoManual_Inicial.AutoIncrement = False
				colvarMudouEscalaoManual_Inicial.IsNullable = True
				colvarMudouEscalaoManual_Inicial.IsPrimaryKey = False
				colvarMudouEscalaoManual_Inicial.IsForeignKey = False
				colvarMudouEscalaoManual_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarMudouEscalaoManual_Inicial)

				' Position 14, Boolean, paired with FichaIncompleta_Atual at 38.
				Dim colvarFichaIncompleta_Inicial As New TableSchema.TableColumn(schema)
				colvarFichaIncompleta_Inicial.ColumnName = "FichaIncompleta_Inicial"
				colvarFichaIncompleta_Inicial.DataType = DbType.Boolean
				colvarFichaIncompleta_Inicial.MaxLength = 0
				colvarFichaIncompleta_Inicial.AutoIncrement = False
				colvarFichaIncompleta_Inicial.IsNullable = True
				colvarFichaIncompleta_Inicial.IsPrimaryKey = False
				colvarFichaIncompleta_Inicial.IsForeignKey = False
				colvarFichaIncompleta_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarFichaIncompleta_Inicial)

				' Position 15, Boolean, paired with AlunoNEE_Atual at 39.
				Dim colvarAlunoNEE_Inicial As New TableSchema.TableColumn(schema)
				colvarAlunoNEE_Inicial.ColumnName = "AlunoNEE_Inicial"
				colvarAlunoNEE_Inicial.DataType = DbType.Boolean
				colvarAlunoNEE_Inicial.MaxLength = 0
				colvarAlunoNEE_Inicial.AutoIncrement = False
				colvarAlunoNEE_Inicial.IsNullable = True
				colvarAlunoNEE_Inicial.IsPrimaryKey = False
				colvarAlunoNEE_Inicial.IsForeignKey = False
				colvarAlunoNEE_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarAlunoNEE_Inicial)

				' Position 16, Boolean, paired with EmprestimoLivros_Atual at 40.
				Dim colvarEmprestimoLivros_Inicial As New TableSchema.TableColumn(schema)
				colvarEmprestimoLivros_Inicial.ColumnName = "EmprestimoLivros_Inicial"
				colvarEmprestimoLivros_Inicial.DataType = DbType.Boolean
				colvarEmprestimoLivros_Inicial.MaxLength = 0
				colvarEmprestimoLivros_Inicial.AutoIncrement = False
				colvarEmprestimoLivros_Inicial.IsNullable = True
				colvarEmprestimoLivros_Inicial.IsPrimaryKey = False
				colvarEmprestimoLivros_Inicial.IsForeignKey = False
				colvarEmprestimoLivros_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarEmprestimoLivros_Inicial)

				' Position 17, Boolean, paired with SemLivros_Atual at 41.
				Dim colvarSemLivros_Inicial As New TableSchema.TableColumn(schema)
				colvarSemLivros_Inicial.ColumnName = "SemLivros_Inicial"
				colvarSemLivros_Inicial.DataType = DbType.Boolean
				colvarSemLivros_Inicial.MaxLength = 0
				colvarSemLivros_Inicial.AutoIncrement = False
				colvarSemLivros_Inicial.IsNullable = True
				colvarSemLivros_Inicial.IsPrimaryKey = False
				colvarSemLivros_Inicial.IsForeignKey = False
				colvarSemLivros_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarSemLivros_Inicial)

				' Position 18, Boolean, paired with Institucionalizado_Atual at 42.
				Dim colvarInstitucionalizado_Inicial As New TableSchema.TableColumn(schema)
				colvarInstitucionalizado_Inicial.ColumnName = "Institucionalizado_Inicial"
				colvarInstitucionalizado_Inicial.DataType = DbType.Boolean
				colvarInstitucionalizado_Inicial.MaxLength = 0
				colvarInstitucionalizado_Inicial.AutoIncrement = False
				colvarInstitucionalizado_Inicial.IsNullable = True
				colvarInstitucionalizado_Inicial.IsPrimaryKey = False
				colvarInstitucionalizado_Inicial.IsForeignKey = False
				colvarInstitucionalizado_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarInstitucionalizado_Inicial)

				' Position 19, Boolean, paired with Rsi_Atual at 43.
				Dim colvarRsi_Inicial As New TableSchema.TableColumn(schema)
				colvarRsi_Inicial.ColumnName = "Rsi_Inicial"
				colvarRsi_Inicial.DataType = DbType.Boolean
				colvarRsi_Inicial.MaxLength = 0
				colvarRsi_Inicial.AutoIncrement = False
				colvarRsi_Inicial.IsNullable = True
				colvarRsi_Inicial.IsPrimaryKey = False
				colvarRsi_Inicial.IsForeignKey = False
				colvarRsi_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarRsi_Inicial)

				' Position 20, Boolean, paired with TemIrmaos_Atual at 44.
				Dim colvarTemIrmaos_Inicial As New TableSchema.TableColumn(schema)
				colvarTemIrmaos_Inicial.ColumnName = "TemIrmaos_Inicial"
				colvarTemIrmaos_Inicial.DataType = DbType.Boolean
				colvarTemIrmaos_Inicial.MaxLength = 0
				colvarTemIrmaos_Inicial.AutoIncrement = False
				colvarTemIrmaos_Inicial.IsNullable = True
				colvarTemIrmaos_Inicial.IsPrimaryKey = False
				colvarTemIrmaos_Inicial.IsForeignKey = False
				colvarTemIrmaos_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarTemIrmaos_Inicial)

				' Position 21, String, paired with Observacoes_Atual at 45.
				Dim colvarObservacoes_Inicial As New TableSchema.TableColumn(schema)
				colvarObservacoes_Inicial.ColumnName = "Observacoes_Inicial"
				colvarObservacoes_Inicial.DataType = DbType.String
				colvarObservacoes_Inicial.MaxLength = 0
				colvarObservacoes_Inicial.AutoIncrement = False
				colvarObservacoes_Inicial.IsNullable = True
				colvarObservacoes_Inicial.IsPrimaryKey = False
				colvarObservacoes_Inicial.IsForeignKey = False
				colvarObservacoes_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarObservacoes_Inicial)

				' Position 22, Boolean, paired with NaoAtribuirAse_Atual at 46.
				Dim colvarNaoAtribuirAse_Inicial As New TableSchema.TableColumn(schema)
				colvarNaoAtribuirAse_Inicial.ColumnName = "NaoAtribuirAse_Inicial"
				colvarNaoAtribuirAse_Inicial.DataType = DbType.Boolean
				colvarNaoAtribuirAse_Inicial.MaxLength = 0
				colvarNaoAtribuirAse_Inicial.AutoIncrement = False
				colvarNaoAtribuirAse_Inicial.IsNullable = True
				colvarNaoAtribuirAse_Inicial.IsPrimaryKey = False
				colvarNaoAtribuirAse_Inicial.IsForeignKey = False
				colvarNaoAtribuirAse_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarNaoAtribuirAse_Inicial)

				' Position 23, Int32 rather than Boolean despite sitting among the flag columns.
				' Its property therefore maps NULL to 0, not to False.
				Dim colvarEscAbonoFamilia_Inicial As New TableSchema.TableColumn(schema)
				colvarEscAbonoFamilia_Inicial.ColumnName = "EscAbonoFamilia_Inicial"
				colvarEscAbonoFamilia_Inicial.DataType = DbType.Int32
				colvarEscAbonoFamilia_Inicial.MaxLength = 0
				colvarEscAbonoFamilia_Inicial.AutoIncrement = False
				colvarEscAbonoFamilia_Inicial.IsNullable = True
				colvarEscAbonoFamilia_Inicial.IsPrimaryKey = False
				colvarEscAbonoFamilia_Inicial.IsForeignKey = False
				colvarEscAbonoFamilia_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarEscAbonoFamilia_Inicial)

				' Position 24, Boolean, the first of three consecutive MatriculaGalmelio columns
				' (24, 25, 26), mirrored at 48, 49 and 50.
				Dim colvarMatriculaGalmelioAlunos_Inicial As New TableSchema.TableColumn(schema)
				colvarMatriculaGalmelioAlunos_Inicial.ColumnName = "MatriculaGalmelioAlunos_Inicial"
				colvarMatriculaGalmelioAlunos_Inicial.DataType = DbType.Boolean
				colvarMatriculaGalmelioAlunos_Inicial.MaxLength = 0
				colvarMatriculaGalmelioAlunos_Inicial.AutoIncrement = False
				colvarMatriculaGalmelioAlunos_Inicial.IsNullable = True
				colvarMatriculaGalmelioAlunos_Inicial.IsPrimaryKey = False
				colvarMatriculaGalmelioAlunos_Inicial.IsForeignKey = False
				colvarMatriculaGalmelioAlunos_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarMatriculaGalmelioAlunos_Inicial)

				' Position 25, Boolean.
				Dim colvarMatriculaGalmelioProfissional_Inicial As New TableSchema.TableColumn(schema)
				colvarMatriculaGalmelioProfissional_Inicial.ColumnName = "MatriculaGalmelioProfissional_Inicial"
				colvarMatriculaGalmelioProfissional_Inicial.DataType = DbType.Boolean
				colvarMatriculaGalmelioProfissional_Inicial.MaxLength = 0
				colvarMatriculaGalmelioProfissional_Inicial.AutoIncrement = False
				colvarMatriculaGalmelioProfissional_Inicial.IsNullable = True
				colvarMatriculaGalmelioProfissional_Inicial.IsPrimaryKey = False
				colvarMatriculaGalmelioProfissional_Inicial.IsForeignKey = False
				colvarMatriculaGalmelioProfissional_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarMatriculaGalmelioProfissional_Inicial)

				' Position 26, Boolean.
				Dim colvarMatriculaGalmelioEFA_Inicial As New TableSchema.TableColumn(schema)
				colvarMatriculaGalmelioEFA_Inicial.ColumnName = "MatriculaGalmelioEFA_Inicial"
				colvarMatriculaGalmelioEFA_Inicial.DataType = DbType.Boolean
				colvarMatriculaGalmelioEFA_Inicial.MaxLength = 0
				colvarMatriculaGalmelioEFA_Inicial.AutoIncrement = False
				colvarMatriculaGalmelioEFA_Inicial.IsNullable = True
				colvarMatriculaGalmelioEFA_Inicial.IsPrimaryKey = False
				colvarMatriculaGalmelioEFA_Inicial.IsForeignKey = False
				colvarMatriculaGalmelioEFA_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarMatriculaGalmelioEFA_Inicial)

				' Position 27, the first DateTime column. Its property returns New DateTime(1900,
				' 1, 1) for NULL, and its HasValue setter writes that same date when filling a
				' NULL cell.
				Dim colvarDataUltimaAlteracao_Inicial As New TableSchema.TableColumn(schema)
				colvarDataUltimaAlteracao_Inicial.ColumnName = "DataUltimaAlteracao_Inicial"
				colvarDataUltimaAlteracao_Inicial.DataType = DbType.DateTime
				colvarDataUltimaAlteracao_Inicial.MaxLength = 0
				colvarDataUltimaAlteracao_Inicial.AutoIncrement = False
				colvarDataUltimaAlteracao_Inicial.IsNullable = True
				colvarDataUltimaAlteracao_Inicial.IsPrimaryKey = False
				colvarDataUltimaAlteracao_Inicial.IsForeignKey = False
				colvarDataUltimaAlteracao_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarDataUltimaAlteracao_Inicial)

				' Position 28, String; this closes the _Inicial group.
				Dim colvarObservacoesAlteracao_Inicial As New TableSchema.TableColumn(schema)
				colvarObservacoesAlteracao_Inicial.ColumnName = "ObservacoesAlteracao_Inicial"
				colvarObservacoesAlteracao_Inicial.DataType = DbType.String
				colvarObservacoesAlteracao_Inicial.MaxLength = 0
				colvarObservacoesAlteracao_Inicial.AutoIncrement = False
				colvarObservacoesAlteracao_Inicial.IsNullable = True
				colvarObservacoesAlteracao_Inicial.IsPrimaryKey = False
				colvarObservacoesAlteracao_Inicial.IsForeignKey = False
				colvarObservacoesAlteracao_Inicial.IsReadOnly = False
				schema.Columns.Add(colvarObservacoesAlteracao_Inicial)

				' Position 29, the first _Atual column, mirroring FK_Matricula_Inicial at 5.
				Dim colvarFk_Matricula_Atual As New TableSchema.TableColumn(schema)
				colvarFk_Matricula_Atual.ColumnName = "FK_Matricula_Atual"
				colvarFk_Matricula_Atual.DataType = DbType.Int32
				colvarFk_Matricula_Atual.MaxLength = 0
				colvarFk_Matricula_Atual.AutoIncrement = False
				colvarFk_Matricula_Atual.IsNullable = True
				colvarFk_Matricula_Atual.IsPrimaryKey = False
				colvarFk_Matricula_Atual.IsForeignKey = False
				colvarFk_Matricula_Atual.IsReadOnly = False
				schema.Columns.Add(colvarFk_Matricula_Atual)

				' Position 30, mirrors position 6.
				Dim colvarFk_Ano_Atual As New TableSchema.TableColumn(schema)
				colvarFk_Ano_Atual.ColumnName = "FK_Ano_Atual"
				colvarFk_Ano_Atual.DataType = DbType.Int32
				colvarFk_Ano_Atual.MaxLength = 0
				colvarFk_Ano_Atual.AutoIncrement = False
				colvarFk_Ano_Atual.IsNullable = True
				colvarFk_Ano_Atual.IsPrimaryKey = False
				colvarFk_Ano_Atual.IsForeignKey = False
				colvarFk_Ano_Atual.IsReadOnly = False
				schema.Columns.Add(colvarFk_Ano_Atual)

				' Position 31, mirrors position 7.
				Dim colvarFk_Turma_Atual As New TableSchema.TableColumn(schema)
				colvarFk_Turma_Atual.ColumnName = "FK_Turma_Atual"
				colvarFk_Turma_Atual.DataType = DbType.Int32
				colvarFk_Turma_Atual.MaxLength = 0
				colvarFk_Turma_Atual.AutoIncrement = False
				colvarFk_Turma_Atual.IsNullable = True
				colvarFk_Turma_Atual.IsPrimaryKey = False
				colvarFk_Turma_Atual.IsForeignKey = False
				colvarFk_Turma_Atual.IsReadOnly = False
				schema.Columns.Add(colvarFk_Turma_Atual)

				' Position 32, String, mirrors position 8.
				Dim colvarNomeTurma_Atual As New TableSchema.TableColumn(schema)
				colvarNomeTurma_Atual.ColumnName = "NomeTurma_Atual"
				colvarNomeTurma_Atual.DataType = DbType.String
				colvarNomeTurma_Atual.MaxLength = 0
				colvarNomeTurma_Atual.AutoIncrement = False
				colvarNomeTurma_Atual.IsNullable = True
				colvarNomeTurma_Atual.IsPrimaryKey = False
				colvarNomeTurma_Atual.IsForeignKey = False
				colvarNomeTurma_Atual.IsReadOnly = False
				schema.Columns.Add(colvarNomeTurma_Atual)

				' Position 33, Boolean, mirrors position 9.
				Dim colvarRepetente_Atual As New TableSchema.TableColumn(schema)
				colvarRepetente_Atual.ColumnName = "Repetente_Atual"
				colvarRepetente_Atual.DataType = DbType.Boolean
				colvarRepetente_Atual.MaxLength = 0
				colvarRepetente_Atual.AutoIncrement = False
				colvarRepetente_Atual.IsNullable = True
				colvarRepetente_Atual.IsPrimaryKey = False
				colvarRepetente_Atual.IsForeignKey = False
				colvarRepetente_Atual.IsReadOnly = False
				schema.Columns.Add(colvarRepetente_Atual)

				' Position 34, mirrors position 10.
				Dim colvarFk_Escalao_Atual As New TableSchema.TableColumn(schema)
				colvarFk_Escalao_Atual.ColumnName = "FK_Escalao_Atual"
				colvarFk_Escalao_Atual.DataType = DbType.Int32
				colvarFk_Escalao_Atual.MaxLength = 0
				colvarFk_Escalao_Atual.AutoIncrement = False
				colvarFk_Escalao_Atual.IsNullable = True
				colvarFk_Escalao_Atual.IsPrimaryKey = False
				colvarFk_Escalao_Atual.IsForeignKey = False
				colvarFk_Escalao_Atual.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escalao_Atual)

				' Position 35, Decimal, mirrors position 11.
				Dim colvarValorCapitacao_Atual As New TableSchema.TableColumn(schema)
				colvarValorCapitacao_Atual.ColumnName = "ValorCapitacao_Atual"
				colvarValorCapitacao_Atual.DataType = DbType.Decimal
				colvarValorCapitacao_Atual.MaxLength = 0
				colvarValorCapitacao_Atual.AutoIncrement = False
				colvarValorCapitacao_Atual.IsNullable = True
				colvarValorCapitacao_Atual.IsPrimaryKey = False
				colvarValorCapitacao_Atual.IsForeignKey = False
				colvarValorCapitacao_Atual.IsReadOnly = False
				schema.Columns.Add(colvarValorCapitacao_Atual)

				' Position 36, mirrors position 12.
				Dim colvarNumeroElementosAgregado_Atual As New TableSchema.TableColumn(schema)
				colvarNumeroElementosAgregado_Atual.ColumnName = "NumeroElementosAgregado_Atual"
				colvarNumeroElementosAgregado_Atual.DataType = DbType.Int32
				colvarNumeroElementosAgregado_Atual.MaxLength = 0
				colvarNumeroElementosAgregado_Atual.AutoIncrement = False
				colvarNumeroElementosAgregado_Atual.IsNullable = True
				colvarNumeroElementosAgregado_Atual.IsPrimaryKey = False
				colvarNumeroElementosAgregado_Atual.IsForeignKey = False
				colvarNumeroElementosAgregado_Atual.IsReadOnly = False
				schema.Columns.Add(colvarNumeroElementosAgregado_Atual)

				' Position 37, Boolean, mirrors position 13.
				Dim colvarMudouEscalaoManual_Atual As New TableSchema.TableColumn(schema)
				colvarMudouEscalaoManual_Atual.ColumnName = "MudouEscalaoManual_Atual"
				colvarMudouEscalaoManual_Atual.DataType = DbType.Boolean
				colvarMudouEscalaoManual_Atual.MaxLength = 0
				colvarMudouEscalaoManual_Atual.AutoIncrement = False
				colvarMudouEscalaoManual_Atual.IsNullable = True
				colvarMudouEscalaoManual_Atual.IsPrimaryKey = False
				colvarMudouEscalaoManual_Atual.IsForeignKey = False
				colvarMudouEscalaoManual_Atual.IsReadOnly = False
				schema.Columns.Add(colvarMudouEscalaoManual_Atual)

				' Position 38, mirrors position 14.
				Dim colvarFichaIncompleta_Atual As New TableSchema.TableColumn(schema)
				colvarFichaIncompleta_Atual.ColumnName = "FichaIncompleta_Atual"
				colvarFichaIncompleta_Atual.DataType = DbType.Boolean
				colvarFichaIncompleta_Atual.MaxLength = 0
				colvarFichaIncompleta_Atual.AutoIncrement = False
				colvarFichaIncompleta_Atual.IsNullable = True
				colvarFichaIncompleta_Atual.IsPrimaryKey = False
				colvarFichaIncompleta_Atual.IsForeignKey = False
				colvarFichaIncompleta_Atual.IsReadOnly = False
				schema.Columns.Add(colvarFichaIncompleta_Atual)

				' Position 39, mirrors position 15.
				Dim colvarAlunoNEE_Atual As New TableSchema.TableColumn(schema)
				colvarAlunoNEE_Atual.ColumnName = "AlunoNEE_Atual"
				colvarAlunoNEE_Atual.DataType = DbType.Boolean
				colvarAlunoNEE_Atual.MaxLength = 0
				colvarAlunoNEE_Atual.AutoIncrement = False
				colvarAlunoNEE_Atual.IsNullable = True
				colvarAlunoNEE_Atual.IsPrimaryKey = False
				colvarAlunoNEE_Atual.IsForeignKey = False
				colvarAlunoNEE_Atual.IsReadOnly = False
				schema.Columns.Add(colvarAlunoNEE_Atual)

				' Position 40, mirrors position 16.
				Dim colvarEmprestimoLivros_Atual As New TableSchema.TableColumn(schema)
				colvarEmprestimoLivros_Atual.ColumnName = "EmprestimoLivros_Atual"
				colvarEmprestimoLivros_Atual.DataType = DbType.Boolean
				colvarEmprestimoLivros_Atual.MaxLength = 0
				colvarEmprestimoLivros_Atual.AutoIncrement = False
				colvarEmprestimoLivros_Atual.IsNullable = True
				colvarEmprestimoLivros_Atual.IsPrimaryKey = False
				colvarEmprestimoLivros_Atual.IsForeignKey = False
				colvarEmprestimoLivros_Atual.IsReadOnly = False
				schema.Columns.Add(colvarEmprestimoLivros_Atual)

				' Position 41, mirrors position 17.
				Dim colvarSemLivros_Atual As New TableSchema.TableColumn(schema)
				colvarSemLivros_Atual.ColumnName = "SemLivros_Atual"
				colvarSemLivros_Atual.DataType = DbType.Boolean
				colvarSemLivros_Atual.MaxLength = 0
				colvarSemLivros_Atual.AutoIncrement = False
				colvarSemLivros_Atual.IsNullable = True
				colvarSemLivros_Atual.IsPrimaryKey = False
				colvarSemLivros_Atual.IsForeignKey = False
				colvarSemLivros_Atual.IsReadOnly = False
				schema.Columns.Add(colvarSemLivros_Atual)

				' Position 42, mirrors position 18.
				Dim colvarInstitucionalizado_Atual As New TableSchema.TableColumn(schema)
				colvarInstitucionalizado_Atual.ColumnName = "Institucionalizado_Atual"
				colvarInstitucionalizado_Atual.DataType = DbType.Boolean
				colvarInstitucionalizado_Atual.MaxLength = 0
				colvarInstitucionalizado_Atual.AutoIncrement = False
				colvarInstitucionalizado_Atual.IsNullable = True
				colvarInstitucionalizado_Atual.IsPrimaryKey = False
				colvarInstitucionalizado_Atual.IsForeignKey = False
				colvarInstitucionalizado_Atual.IsReadOnly = False
				schema.Columns.Add(colvarInstitucionalizado_Atual)

				' Position 43, mirrors position 19.
				Dim colvarRsi_Atual As New TableSchema.TableColumn(schema)
				colvarRsi_Atual.ColumnName = "Rsi_Atual"
				colvarRsi_Atual.DataType = DbType.Boolean
				colvarRsi_Atual.MaxLength = 0
				colvarRsi_Atual.AutoIncrement = False
				colvarRsi_Atual.IsNullable = True
				colvarRsi_Atual.IsPrimaryKey = False
				colvarRsi_Atual.IsForeignKey = False
				colvarRsi_Atual.IsReadOnly = False
				schema.Columns.Add(colvarRsi_Atual)

				' Position 44, mirrors position 20.
				Dim colvarTemIrmaos_Atual As New TableSchema.TableColumn(schema)
				colvarTemIrmaos_Atual.ColumnName = "TemIrmaos_Atual"
				colvarTemIrmaos_Atual.DataType = DbType.Boolean
				colvarTemIrmaos_Atual.MaxLength = 0
				colvarTemIrmaos_Atual.AutoIncrement = False
				colvarTemIrmaos_Atual.IsNullable = True
				colvarTemIrmaos_Atual.IsPrimaryKey = False
				colvarTemIrmaos_Atual.IsForeignKey = False
				colvarTemIrmaos_Atual.IsReadOnly = False
				schema.Columns.Add(colvarTemIrmaos_Atual)

				' Position 45, String, mirrors position 21.
				Dim colvarObservacoes_Atual As New TableSchema.TableColumn(schema)
				colvarObservacoes_Atual.ColumnName = "Observacoes_Atual"
				colvarObservacoes_Atual.DataType = DbType.String
				colvarObservacoes_Atual.MaxLength = 0
				colvarObservacoes_Atual.AutoIncrement = False
				colvarObservacoes_Atual.IsNullable = True
				colvarObservacoes_Atual.IsPrimaryKey = False
				colvarObservacoes_Atual.IsForeignKey = False
				colvarObservacoes_Atual.IsReadOnly = False
				schema.Columns.Add(colvarObservacoes_Atual)

				' Position 46, mirrors position 22.
				Dim colvarNaoAtribuirAse_Atual As New TableSchema.TableColumn(schema)
				colvarNaoAtribuirAse_Atual.ColumnName = "NaoAtribuirAse_Atual"
				colvarNaoAtribuirAse_Atual.DataType = DbType.Boolean
				colvarNaoAtribuirAse_Atual.MaxLength = 0
				colvarNaoAtribuirAse_Atual.AutoIncrement = False
				colvarNaoAtribuirAse_Atual.IsNullable = True
				colvarNaoAtribuirAse_Atual.IsPrimaryKey = False
				colvarNaoAtribuirAse_Atual.IsForeignKey = False
				colvarNaoAtribuirAse_Atual.IsReadOnly = False
				schema.Columns.Add(colvarNaoAtribuirAse_Atual)

				' Position 47, Int32, mirrors position 23. NULL reads as 0.
				Dim colvarEscAbonoFamilia_Atual As New TableSchema.TableColumn(schema)
				colvarEscAbonoFamilia_Atual.ColumnName = "EscAbonoFamilia_Atual"
				colvarEscAbonoFamilia_Atual.DataType = DbType.Int32
				colvarEscAbonoFamilia_Atual.MaxLength = 0
				colvarEscAbonoFamilia_Atual.AutoIncrement = False
				colvarEscAbonoFamilia_Atual.IsNullable = True
				colvarEscAbonoFamilia_Atual.IsPrimaryKey = False
				colvarEscAbonoFamilia_Atual.IsForeignKey = False
				colvarEscAbonoFamilia_Atual.IsReadOnly = False
				schema.Columns.Add(colvarEscAbonoFamilia_Atual)

				' Position 48, mirrors position 24.
				Dim colvarMatriculaGalmelioAlunos_Atual As New TableSchema.TableColumn(schema)
				colvarMatriculaGalmelioAlunos_Atual.ColumnName = "MatriculaGalmelioAlunos_Atual"
				colvarMatriculaGalmelioAlunos_Atual.DataType = DbType.Boolean
				colvarMatriculaGalmelioAlunos_Atual.MaxLength = 0
				colvarMatriculaGalmelioAlunos_Atual.AutoIncrement = False
				colvarMatriculaGalmelioAlunos_Atual.IsNullable = True
				colvarMatriculaGalmelioAlunos_Atual.IsPrimaryKey = False
				colvarMatriculaGalmelioAlunos_Atual.IsForeignKey = False
				colvarMatriculaGalmelioAlunos_Atual.IsReadOnly = False
				schema.Columns.Add(colvarMatriculaGalmelioAlunos_Atual)

				' Position 49, mirrors position 25.
				Dim colvarMatriculaGalmelioProfissional_Atual As New TableSchema.TableColumn(schema)
				colvarMatriculaGalmelioProfissional_Atual.ColumnName = "MatriculaGalmelioProfissional_Atual"
				colvarMatriculaGalmelioProfissional_Atual.DataType = DbType.Boolean
				colvarMatriculaGalmelioProfissional_Atual.MaxLength = 0
				colvarMatriculaGalmelioProfissional_Atual.AutoIncrement = False
				colvarMatriculaGalmelioProfissional_Atual.IsNullable = True
				colvarMatriculaGalmelioProfissional_Atual.IsPrimaryKey = False
				colvarMatriculaGalmelioProfissional_Atual.IsForeignKey = False
				colvarMatriculaGalmelioProfissional_Atual.IsReadOnly = False
				schema.Columns.Add(colvarMatriculaGalmelioProfissional_Atual)

				' Position 50, mirrors position 26.
				Dim colvarMatriculaGalmelioEFA_Atual As New TableSchema.TableColumn(schema)
				colvarMatriculaGalmelioEFA_Atual.ColumnName = "MatriculaGalmelioEFA_Atual"
				colvarMatriculaGalmelioEFA_Atual.DataType = DbType.Boolean
				colvarMatriculaGalmelioEFA_Atual.MaxLength = 0
				colvarMatriculaGalmelioEFA_Atual.AutoIncrement = False
				colvarMatriculaGalmelioEFA_Atual.IsNullable = True
				colvarMatriculaGalmelioEFA_Atual.IsPrimaryKey = False
				colvarMatriculaGalmelioEFA_Atual.IsForeignKey = False
				colvarMatriculaGalmelioEFA_Atual.IsReadOnly = False
				schema.Columns.Add(colvarMatriculaGalmelioEFA_Atual)

				' Position 51, DateTime, mirrors position 27. NULL reads as 1 January 1900.
				Dim colvarDataUltimaAlteracao_Atual As New TableSchema.TableColumn(schema)
				colvarDataUltimaAlteracao_Atual.ColumnName = "DataUltimaAlteracao_Atual"
				colvarDataUltimaAlteracao_Atual.DataType = DbType.DateTime
				colvarDataUltimaAlteracao_Atual.MaxLength = 0
				colvarDataUltimaAlteracao_Atual.AutoIncrement = False
				colvarDataUltimaAlteracao_Atual.IsNullable = True
				colvarDataUltimaAlteracao_Atual.IsPrimaryKey = False
				colvarDataUltimaAlteracao_Atual.IsForeignKey = False
				colvarDataUltimaAlteracao_Atual.IsReadOnly = False
				schema.Columns.Add(colvarDataUltimaAlteracao_Atual)

				' Position 52, String; this closes the _Atual group.
				Dim colvarObservacoesAlteracao_Atual As New TableSchema.TableColumn(schema)
				colvarObservacoesAlteracao_Atual.ColumnName = "ObservacoesAlteracao_Atual"
				colvarObservacoesAlteracao_Atual.DataType = DbType.String
				colvarObservacoesAlteracao_Atual.MaxLength = 0
				colvarObservacoesAlteracao_Atual.AutoIncrement = False
				colvarObservacoesAlteracao_Atual.IsNullable = True
				colvarObservacoesAlteracao_Atual.IsPrimaryKey = False
				colvarObservacoesAlteracao_Atual.IsForeignKey = False
				colvarObservacoesAlteracao_Atual.IsReadOnly = False
				schema.Columns.Add(colvarObservacoesAlteracao_Atual)

				' Positions 53 to 56 hold the CreatedOn, CreatedBy, ModifiedOn and ModifiedBy
				' columns, declared as ordinary nullable columns. The DateTime pair gets the same
				' 1900-01-01 substitution as the other dates.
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

				' Position 54, String.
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

				' Position 55, DateTime.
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

				' Position 56, the last Add. Its index is the highest one read in the Typed
				' Columns region, so the column count here is 57.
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

				' The Schema property tests BaseSchema for Nothing, so this assignment is what
				' stops it from rebuilding on later calls. The same object is then registered with
				' the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_CandidaturasLog", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table. It reads Schema rather than BaseSchema, so calling
		''' it first on a cold type still builds the schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Primary-key accessor, read as a plain Integer because the column is non-nullable. The
		''' setter writes through SetColumnValue like any other property, even though AutoIncrement
		''' marks the column as database-assigned.
		''' </summary>
		<XmlAttribute("Pk_CandidaturasLog")> _
		Public Property Pk_CandidaturasLog() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_CandidaturasLog)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CandidaturasLog, value)
			End Set
		End Property

		''' <summary>
		''' Pattern shared by every value-typed nullable column. The getter reads Nullable(Of
		''' Integer) and turns NULL into 0, so a stored 0 and a NULL both return 0. The setter has
		''' no reverse mapping: assigning 0 stores 0, never NULL.
		''' </summary>
		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				' Is Nothing on a Nullable(Of Integer) is True exactly when the cell carries no
				' value.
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
		''' Companion that exposes and controls NULL for FK_Aluno. Get is True only for a non-NULL
		''' cell. Set False writes NULL. Set True fills 0 only when the cell is NULL: a cell holding
		''' 57 stays 57, while a NULL cell becomes 0. XmlIgnore keeps it out of XML, so a NULL cell
		''' serializes through Fk_Aluno as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first so that HasValue = True never overwrites a value
				' that is already present.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					' Nothing passed to SetColumnValue is how every HasValue setter in this class
					' writes NULL.
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. An AnoLectivo never set and one explicitly set to 0 both return 0 here;
		''' only AnoLectivoHasValue separates them.
		''' </summary>
		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL AnoLectivo stores 0; False clears it to NULL whatever it held; True on a
		''' cell already holding a value leaves it unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns get no substitution and no HasValue companion. Assigning Nothing passes
		''' Nothing to SetColumnValue, the same call the HasValue setters use to write NULL.
		''' </summary>
		<XmlAttribute("TipoLOG")> _
		Public Property TipoLOG() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoLOG)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoLOG, value)
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 mapping as Fk_Aluno, applied to FK_Candidatura at schema position 4.
		''' </summary>
		<XmlAttribute("Fk_Candidatura")> _
		Public Property Fk_Candidatura() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Candidatura)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Candidatura, value)
			End Set
		End Property

		''' <summary>
		''' Get True means FK_Candidatura is non-NULL. Set True on a NULL cell stores 0; set False
		''' stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_CandidaturaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Candidatura) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Candidatura)
				If Not value Then
					SetColumnValue(Columns.Fk_Candidatura, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Candidatura, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL FK_Matricula_Inicial reads as 0; its _Atual counterpart is Fk_Matricula_Atual.
		''' </summary>
		<XmlAttribute("Fk_Matricula_Inicial")> _
		Public Property Fk_Matricula_Inicial() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula_Inicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Controls NULL for FK_Matricula_Inicial. Setting True twice in a row is harmless: the
		''' second call sees a non-NULL 0 and writes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Matricula_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula_Inicial)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula_Inicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL FK_Ano_Inicial reads as 0.
		''' </summary>
		<XmlAttribute("Fk_Ano_Inicial")> _
		Public Property Fk_Ano_Inicial() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano_Inicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Ano_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL; True fills 0 only on a NULL cell.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Ano_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano_Inicial)
				If Not value Then
					SetColumnValue(Columns.Fk_Ano_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Ano_Inicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL FK_Turma_Inicial reads as 0.
		''' </summary>
		<XmlAttribute("Fk_Turma_Inicial")> _
		Public Property Fk_Turma_Inicial() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma_Inicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Same NULL control as the other Integer companions, for FK_Turma_Inicial.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Turma_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma_Inicial)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma_Inicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returned exactly as GetColumnValue(Of String) yields it; no empty-string or default
		''' substitution happens here.
		''' </summary>
		<XmlAttribute("NomeTurma_Inicial")> _
		Public Property NomeTurma_Inicial() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeTurma_Inicial)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeTurma_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Boolean variant of the pattern: NULL reads as False. A NULL Repetente_Inicial and a
		''' stored False both return False, so Repetente_InicialHasValue is needed to tell them
		''' apart.
		''' </summary>
		<XmlAttribute("Repetente_Inicial")> _
		Public Property Repetente_Inicial() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Repetente_Inicial)
				If columnValue Is Nothing Then
					' False is the substitute for NULL in every Boolean getter in this class.
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Repetente_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Boolean companion. Set False writes NULL. Set True on a NULL cell writes False, not
		''' True, so afterwards the value still reads False while HasValue reads True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Repetente_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Repetente_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Repetente_Inicial)
				If Not value Then
					SetColumnValue(Columns.Repetente_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					' Filling with False keeps the visible value unchanged; only the NULL state
					' flips.
					SetColumnValue(Columns.Repetente_Inicial, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL FK_Escalao_Inicial reads as 0.
		''' </summary>
		<XmlAttribute("Fk_Escalao_Inicial")> _
		Public Property Fk_Escalao_Inicial() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escalao_Inicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escalao_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Controls NULL for FK_Escalao_Inicial; True fills 0 only when the cell is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Escalao_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escalao_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escalao_Inicial)
				If Not value Then
					SetColumnValue(Columns.Fk_Escalao_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escalao_Inicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Decimal variant: NULL reads as 0D. A stored 0.00 and NULL both return 0 here.
		''' </summary>
		<XmlAttribute("ValorCapitacao_Inicial")> _
		Public Property ValorCapitacao_Inicial() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorCapitacao_Inicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorCapitacao_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Set True on a NULL ValorCapitacao_Inicial writes 0; an existing amount such as 12.50 is
		''' left as it is.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorCapitacao_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorCapitacao_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorCapitacao_Inicial)
				If Not value Then
					SetColumnValue(Columns.ValorCapitacao_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorCapitacao_Inicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL NumeroElementosAgregado_Inicial reads as 0.
		''' </summary>
		<XmlAttribute("NumeroElementosAgregado_Inicial")> _
		Public Property NumeroElementosAgregado_Inicial() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroElementosAgregado_Inicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroElementosAgregado_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' False clears NumeroElementosAgregado_Inicial to NULL; True fills 0 only on a NULL cell.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroElementosAgregado_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroElementosAgregado_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroElementosAgregado_Inicial)
				If Not value Then
					SetColumnValue(Columns.NumeroElementosAgregado_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroElementosAgregado_Inicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL MudouEscalaoManual_Inicial reads as False.
		''' </summary>
		<XmlAttribute("MudouEscalaoManual_Inicial")> _
		Public Property MudouEscalaoManual_Inicial() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MudouEscalaoManual_Inicial)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MudouEscalaoManual_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Set True on a NULL cell writes False; set False writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property MudouEscalaoManual_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MudouEscalaoManual_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MudouEscalaoManual_Inicial)
				If Not value Then
					SetColumnValue(Columns.MudouEscalaoManual_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MudouEscalaoManual_Inicial, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL FichaIncompleta_Inicial reads as False.
		''' </summary>
		<XmlAttribute("FichaIncompleta_Inicial")> _
		Public Property FichaIncompleta_Inicial() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.FichaIncompleta_Inicial)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.FichaIncompleta_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for FichaIncompleta_Inicial.
		''' </summary>
		<XmlIgnore()> _
		Public Property FichaIncompleta_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.FichaIncompleta_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.FichaIncompleta_Inicial)
				If Not value Then
					SetColumnValue(Columns.FichaIncompleta_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FichaIncompleta_Inicial, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL AlunoNEE_Inicial reads as False.
		''' </summary>
		<XmlAttribute("AlunoNEE_Inicial")> _
		Public Property AlunoNEE_Inicial() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoNEE_Inicial)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AlunoNEE_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Controls NULL for AlunoNEE_Inicial; a stored True survives HasValue = True untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property AlunoNEE_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoNEE_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoNEE_Inicial)
				If Not value Then
					SetColumnValue(Columns.AlunoNEE_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AlunoNEE_Inicial, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL EmprestimoLivros_Inicial reads as False.
		''' </summary>
		<XmlAttribute("EmprestimoLivros_Inicial")> _
		Public Property EmprestimoLivros_Inicial() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EmprestimoLivros_Inicial)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EmprestimoLivros_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for EmprestimoLivros_Inicial.
		''' </summary>
		<XmlIgnore()> _
		Public Property EmprestimoLivros_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EmprestimoLivros_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EmprestimoLivros_Inicial)
				If Not value Then
					SetColumnValue(Columns.EmprestimoLivros_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EmprestimoLivros_Inicial, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL SemLivros_Inicial reads as False.
		''' </summary>
		<XmlAttribute("SemLivros_Inicial")> _
		Public Property SemLivros_Inicial() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SemLivros_Inicial)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SemLivros_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for SemLivros_Inicial.
		''' </summary>
		<XmlIgnore()> _
		Public Property SemLivros_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SemLivros_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SemLivros_Inicial)
				If Not value Then
					SetColumnValue(Columns.SemLivros_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SemLivros_Inicial, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL Institucionalizado_Inicial reads as False.
		''' </summary>
		<XmlAttribute("Institucionalizado_Inicial")> _
		Public Property Institucionalizado_Inicial() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Institucionalizado_Inicial)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Institucionalizado_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for Institucionalizado_Inicial.
		''' </summary>
		<XmlIgnore()> _
		Public Property Institucionalizado_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Institucionalizado_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Institucionalizado_Inicial)
				If Not value Then
					SetColumnValue(Columns.Institucionalizado_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Institucionalizado_Inicial, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL Rsi_Inicial reads as False.
		''' </summary>
		<XmlAttribute("Rsi_Inicial")> _
		Public Property Rsi_Inicial() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rsi_Inicial)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Rsi_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for Rsi_Inicial.
		''' </summary>
		<XmlIgnore()> _
		Public Property Rsi_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Rsi_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rsi_Inicial)
				If Not value Then
					SetColumnValue(Columns.Rsi_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Rsi_Inicial, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL TemIrmaos_Inicial reads as False.
		''' </summary>
		<XmlAttribute("TemIrmaos_Inicial")> _
		Public Property TemIrmaos_Inicial() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemIrmaos_Inicial)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemIrmaos_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for TemIrmaos_Inicial.
		''' </summary>
		<XmlIgnore()> _
		Public Property TemIrmaos_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemIrmaos_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemIrmaos_Inicial)
				If Not value Then
					SetColumnValue(Columns.TemIrmaos_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemIrmaos_Inicial, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String pass-through with no substitution, like TipoLOG.
		''' </summary>
		<XmlAttribute("Observacoes_Inicial")> _
		Public Property Observacoes_Inicial() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacoes_Inicial)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' NULL NaoAtribuirAse_Inicial reads as False.
		''' </summary>
		<XmlAttribute("NaoAtribuirAse_Inicial")> _
		Public Property NaoAtribuirAse_Inicial() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NaoAtribuirAse_Inicial)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NaoAtribuirAse_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for NaoAtribuirAse_Inicial.
		''' </summary>
		<XmlIgnore()> _
		Public Property NaoAtribuirAse_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NaoAtribuirAse_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NaoAtribuirAse_Inicial)
				If Not value Then
					SetColumnValue(Columns.NaoAtribuirAse_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NaoAtribuirAse_Inicial, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer, not Boolean, so NULL reads as 0.
		''' </summary>
		<XmlAttribute("EscAbonoFamilia_Inicial")> _
		Public Property EscAbonoFamilia_Inicial() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscAbonoFamilia_Inicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.EscAbonoFamilia_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Set True on a NULL EscAbonoFamilia_Inicial writes 0, the Integer default, rather than
		''' False.
		''' </summary>
		<XmlIgnore()> _
		Public Property EscAbonoFamilia_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.EscAbonoFamilia_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscAbonoFamilia_Inicial)
				If Not value Then
					SetColumnValue(Columns.EscAbonoFamilia_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EscAbonoFamilia_Inicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL MatriculaGalmelioAlunos_Inicial reads as False.
		''' </summary>
		<XmlAttribute("MatriculaGalmelioAlunos_Inicial")> _
		Public Property MatriculaGalmelioAlunos_Inicial() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioAlunos_Inicial)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MatriculaGalmelioAlunos_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for MatriculaGalmelioAlunos_Inicial.
		''' </summary>
		<XmlIgnore()> _
		Public Property MatriculaGalmelioAlunos_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioAlunos_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioAlunos_Inicial)
				If Not value Then
					SetColumnValue(Columns.MatriculaGalmelioAlunos_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MatriculaGalmelioAlunos_Inicial, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL MatriculaGalmelioProfissional_Inicial reads as False.
		''' </summary>
		<XmlAttribute("MatriculaGalmelioProfissional_Inicial")> _
		Public Property MatriculaGalmelioProfissional_Inicial() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioProfissional_Inicial)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MatriculaGalmelioProfissional_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for MatriculaGalmelioProfissional_Inicial.
		''' </summary>
		<XmlIgnore()> _
		Public Property MatriculaGalmelioProfissional_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioProfissional_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioProfissional_Inicial)
				If Not value Then
					SetColumnValue(Columns.MatriculaGalmelioProfissional_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MatriculaGalmelioProfissional_Inicial, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL MatriculaGalmelioEFA_Inicial reads as False.
		''' </summary>
		<XmlAttribute("MatriculaGalmelioEFA_Inicial")> _
		Public Property MatriculaGalmelioEFA_Inicial() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioEFA_Inicial)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MatriculaGalmelioEFA_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for MatriculaGalmelioEFA_Inicial.
		''' </summary>
		<XmlIgnore()> _
		Public Property MatriculaGalmelioEFA_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioEFA_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioEFA_Inicial)
				If Not value Then
					SetColumnValue(Columns.MatriculaGalmelioEFA_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MatriculaGalmelioEFA_Inicial, False)
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime variant: NULL reads as 1 January 1900. A genuinely stored 1900-01-01 and a NULL
		''' return the same value, so DataUltimaAlteracao_InicialHasValue is the only reliable test.
		''' </summary>
		<XmlAttribute("DataUltimaAlteracao_Inicial")> _
		Public Property DataUltimaAlteracao_Inicial() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataUltimaAlteracao_Inicial)
				If columnValue Is Nothing Then
					' A fresh DateTime is built on each NULL read; the same literal is used by
					' every DateTime getter and HasValue setter in this class.
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataUltimaAlteracao_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' Set True on a NULL cell stores 1900-01-01, which then reads back unchanged while
		''' HasValue reports True. Set False writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataUltimaAlteracao_InicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataUltimaAlteracao_Inicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataUltimaAlteracao_Inicial)
				If Not value Then
					SetColumnValue(Columns.DataUltimaAlteracao_Inicial, Nothing)
				ElseIf columnValue Is Nothing Then
					' Filling with the same date the getter substitutes keeps the visible value
					' stable across the NULL-to-value transition.
					SetColumnValue(Columns.DataUltimaAlteracao_Inicial, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' String pass-through with no substitution.
		''' </summary>
		<XmlAttribute("ObservacoesAlteracao_Inicial")> _
		Public Property ObservacoesAlteracao_Inicial() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObservacoesAlteracao_Inicial)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObservacoesAlteracao_Inicial, value)
			End Set
		End Property

		''' <summary>
		''' First of the _Atual accessors; NULL FK_Matricula_Atual reads as 0, matching
		''' Fk_Matricula_Inicial.
		''' </summary>
		<XmlAttribute("Fk_Matricula_Atual")> _
		Public Property Fk_Matricula_Atual() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula_Atual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Controls NULL for FK_Matricula_Atual; True fills 0 only when the cell is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Matricula_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula_Atual)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula_Atual, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL FK_Ano_Atual reads as 0.
		''' </summary>
		<XmlAttribute("Fk_Ano_Atual")> _
		Public Property Fk_Ano_Atual() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano_Atual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Ano_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Same Integer NULL control, for FK_Ano_Atual.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Ano_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano_Atual)
				If Not value Then
					SetColumnValue(Columns.Fk_Ano_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Ano_Atual, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL FK_Turma_Atual reads as 0.
		''' </summary>
		<XmlAttribute("Fk_Turma_Atual")> _
		Public Property Fk_Turma_Atual() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma_Atual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Same Integer NULL control, for FK_Turma_Atual.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Turma_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma_Atual)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma_Atual, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String pass-through, counterpart of NomeTurma_Inicial.
		''' </summary>
		<XmlAttribute("NomeTurma_Atual")> _
		Public Property NomeTurma_Atual() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeTurma_Atual)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeTurma_Atual, value)
			End Set
		End Property

		''' <summary>
		''' NULL Repetente_Atual reads as False.
		''' </summary>
		<XmlAttribute("Repetente_Atual")> _
		Public Property Repetente_Atual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Repetente_Atual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Repetente_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Set True on a NULL Repetente_Atual writes False; set False writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Repetente_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Repetente_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Repetente_Atual)
				If Not value Then
					SetColumnValue(Columns.Repetente_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Repetente_Atual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL FK_Escalao_Atual reads as 0.
		''' </summary>
		<XmlAttribute("Fk_Escalao_Atual")> _
		Public Property Fk_Escalao_Atual() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escalao_Atual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escalao_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Same Integer NULL control, for FK_Escalao_Atual.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Escalao_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escalao_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escalao_Atual)
				If Not value Then
					SetColumnValue(Columns.Fk_Escalao_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escalao_Atual, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL ValorCapitacao_Atual reads as 0D.
		''' </summary>
		<XmlAttribute("ValorCapitacao_Atual")> _
		Public Property ValorCapitacao_Atual() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorCapitacao_Atual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorCapitacao_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Set True on a NULL ValorCapitacao_Atual writes 0; an existing amount is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorCapitacao_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorCapitacao_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorCapitacao_Atual)
				If Not value Then
					SetColumnValue(Columns.ValorCapitacao_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorCapitacao_Atual, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL NumeroElementosAgregado_Atual reads as 0.
		''' </summary>
		<XmlAttribute("NumeroElementosAgregado_Atual")> _
		Public Property NumeroElementosAgregado_Atual() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroElementosAgregado_Atual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroElementosAgregado_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Same Integer NULL control, for NumeroElementosAgregado_Atual.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroElementosAgregado_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroElementosAgregado_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroElementosAgregado_Atual)
				If Not value Then
					SetColumnValue(Columns.NumeroElementosAgregado_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroElementosAgregado_Atual, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL MudouEscalaoManual_Atual reads as False.
		''' </summary>
		<XmlAttribute("MudouEscalaoManual_Atual")> _
		Public Property MudouEscalaoManual_Atual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MudouEscalaoManual_Atual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MudouEscalaoManual_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for MudouEscalaoManual_Atual.
		''' </summary>
		<XmlIgnore()> _
		Public Property MudouEscalaoManual_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MudouEscalaoManual_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MudouEscalaoManual_Atual)
				If Not value Then
					SetColumnValue(Columns.MudouEscalaoManual_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MudouEscalaoManual_Atual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL FichaIncompleta_Atual reads as False.
		''' </summary>
		<XmlAttribute("FichaIncompleta_Atual")> _
		Public Property FichaIncompleta_Atual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.FichaIncompleta_Atual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.FichaIncompleta_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for FichaIncompleta_Atual.
		''' </summary>
		<XmlIgnore()> _
		Public Property FichaIncompleta_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.FichaIncompleta_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.FichaIncompleta_Atual)
				If Not value Then
					SetColumnValue(Columns.FichaIncompleta_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FichaIncompleta_Atual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL AlunoNEE_Atual reads as False.
		''' </summary>
		<XmlAttribute("AlunoNEE_Atual")> _
		Public Property AlunoNEE_Atual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoNEE_Atual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AlunoNEE_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for AlunoNEE_Atual.
		''' </summary>
		<XmlIgnore()> _
		Public Property AlunoNEE_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoNEE_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoNEE_Atual)
				If Not value Then
					SetColumnValue(Columns.AlunoNEE_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AlunoNEE_Atual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL EmprestimoLivros_Atual reads as False.
		''' </summary>
		<XmlAttribute("EmprestimoLivros_Atual")> _
		Public Property EmprestimoLivros_Atual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EmprestimoLivros_Atual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EmprestimoLivros_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for EmprestimoLivros_Atual.
		''' </summary>
		<XmlIgnore()> _
		Public Property EmprestimoLivros_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EmprestimoLivros_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EmprestimoLivros_Atual)
				If Not value Then
					SetColumnValue(Columns.EmprestimoLivros_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EmprestimoLivros_Atual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL SemLivros_Atual reads as False.
		''' </summary>
		<XmlAttribute("SemLivros_Atual")> _
		Public Property SemLivros_Atual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SemLivros_Atual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SemLivros_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for SemLivros_Atual.
		''' </summary>
		<XmlIgnore()> _
		Public Property SemLivros_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SemLivros_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SemLivros_Atual)
				If Not value Then
					SetColumnValue(Columns.SemLivros_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SemLivros_Atual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL Institucionalizado_Atual reads as False.
		''' </summary>
		<XmlAttribute("Institucionalizado_Atual")> _
		Public Property Institucionalizado_Atual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Institucionalizado_Atual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Institucionalizado_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for Institucionalizado_Atual.
		''' </summary>
		<XmlIgnore()> _
		Public Property Institucionalizado_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Institucionalizado_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Institucionalizado_Atual)
				If Not value Then
					SetColumnValue(Columns.Institucionalizado_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Institucionalizado_Atual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL Rsi_Atual reads as False.
		''' </summary>
		<XmlAttribute("Rsi_Atual")> _
		Public Property Rsi_Atual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rsi_Atual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Rsi_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for Rsi_Atual.
		''' </summary>
		<XmlIgnore()> _
		Public Property Rsi_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Rsi_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rsi_Atual)
				If Not value Then
					SetColumnValue(Columns.Rsi_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Rsi_Atual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL TemIrmaos_Atual reads as False.
		''' </summary>
		<XmlAttribute("TemIrmaos_Atual")> _
		Public Property TemIrmaos_Atual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemIrmaos_Atual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemIrmaos_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for TemIrmaos_Atual.
		''' </summary>
		<XmlIgnore()> _
		Public Property TemIrmaos_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemIrmaos_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemIrmaos_Atual)
				If Not value Then
					SetColumnValue(Columns.TemIrmaos_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemIrmaos_Atual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String pass-through, counterpart of Observacoes_Inicial.
		''' </summary>
		<XmlAttribute("Observacoes_Atual")> _
		Public Property Observacoes_Atual() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacoes_Atual)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes_Atual, value)
			End Set
		End Property

		''' <summary>
		''' NULL NaoAtribuirAse_Atual reads as False.
		''' </summary>
		<XmlAttribute("NaoAtribuirAse_Atual")> _
		Public Property NaoAtribuirAse_Atual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NaoAtribuirAse_Atual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NaoAtribuirAse_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for NaoAtribuirAse_Atual.
		''' </summary>
		<XmlIgnore()> _
		Public Property NaoAtribuirAse_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NaoAtribuirAse_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NaoAtribuirAse_Atual)
				If Not value Then
					SetColumnValue(Columns.NaoAtribuirAse_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NaoAtribuirAse_Atual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer, like its _Inicial counterpart, so NULL reads as 0.
		''' </summary>
		<XmlAttribute("EscAbonoFamilia_Atual")> _
		Public Property EscAbonoFamilia_Atual() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscAbonoFamilia_Atual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.EscAbonoFamilia_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Set True on a NULL EscAbonoFamilia_Atual writes 0, not False.
		''' </summary>
		<XmlIgnore()> _
		Public Property EscAbonoFamilia_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.EscAbonoFamilia_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscAbonoFamilia_Atual)
				If Not value Then
					SetColumnValue(Columns.EscAbonoFamilia_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EscAbonoFamilia_Atual, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL MatriculaGalmelioAlunos_Atual reads as False.
		''' </summary>
		<XmlAttribute("MatriculaGalmelioAlunos_Atual")> _
		Public Property MatriculaGalmelioAlunos_Atual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioAlunos_Atual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MatriculaGalmelioAlunos_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for MatriculaGalmelioAlunos_Atual.
		''' </summary>
		<XmlIgnore()> _
		Public Property MatriculaGalmelioAlunos_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioAlunos_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioAlunos_Atual)
				If Not value Then
					SetColumnValue(Columns.MatriculaGalmelioAlunos_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MatriculaGalmelioAlunos_Atual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL MatriculaGalmelioProfissional_Atual reads as False.
		''' </summary>
		<XmlAttribute("MatriculaGalmelioProfissional_Atual")> _
		Public Property MatriculaGalmelioProfissional_Atual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioProfissional_Atual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MatriculaGalmelioProfissional_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for MatriculaGalmelioProfissional_Atual.
		''' </summary>
		<XmlIgnore()> _
		Public Property MatriculaGalmelioProfissional_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioProfissional_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioProfissional_Atual)
				If Not value Then
					SetColumnValue(Columns.MatriculaGalmelioProfissional_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MatriculaGalmelioProfissional_Atual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL MatriculaGalmelioEFA_Atual reads as False.
		''' </summary>
		<XmlAttribute("MatriculaGalmelioEFA_Atual")> _
		Public Property MatriculaGalmelioEFA_Atual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioEFA_Atual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MatriculaGalmelioEFA_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Same Boolean NULL control, for MatriculaGalmelioEFA_Atual.
		''' </summary>
		<XmlIgnore()> _
		Public Property MatriculaGalmelioEFA_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioEFA_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioEFA_Atual)
				If Not value Then
					SetColumnValue(Columns.MatriculaGalmelioEFA_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MatriculaGalmelioEFA_Atual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL DataUltimaAlteracao_Atual reads as 1 January 1900, the same substitute as its
		''' _Inicial counterpart.
		''' </summary>
		<XmlAttribute("DataUltimaAlteracao_Atual")> _
		Public Property DataUltimaAlteracao_Atual() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataUltimaAlteracao_Atual)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataUltimaAlteracao_Atual, value)
			End Set
		End Property

		''' <summary>
		''' Set True on a NULL cell stores 1900-01-01; set False writes NULL; an existing date is
		''' left unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataUltimaAlteracao_AtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataUltimaAlteracao_Atual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataUltimaAlteracao_Atual)
				If Not value Then
					SetColumnValue(Columns.DataUltimaAlteracao_Atual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataUltimaAlteracao_Atual, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' String pass-through, counterpart of ObservacoesAlteracao_Inicial.
		''' </summary>
		<XmlAttribute("ObservacoesAlteracao_Atual")> _
		Public Property ObservacoesAlteracao_Atual() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObservacoesAlteracao_Atual)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObservacoesAlteracao_Atual, value)
			End Set
		End Property

		''' <summary>
		''' NULL CreatedOn reads as 1 January 1900, so callers comparing dates see that value for
		''' rows where the column was never written.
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
		''' Set True on a NULL CreatedOn stores 1900-01-01; set False writes NULL.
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
		''' String pass-through with no substitution.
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
		''' NULL ModifiedOn reads as 1 January 1900.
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
		''' Set True on a NULL ModifiedOn stores 1900-01-01; set False writes NULL.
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
		''' String pass-through with no substitution; this is the last mapped column.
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
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each accessor in this region goes through Schema, so it builds the schema lazily, then
		''' returns a column by fixed index. Each index equals the column's position in the Add
		''' sequence of GetTableSchema: index 0 is PK_CandidaturasLog, the first Add.
		''' </summary>
		Public Shared ReadOnly Property Pk_CandidaturasLogColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1, FK_Aluno, the second Add.
		''' </summary>
		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2, AnoLectivo.
		''' </summary>
		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3, TipoLOG.
		''' </summary>
		Public Shared ReadOnly Property TipoLOGColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4, FK_Candidatura.
		''' </summary>
		Public Shared ReadOnly Property Fk_CandidaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5, FK_Matricula_Inicial, the start of the _Inicial block.
		''' </summary>
		Public Shared ReadOnly Property Fk_Matricula_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6, FK_Ano_Inicial.
		''' </summary>
		Public Shared ReadOnly Property Fk_Ano_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7, FK_Turma_Inicial.
		''' </summary>
		Public Shared ReadOnly Property Fk_Turma_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8, NomeTurma_Inicial.
		''' </summary>
		Public Shared ReadOnly Property NomeTurma_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9, Repetente_Inicial.
		''' </summary>
		Public Shared ReadOnly Property Repetente_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10, FK_Escalao_Inicial.
		''' </summary>
		Public Shared ReadOnly Property Fk_Escalao_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Index 11, ValorCapitacao_Inicial.
		''' </summary>
		Public Shared ReadOnly Property ValorCapitacao_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Index 12, NumeroElementosAgregado_Inicial.
		''' </summary>
		Public Shared ReadOnly Property NumeroElementosAgregado_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13, MudouEscalaoManual_Inicial.
		''' </summary>
		Public Shared ReadOnly Property MudouEscalaoManual_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Index 14, FichaIncompleta_Inicial.
		''' </summary>
		Public Shared ReadOnly Property FichaIncompleta_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		''' <summary>
		''' Index 15, AlunoNEE_Inicial.
		''' </summary>
		Public Shared ReadOnly Property AlunoNEE_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		''' <summary>
		''' Index 16, EmprestimoLivros_Inicial.
		''' </summary>
		Public Shared ReadOnly Property EmprestimoLivros_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		''' <summary>
		''' Index 17, SemLivros_Inicial.
		''' </summary>
		Public Shared ReadOnly Property SemLivros_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		''' <summary>
		''' Index 18, Institucionalizado_Inicial.
		''' </summary>
		Public Shared ReadOnly Property Institucionalizado_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		''' <summary>
		''' Index 19, Rsi_Inicial.
		''' </summary>
		Public Shared ReadOnly Property Rsi_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		''' <summary>
		''' Index 20, TemIrmaos_Inicial.
		''' </summary>
		Public Shared ReadOnly Property TemIrmaos_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		''' <summary>
		''' Index 21, Observacoes_Inicial.
		''' </summary>
		Public Shared ReadOnly Property Observacoes_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		''' <summary>
		''' Index 22, NaoAtribuirAse_Inicial.
		''' </summary>
		Public Shared ReadOnly Property NaoAtribuirAse_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		''' <summary>
		''' Index 23, EscAbonoFamilia_Inicial.
		''' </summary>
		Public Shared ReadOnly Property EscAbonoFamilia_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		''' <summary>
		''' Index 24, MatriculaGalmelioAlunos_Inicial.
		''' </summary>
		Public Shared ReadOnly Property MatriculaGalmelioAlunos_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		''' <summary>
		''' Index 25, MatriculaGalmelioProfissional_Inicial.
		''' </summary>
		Public Shared ReadOnly Property MatriculaGalmelioProfissional_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		''' <summary>
		''' Index 26, MatriculaGalmelioEFA_Inicial.
		''' </summary>
		Public Shared ReadOnly Property MatriculaGalmelioEFA_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		''' <summary>
		''' Index 27, DataUltimaAlteracao_Inicial.
		''' </summary>
		Public Shared ReadOnly Property DataUltimaAlteracao_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		''' <summary>
		''' Index 28, ObservacoesAlteracao_Inicial, the end of the _Inicial block.
		''' </summary>
		Public Shared ReadOnly Property ObservacoesAlteracao_InicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		''' <summary>
		''' Index 29, FK_Matricula_Atual. Each _Atual index here is its _Inicial index plus 24 (5 +
		''' 24 = 29).
		''' </summary>
		Public Shared ReadOnly Property Fk_Matricula_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		''' <summary>
		''' Index 30, FK_Ano_Atual (6 + 24).
		''' </summary>
		Public Shared ReadOnly Property Fk_Ano_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		''' <summary>
		''' Index 31, FK_Turma_Atual (7 + 24).
		''' </summary>
		Public Shared ReadOnly Property Fk_Turma_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(31)
			End Get
		End Property

		''' <summary>
		''' Index 32, NomeTurma_Atual (8 + 24).
		''' </summary>
		Public Shared ReadOnly Property NomeTurma_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(32)
			End Get
		End Property

		''' <summary>
		''' Index 33, Repetente_Atual (9 + 24).
		''' </summary>
		Public Shared ReadOnly Property Repetente_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(33)
			End Get
		End Property

		''' <summary>
		''' Index 34, FK_Escalao_Atual (10 + 24).
		''' </summary>
		Public Shared ReadOnly Property Fk_Escalao_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(34)
			End Get
		End Property

		''' <summary>
		''' Index 35, ValorCapitacao_Atual (11 + 24).
		''' </summary>
		Public Shared ReadOnly Property ValorCapitacao_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(35)
			End Get
		End Property

		''' <summary>
		''' Index 36, NumeroElementosAgregado_Atual (12 + 24).
		''' </summary>
		Public Shared ReadOnly Property NumeroElementosAgregado_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(36)
			End Get
		End Property

		''' <summary>
		''' Index 37, MudouEscalaoManual_Atual (13 + 24).
		''' </summary>
		Public Shared ReadOnly Property MudouEscalaoManual_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(37)
			End Get
		End Property

		''' <summary>
		''' Index 38, FichaIncompleta_Atual (14 + 24).
		''' </summary>
		Public Shared ReadOnly Property FichaIncompleta_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(38)
			End Get
		End Property

		''' <summary>
		''' Index 39, AlunoNEE_Atual (15 + 24).
		''' </summary>
		Public Shared ReadOnly Property AlunoNEE_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(39)
			End Get
		End Property

		''' <summary>
		''' Index 40, EmprestimoLivros_Atual (16 + 24).
		''' </summary>
		Public Shared ReadOnly Property EmprestimoLivros_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(40)
			End Get
		End Property

		''' <summary>
		''' Index 41, SemLivros_Atual (17 + 24).
		''' </summary>
		Public Shared ReadOnly Property SemLivros_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(41)
			End Get
		End Property

		''' <summary>
		''' Index 42, Institucionalizado_Atual (18 + 24).
		''' </summary>
		Public Shared ReadOnly Property Institucionalizado_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(42)
			End Get
		End Property

		''' <summary>
		''' Index 43, Rsi_Atual (19 + 24).
		''' </summary>
		Public Shared ReadOnly Property Rsi_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(43)
			End Get
		End Property

		''' <summary>
		''' Index 44, TemIrmaos_Atual (20 + 24).
		''' </summary>
		Public Shared ReadOnly Property TemIrmaos_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(44)
			End Get
		End Property

		''' <summary>
		''' Index 45, Observacoes_Atual (21 + 24).
		''' </summary>
		Public Shared ReadOnly Property Observacoes_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(45)
			End Get
		End Property

		''' <summary>
		''' Index 46, NaoAtribuirAse_Atual (22 + 24).
		''' </summary>
		Public Shared ReadOnly Property NaoAtribuirAse_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(46)
			End Get
		End Property

		''' <summary>
		''' Index 47, EscAbonoFamilia_Atual (23 + 24).
		''' </summary>
		Public Shared ReadOnly Property EscAbonoFamilia_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(47)
			End Get
		End Property

		''' <summary>
		''' Index 48, MatriculaGalmelioAlunos_Atual (24 + 24).
		''' </summary>
		Public Shared ReadOnly Property MatriculaGalmelioAlunos_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(48)
			End Get
		End Property

		''' <summary>
		''' Index 49, MatriculaGalmelioProfissional_Atual (25 + 24).
		''' </summary>
		Public Shared ReadOnly Property MatriculaGalmelioProfissional_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(49)
			End Get
		End Property

		''' <summary>
		''' Index 50, MatriculaGalmelioEFA_Atual (26 + 24).
		''' </summary>
		Public Shared ReadOnly Property MatriculaGalmelioEFA_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(50)
			End Get
		End Property

		''' <summary>
		''' Index 51, DataUltimaAlteracao_Atual (27 + 24).
		''' </summary>
		Public Shared ReadOnly Property DataUltimaAlteracao_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(51)
			End Get
		End Property

		''' <summary>
		''' Index 52, ObservacoesAlteracao_Atual (28 + 24).
		''' </summary>
		Public Shared ReadOnly Property ObservacoesAlteracao_AtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(52)
			End Get
		End Property

		''' <summary>
		''' Index 53, CreatedOn.
		''' </summary>
		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(53)
			End Get
		End Property

		''' <summary>
		''' Index 54, CreatedBy.
		''' </summary>
		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(54)
			End Get
		End Property

		''' <summary>
		''' Index 55, ModifiedOn.
		''' </summary>
		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(55)
			End Get
		End Property

		''' <summary>
		''' Index 56, ModifiedBy, the last Add; an index of 57 or above would fall past the end of
		''' the 57-column list.
		''' </summary>
		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(56)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name keys used by every property's GetColumnValue and SetColumnValue call. Each
		''' string must match the ColumnName given in GetTableSchema, not the member name: the
		''' member Fk_Aluno holds "FK_Aluno", with the upper-case prefix the schema uses.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The key column keeps the schema spelling "PK_CandidaturasLog" while the member and
			''' the property use Pk_.
			''' </summary>
			Public Shared Pk_CandidaturasLog As String = "PK_CandidaturasLog"
			''' <summary>
			''' Every FK_ column follows the same rule: the member is spelled Fk_ and the string
			''' FK_, as in the schema.
			''' </summary>
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared TipoLOG As String = "TipoLOG"
			Public Shared Fk_Candidatura As String = "FK_Candidatura"
			Public Shared Fk_Matricula_Inicial As String = "FK_Matricula_Inicial"
			Public Shared Fk_Ano_Inicial As String = "FK_Ano_Inicial"
			Public Shared Fk_Turma_Inicial As String = "FK_Turma_Inicial"
			Public Shared NomeTurma_Inicial As String = "NomeTurma_Inicial"
			Public Shared Repetente_Inicial As String = "Repetente_Inicial"
			Public Shared Fk_Escalao_Inicial As String = "FK_Escalao_Inicial"
			Public Shared ValorCapitacao_Inicial As String = "ValorCapitacao_Inicial"
			Public Shared NumeroElementosAgregado_Inicial As String = "NumeroElementosAgregado_Inicial"
			Public Shared MudouEscalaoManual_Inicial As String = "MudouEscalaoManual_Inicial"
			Public Shared FichaIncompleta_Inicial As String = "FichaIncompleta_Inicial"
			Public Shared AlunoNEE_Inicial As String = "AlunoNEE_Inicial"
			Public Shared EmprestimoLivros_Inicial As String = "EmprestimoLivros_Inicial"
			Public Shared SemLivros_Inicial As String = "SemLivros_Inicial"
			Public Shared Institucionalizado_Inicial As String = "Institucionalizado_Inicial"
			Public Shared Rsi_Inicial As String = "Rsi_Inicial"
			Public Shared TemIrmaos_Inicial As String = "TemIrmaos_Inicial"
			Public Shared Observacoes_Inicial As String = "Observacoes_Inicial"
			Public Shared NaoAtribuirAse_Inicial As String = "NaoAtribuirAse_Inicial"
			Public Shared EscAbonoFamilia_Inicial As String = "EscAbonoFamilia_Inicial"
			Public Shared MatriculaGalmelioAlunos_Inicial As String = "MatriculaGalmelioAlunos_Inicial"
			Public Shared MatriculaGalmelioProfissional_Inicial As String = "MatriculaGalmelioProfissional_Inicial"
			Public Shared MatriculaGalmelioEFA_Inicial As String = "MatriculaGalmelioEFA_Inicial"
			Public Shared DataUltimaAlteracao_Inicial As String = "DataUltimaAlteracao_Inicial"
			Public Shared ObservacoesAlteracao_Inicial As String = "ObservacoesAlteracao_Inicial"
			''' <summary>
			''' The _Atual keys repeat the _Inicial keys in the same order, matching schema
			''' positions 29 to 52.
			''' </summary>
			Public Shared Fk_Matricula_Atual As String = "FK_Matricula_Atual"
			Public Shared Fk_Ano_Atual As String = "FK_Ano_Atual"
			Public Shared Fk_Turma_Atual As String = "FK_Turma_Atual"
			Public Shared NomeTurma_Atual As String = "NomeTurma_Atual"
			Public Shared Repetente_Atual As String = "Repetente_Atual"
			Public Shared Fk_Escalao_Atual As String = "FK_Escalao_Atual"
			Public Shared ValorCapitacao_Atual As String = "ValorCapitacao_Atual"
			Public Shared NumeroElementosAgregado_Atual As String = "NumeroElementosAgregado_Atual"
			Public Shared MudouEscalaoManual_Atual As String = "MudouEscalaoManual_Atual"
			Public Shared FichaIncompleta_Atual As String = "FichaIncompleta_Atual"
			Public Shared AlunoNEE_Atual As String = "AlunoNEE_Atual"
			Public Shared EmprestimoLivros_Atual As String = "EmprestimoLivros_Atual"
			Public Shared SemLivros_Atual As String = "SemLivros_Atual"
			Public Shared Institucionalizado_Atual As String = "Institucionalizado_Atual"
			Public Shared Rsi_Atual As String = "Rsi_Atual"
			Public Shared TemIrmaos_Atual As String = "TemIrmaos_Atual"
			Public Shared Observacoes_Atual As String = "Observacoes_Atual"
			Public Shared NaoAtribuirAse_Atual As String = "NaoAtribuirAse_Atual"
			Public Shared EscAbonoFamilia_Atual As String = "EscAbonoFamilia_Atual"
			Public Shared MatriculaGalmelioAlunos_Atual As String = "MatriculaGalmelioAlunos_Atual"
			Public Shared MatriculaGalmelioProfissional_Atual As String = "MatriculaGalmelioProfissional_Atual"
			Public Shared MatriculaGalmelioEFA_Atual As String = "MatriculaGalmelioEFA_Atual"
			Public Shared DataUltimaAlteracao_Atual As String = "DataUltimaAlteracao_Atual"
			Public Shared ObservacoesAlteracao_Atual As String = "ObservacoesAlteracao_Atual"
			''' <summary>
			''' The last four keys name the CreatedOn, CreatedBy, ModifiedOn and ModifiedBy columns
			''' at schema positions 53 to 56.
			''' </summary>
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared ModifiedBy As String = "ModifiedBy"
		End Structure
#End Region
	End Class
End Namespace
