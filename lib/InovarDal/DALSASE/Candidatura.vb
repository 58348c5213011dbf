Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_Candidaturas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Candidatura
		Inherits ActiveRecord(Of Candidatura)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved S_Candidaturas row. The schema is built first, SetDefaults fills the
		''' defaults, and MarkNew makes the first save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Leaves out SetDefaults. ForceDefaults applies the schema's defaults only when
		''' useDatabaseDefaults is True, so passing False leaves every column unset before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the key and column constructors so that they apply the same defaults before
		''' loading.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the candidatura whose PK_Candidatura equals keyID. MarkNew is not called, so a
		''' save after the load is not forced to insert.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column and value, for example Columns.Fk_Aluno with a student key. The
		''' column name must be one of the names in Columns.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Runs first in each constructor because GetColumnValue and SetColumnValue resolve names
		''' against the shared table definition.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the definition on first read, so static helpers such as CreateQuery and
		''' the typed column properties work without a constructor having run.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The definition is built once per type and reused once IsSchemaInitialized reports it
			' as present.
			If Not IsSchemaInitialized Then
				' Defines table S_Candidaturas in schema dbo on the SubSonicProviderSase provider,
				' which is also where it is registered after all 31 columns are added.
				Dim schema As New TableSchema.Table("S_Candidaturas", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key at index 0, auto-incremented by the database. It is the only column
				' declared non-nullable.
				Dim colvarPk_Candidatura As New TableSchema.TableColumn(schema)
				colvarPk_Candidatura.ColumnName = "PK_Candidatura"
				colvarPk_Candidatura.DataType = DbType.Int32
				colvarPk_Candidatura.MaxLength = 0
				colvarPk_Candidatura.AutoIncrement = True
				colvarPk_Candidatura.IsNullable = False
				colvarPk_Candidatura.IsPrimaryKey = True
				colvarPk_Candidatura.IsForeignKey = False
				colvarPk_Candidatura.IsReadOnly = False
				schema.Columns.Add(colvarPk_Candidatura)

				' Nullable Boolean at index 1. Every column after the key is declared nullable.
				Dim colvarAlunoNEE As New TableSchema.TableColumn(schema)
				colvarAlunoNEE.ColumnName = "AlunoNEE"
				colvarAlunoNEE.DataType = DbType.Boolean
				colvarAlunoNEE.MaxLength = 0
				colvarAlunoNEE.AutoIncrement = False
				colvarAlunoNEE.IsNullable = True
				colvarAlunoNEE.IsPrimaryKey = False
				colvarAlunoNEE.IsForeignKey = False
				colvarAlunoNEE.IsReadOnly = False
				schema.Columns.Add(colvarAlunoNEE)

				' Nullable Int32 at index 2, with no foreign key flag.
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

				' Nullable DateTime at index 3. Its property substitutes 1 January 1900 for a
				' null.
				Dim colvarDataUltimaAlteracao As New TableSchema.TableColumn(schema)
				colvarDataUltimaAlteracao.ColumnName = "DataUltimaAlteracao"
				colvarDataUltimaAlteracao.DataType = DbType.DateTime
				colvarDataUltimaAlteracao.MaxLength = 0
				colvarDataUltimaAlteracao.AutoIncrement = False
				colvarDataUltimaAlteracao.IsNullable = True
				colvarDataUltimaAlteracao.IsPrimaryKey = False
				colvarDataUltimaAlteracao.IsForeignKey = False
				colvarDataUltimaAlteracao.IsReadOnly = False
				schema.Columns.Add(colvarDataUltimaAlteracao)

				' Nullable Boolean at index 4.
				Dim colvarEmprestimoLivros As New TableSchema.TableColumn(schema)
				colvarEmprestimoLivros.ColumnName = "EmprestimoLivros"
				colvarEmprestimoLivros.DataType = DbType.Boolean
				colvarEmprestimoLivros.MaxLength = 0
				colvarEmprestimoLivros.AutoIncrement = False
				colvarEmprestimoLivros.IsNullable = True
				colvarEmprestimoLivros.IsPrimaryKey = False
				colvarEmprestimoLivros.IsForeignKey = False
				colvarEmprestimoLivros.IsReadOnly = False
				schema.Columns.Add(colvarEmprestimoLivros)

				' Nullable Int32 at index 5. It is not marked as a foreign key, unlike FK_Escalao
				' further down.
				Dim colvarEscAbonoFamilia As New TableSchema.TableColumn(schema)
				colvarEscAbonoFamilia.ColumnName = "EscAbonoFamilia"
				colvarEscAbonoFamilia.DataType = DbType.Int32
				colvarEscAbonoFamilia.MaxLength = 0
				colvarEscAbonoFamilia.AutoIncrement = False
				colvarEscAbonoFamilia.IsNullable = True
				colvarEscAbonoFamilia.IsPrimaryKey = False
				colvarEscAbonoFamilia.IsForeignKey = False
				colvarEscAbonoFamilia.IsReadOnly = False
				schema.Columns.Add(colvarEscAbonoFamilia)

				' Nullable Boolean at index 6.
				Dim colvarFichaIncompleta As New TableSchema.TableColumn(schema)
				colvarFichaIncompleta.ColumnName = "FichaIncompleta"
				colvarFichaIncompleta.DataType = DbType.Boolean
				colvarFichaIncompleta.MaxLength = 0
				colvarFichaIncompleta.AutoIncrement = False
				colvarFichaIncompleta.IsNullable = True
				colvarFichaIncompleta.IsPrimaryKey = False
				colvarFichaIncompleta.IsForeignKey = False
				colvarFichaIncompleta.IsReadOnly = False
				schema.Columns.Add(colvarFichaIncompleta)

				' Nullable foreign key into S_Aluno at index 7. The next five columns are also
				' foreign keys, at indexes 8 to 12.
				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = True
				colvarFk_Aluno.IsReadOnly = False
				colvarFk_Aluno.ForeignKeyTableName = "S_Aluno"
				schema.Columns.Add(colvarFk_Aluno)

				' Nullable foreign key into S_Ano at index 8.
				Dim colvarFk_Ano As New TableSchema.TableColumn(schema)
				colvarFk_Ano.ColumnName = "FK_Ano"
				colvarFk_Ano.DataType = DbType.Int32
				colvarFk_Ano.MaxLength = 0
				colvarFk_Ano.AutoIncrement = False
				colvarFk_Ano.IsNullable = True
				colvarFk_Ano.IsPrimaryKey = False
				colvarFk_Ano.IsForeignKey = True
				colvarFk_Ano.IsReadOnly = False
				colvarFk_Ano.ForeignKeyTableName = "S_Ano"
				schema.Columns.Add(colvarFk_Ano)

				' Nullable foreign key into S_Escalao at index 9.
				Dim colvarFk_Escalao As New TableSchema.TableColumn(schema)
				colvarFk_Escalao.ColumnName = "FK_Escalao"
				colvarFk_Escalao.DataType = DbType.Int32
				colvarFk_Escalao.MaxLength = 0
				colvarFk_Escalao.AutoIncrement = False
				colvarFk_Escalao.IsNullable = True
				colvarFk_Escalao.IsPrimaryKey = False
				colvarFk_Escalao.IsForeignKey = True
				colvarFk_Escalao.IsReadOnly = False
				colvarFk_Escalao.ForeignKeyTableName = "S_Escalao"
				schema.Columns.Add(colvarFk_Escalao)

				' Nullable foreign key into S_Escola at index 10.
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

				' Nullable foreign key into S_Matricula at index 11.
				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				colvarFk_Matricula.IsForeignKey = True
				colvarFk_Matricula.IsReadOnly = False
				colvarFk_Matricula.ForeignKeyTableName = "S_Matricula"
				schema.Columns.Add(colvarFk_Matricula)

				' Nullable foreign key into S_Turma at index 12. NomeTurma, at index 22, is a
				' separate string column with no link to this key in the schema.
				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = True
				colvarFk_Turma.IsReadOnly = False
				colvarFk_Turma.ForeignKeyTableName = "S_Turma"
				schema.Columns.Add(colvarFk_Turma)

				' Nullable Boolean at index 13.
				Dim colvarInstitucionalizado As New TableSchema.TableColumn(schema)
				colvarInstitucionalizado.ColumnName = "Institucionalizado"
				colvarInstitucionalizado.DataType = DbType.Boolean
				colvarInstitucionalizado.MaxLength = 0
				colvarInstitucionalizado.AutoIncrement = False
				colvarInstitucionalizado.IsNullable = True
				colvarInstitucionalizado.IsPrimaryKey = False
				colvarInstitucionalizado.IsForeignKey = False
				colvarInstitucionalizado.IsReadOnly = False
				schema.Columns.Add(colvarInstitucionalizado)

				' Index 14 starts a run of six nullable Boolean columns, ending with
				' MatriculaInovarProfissional at index 19.
				Dim colvarMatriculaGalmelioAlunos As New TableSchema.TableColumn(schema)
				colvarMatriculaGalmelioAlunos.ColumnName = "MatriculaGalmelioAlunos"
				colvarMatriculaGalmelioAlunos.DataType = DbType.Boolean
				colvarMatriculaGalmelioAlunos.MaxLength = 0
				colvarMatriculaGalmelioAlunos.AutoIncrement = False
				colvarMatriculaGalmelioAlunos.IsNullable = True
				colvarMatriculaGalmelioAlunos.IsPrimaryKey = False
				colvarMatriculaGalmelioAlunos.IsForeignKey = False
				colvarMatriculaGalmelioAlunos.IsReadOnly = False
				schema.Columns.Add(colvarMatriculaGalmelioAlunos)

				Dim colvarMatriculaGalmelioEFA As New TableSchema.TableColumn(schema)
				colvarMatriculaGalmelioEFA.ColumnName = "MatriculaGalmelioEFA"
				colvarMatriculaGalmelioEFA.DataType = DbType.Boolean
				colvarMatriculaGalmelioEFA.MaxLength = 0
				colvarMatriculaGalmelioEFA.AutoIncrement = False
				colvarMatriculaGalmelioEFA.IsNullable = True
				colvarMatriculaGalmelioEFA.IsPrimaryKey = False
				colvarMatriculaGalmelioEFA.IsForeignKey = False
				colvarMatriculaGalmelioEFA.IsReadOnly = False
				schema.Columns.Add(colvarMatriculaGalmelioEFA)

				Dim colvarMatriculaGalmelioProfissional As New TableSchema.TableColumn(schema)
				colvarMatriculaGalmelioProfissional.ColumnName = "MatriculaGalmelioProfissional"
				colvarMatriculaGalmelioProfissional.DataType = DbType.Boolean
				colvarMatriculaGalmelioProfissional.MaxLength = 0
				colvarMatriculaGalmelioProfissional.AutoIncrement = False
				colvarMatriculaGalmelioProfissional.IsNullable = True
				colvarMatriculaGalmelioProfissional.IsPrimaryKey = False
				colvarMatriculaGalmelioProfissional.IsForeignKey = False
				colvarMatriculaGalmelioProfissional.IsReadOnly = False
				schema.Columns.Add(colvarMatriculaGalmelioProfissional)

				Dim colvarMatriculaInovarAlunos As New TableSchema.TableColumn(schema)
				colvarMatriculaInovarAlunos.ColumnName = "MatriculaInovarAlunos"
				colvarMatriculaInovarAlunos.DataType = DbType.Boolean
				colvarMatriculaInovarAlunos.MaxLength = 0
				colvarMatriculaInovarAlunos.AutoIncrement = False
				colvarMatriculaInovarAlunos.IsNullable = True
				colvarMatriculaInovarAlunos.IsPrimaryKey = False
				colvarMatriculaInovarAlunos.IsForeignKey = False
				colvarMatriculaInovarAlunos.IsReadOnly = False
				schema.Columns.Add(colvarMatriculaInovarAlunos)

				Dim colvarMatriculaInovarEFA As New TableSchema.TableColumn(schema)
				colvarMatriculaInovarEFA.ColumnName = "MatriculaInovarEFA"
				colvarMatriculaInovarEFA.DataType = DbType.Boolean
				colvarMatriculaInovarEFA.MaxLength = 0
				colvarMatriculaInovarEFA.AutoIncrement = False
				colvarMatriculaInovarEFA.IsNullable = True
				colvarMatriculaInovarEFA.IsPrimaryKey = False
				colvarMatriculaInovarEFA.IsForeignKey = False
				colvarMatriculaInovarEFA.IsReadOnly = False
				schema.Columns.Add(colvarMatriculaInovarEFA)

				Dim colvarMatriculaInovarProfissional As New TableSchema.TableColumn(schema)
				colvarMatriculaInovarProfissional.ColumnName = "MatriculaInovarProfissional"
				colvarMatriculaInovarProfissional.DataType = DbType.Boolean
				colvarMatriculaInovarProfissional.MaxLength = 0
				colvarMatriculaInovarProfissional.AutoIncrement = False
				colvarMatriculaInovarProfissional.IsNullable = True
				colvarMatriculaInovarProfissional.IsPrimaryKey = False
				colvarMatriculaInovarProfissional.IsForeignKey = False
				colvarMatriculaInovarProfissional.IsReadOnly = False
				schema.Columns.Add(colvarMatriculaInovarProfissional)

				' Nullable Boolean at index 20.
				Dim colvarMudouEscalaoManual As New TableSchema.TableColumn(schema)
				colvarMudouEscalaoManual.ColumnName = "MudouEscalaoManual"
				colvarMudouEscalaoManual.DataType = DbType.Boolean
				colvarMudouEscalaoManual.MaxLength = 0
				colvarMudouEscalaoManual.AutoIncrement = False
				colvarMudouEscalaoManual.IsNullable = True
				colvarMudouEscalaoManual.IsPrimaryKey = False
				colvarMudouEscalaoManual.IsForeignKey = False
				colvarMudouEscalaoManual.IsReadOnly = False
				schema.Columns.Add(colvarMudouEscalaoManual)

				' Nullable Boolean at index 21.
				Dim colvarNaoAtribuirAse As New TableSchema.TableColumn(schema)
				colvarNaoAtribuirAse.ColumnName = "NaoAtribuirAse"
				colvarNaoAtribuirAse.DataType = DbType.Boolean
				colvarNaoAtribuirAse.MaxLength = 0
				colvarNaoAtribuirAse.AutoIncrement = False
				colvarNaoAtribuirAse.IsNullable = True
				colvarNaoAtribuirAse.IsPrimaryKey = False
				colvarNaoAtribuirAse.IsForeignKey = False
				colvarNaoAtribuirAse.IsReadOnly = False
				schema.Columns.Add(colvarNaoAtribuirAse)

				' Nullable string at index 22, with MaxLength left at 0.
				Dim colvarNomeTurma As New TableSchema.TableColumn(schema)
				colvarNomeTurma.ColumnName = "NomeTurma"
				colvarNomeTurma.DataType = DbType.String
				colvarNomeTurma.MaxLength = 0
				colvarNomeTurma.AutoIncrement = False
				colvarNomeTurma.IsNullable = True
				colvarNomeTurma.IsPrimaryKey = False
				colvarNomeTurma.IsForeignKey = False
				colvarNomeTurma.IsReadOnly = False
				schema.Columns.Add(colvarNomeTurma)

				' Nullable Int32 at index 23.
				Dim colvarNumeroElementosAgregado As New TableSchema.TableColumn(schema)
				colvarNumeroElementosAgregado.ColumnName = "NumeroElementosAgregado"
				colvarNumeroElementosAgregado.DataType = DbType.Int32
				colvarNumeroElementosAgregado.MaxLength = 0
				colvarNumeroElementosAgregado.AutoIncrement = False
				colvarNumeroElementosAgregado.IsNullable = True
				colvarNumeroElementosAgregado.IsPrimaryKey = False
				colvarNumeroElementosAgregado.IsForeignKey = False
				colvarNumeroElementosAgregado.IsReadOnly = False
				schema.Columns.Add(colvarNumeroElementosAgregado)

				' Nullable string at index 24. It and ObservacoesAlteracao at index 25 are the
				' remaining string columns.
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

				Dim colvarObservacoesAlteracao As New TableSchema.TableColumn(schema)
				colvarObservacoesAlteracao.ColumnName = "ObservacoesAlteracao"
				colvarObservacoesAlteracao.DataType = DbType.String
				colvarObservacoesAlteracao.MaxLength = 0
				colvarObservacoesAlteracao.AutoIncrement = False
				colvarObservacoesAlteracao.IsNullable = True
				colvarObservacoesAlteracao.IsPrimaryKey = False
				colvarObservacoesAlteracao.IsForeignKey = False
				colvarObservacoesAlteracao.IsReadOnly = False
				schema.Columns.Add(colvarObservacoesAlteracao)

				' Indexes 26 to 29 are nullable Booleans.
				Dim colvarRepetente As New TableSchema.TableColumn(schema)
				colvarRepetente.ColumnName = "Repetente"
				colvarRepetente.DataType = DbType.Boolean
				colvarRepetente.MaxLength = 0
				colvarRepetente.AutoIncrement = False
				colvarRepetente.IsNullable = True
				colvarRepetente.IsPrimaryKey = False
				colvarRepetente.IsForeignKey = False
				colvarRepetente.IsReadOnly = False
				schema.Columns.Add(colvarRepetente)

				Dim colvarRsi As New TableSchema.TableColumn(schema)
				colvarRsi.ColumnName = "Rsi"
				colvarRsi.DataType = DbType.Boolean
				colvarRsi.MaxLength = 0
				colvarRsi.AutoIncrement = False
				colvarRsi.IsNullable = True
				colvarRsi.IsPrimaryKey = False
				colvarRsi.IsForeignKey = False
				colvarRsi.IsReadOnly = False
				schema.Columns.Add(colvarRsi)

				Dim colvarSemLivros As New TableSchema.TableColumn(schema)
				colvarSemLivros.ColumnName = "SemLivros"
				colvarSemLivros.DataType = DbType.Boolean
				colvarSemLivros.MaxLength = 0
				colvarSemLivros.AutoIncrement = False
				colvarSemLivros.IsNullable = True
				colvarSemLivros.IsPrimaryKey = False
				colvarSemLivros.IsForeignKey = False
				colvarSemLivros.IsReadOnly = False
				schema.Columns.Add(colvarSemLivros)

				Dim colvarTemIrmaos As New TableSchema.TableColumn(schema)
				colvarTemIrmaos.ColumnName = "TemIrmaos"
				colvarTemIrmaos.DataType = DbType.Boolean
				colvarTemIrmaos.MaxLength = 0
				colvarTemIrmaos.AutoIncrement = False
				colvarTemIrmaos.IsNullable = True
				colvarTemIrmaos.IsPrimaryKey = False
				colvarTemIrmaos.IsForeignKey = False
				colvarTemIrmaos.IsReadOnly = False
				schema.Columns.Add(colvarTemIrmaos)

				' Nullable Decimal at index 30, the last column added. Its property reads a null
				' as 0.
				Dim colvarValorCapitacao As New TableSchema.TableColumn(schema)
				colvarValorCapitacao.ColumnName = "ValorCapitacao"
				colvarValorCapitacao.DataType = DbType.Decimal
				colvarValorCapitacao.MaxLength = 0
				colvarValorCapitacao.AutoIncrement = False
				colvarValorCapitacao.IsNullable = True
				colvarValorCapitacao.IsPrimaryKey = False
				colvarValorCapitacao.IsForeignKey = False
				colvarValorCapitacao.IsReadOnly = False
				schema.Columns.Add(colvarValorCapitacao)

				' Stored before registering so that IsSchemaInitialized passes on later calls and
				' the columns are not built again.
				BaseSchema = schema
				' Registers the finished definition with the SubSonicProviderSase provider under
				' S_Candidaturas.
				DataService.Providers("SubSonicProviderSase").AddSchema("S_Candidaturas", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over S_Candidaturas. Going through Schema builds the definition first if
		''' it is still missing.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Candidatura")> _
		Public Property Pk_Candidatura() As Integer
			Get
				' The key column is not nullable, so it is read straight as Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_Candidatura)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Candidatura, value)
			End Set
		End Property

		<XmlAttribute("AlunoNEE")> _
		Public Property AlunoNEE() As Boolean
			Get
				' A null is reported as False. AlunoNEEHasValue distinguishes an unset column from
				' a stored False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoNEE)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AlunoNEE, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AlunoNEEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoNEE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to null. Setting True writes False only when the
				' column is null, so an existing True stays True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoNEE)
				If Not value Then
					SetColumnValue(Columns.AlunoNEE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AlunoNEE, False)
				End If
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A null reads as 0, the same as a stored 0. Check AnoLectivoHasValue when the
				' difference matters.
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

		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: with AnoLectivo null, setting True stores 0. With it holding 5, setting
				' True keeps 5, and setting False clears it to null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataUltimaAlteracao")> _
		Public Property DataUltimaAlteracao() As DateTime
			Get
				' A null is returned as 1 January 1900 rather than DateTime.MinValue. Code
				' comparing against that date should use DataUltimaAlteracaoHasValue instead.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataUltimaAlteracao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataUltimaAlteracao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataUltimaAlteracaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataUltimaAlteracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column stores 1 January 1900, the same sentinel the
				' getter returns. An existing date is left as it is, and setting False clears it.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataUltimaAlteracao)
				If Not value Then
					SetColumnValue(Columns.DataUltimaAlteracao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataUltimaAlteracao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("EmprestimoLivros")> _
		Public Property EmprestimoLivros() As Boolean
			Get
				' Returns False for a null. EmprestimoLivrosHasValue tells whether a value is
				' stored.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EmprestimoLivros)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EmprestimoLivros, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property EmprestimoLivrosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EmprestimoLivros) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes null. Setting True writes False only if no value is
				' present.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EmprestimoLivros)
				If Not value Then
					SetColumnValue(Columns.EmprestimoLivros, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EmprestimoLivros, False)
				End If
			End Set
		End Property

		<XmlAttribute("EscAbonoFamilia")> _
		Public Property EscAbonoFamilia() As Integer
			Get
				' A null reads as 0. This column is a plain Int32, not a foreign key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscAbonoFamilia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.EscAbonoFamilia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property EscAbonoFamiliaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.EscAbonoFamilia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True stores 0 only when the column is null. For example, an existing 3
				' stays 3, while a null becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscAbonoFamilia)
				If Not value Then
					SetColumnValue(Columns.EscAbonoFamilia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EscAbonoFamilia, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FichaIncompleta")> _
		Public Property FichaIncompleta() As Boolean
			Get
				' A null is reported as False, the same as an explicitly stored False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.FichaIncompleta)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.FichaIncompleta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FichaIncompletaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.FichaIncompleta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears to null. Setting True writes False only if the column holds
				' nothing yet.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.FichaIncompleta)
				If Not value Then
					SetColumnValue(Columns.FichaIncompleta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FichaIncompleta, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' A null foreign key reads as 0. Use Fk_AlunoHasValue rather than testing for 0.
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

		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column stores 0, which makes the foreign key non-null
				' with the value 0. Setting False restores null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Ano")> _
		Public Property Fk_Ano() As Integer
			Get
				' Returns 0 for a null reference into S_Ano.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the key. Setting True writes 0 only if it is currently
				' null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If Not value Then
					SetColumnValue(Columns.Fk_Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Escalao")> _
		Public Property Fk_Escalao() As Integer
			Get
				' Returns 0 when no S_Escalao reference is stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escalao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escalao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscalaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escalao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: with Fk_Escalao at 2, setting True keeps 2 and setting False clears it.
				' With Fk_Escalao null, setting True makes it 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escalao)
				If Not value Then
					SetColumnValue(Columns.Fk_Escalao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escalao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A null reference into S_Escola is read as 0.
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
				' Setting False writes null. Setting True writes 0 only when no value is present.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				' A null reference into S_Matricula is read as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True fills a null with 0 and never overwrites a stored key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' A null reference into S_Turma is read as 0. NomeTurma is read separately and is
				' not derived from this key.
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

		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the key. Setting True sets it to 0 only if it was null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Institucionalizado")> _
		Public Property Institucionalizado() As Boolean
			Get
				' A null is reported as False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Institucionalizado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Institucionalizado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property InstitucionalizadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Institucionalizado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes null. Setting True writes False only when the column is
				' empty.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Institucionalizado)
				If Not value Then
					SetColumnValue(Columns.Institucionalizado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Institucionalizado, False)
				End If
			End Set
		End Property

		<XmlAttribute("MatriculaGalmelioAlunos")> _
		Public Property MatriculaGalmelioAlunos() As Boolean
			Get
				' This getter and the five after it, down to MatriculaInovarProfissional, each
				' report a null as False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioAlunos)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MatriculaGalmelioAlunos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MatriculaGalmelioAlunosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioAlunos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the flag to null. Setting True stores False only if the
				' column was null.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioAlunos)
				If Not value Then
					SetColumnValue(Columns.MatriculaGalmelioAlunos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MatriculaGalmelioAlunos, False)
				End If
			End Set
		End Property

		<XmlAttribute("MatriculaGalmelioEFA")> _
		Public Property MatriculaGalmelioEFA() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioEFA)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MatriculaGalmelioEFA, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MatriculaGalmelioEFAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioEFA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as the other Boolean companions: a null becomes False, and an existing
				' value is kept.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioEFA)
				If Not value Then
					SetColumnValue(Columns.MatriculaGalmelioEFA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MatriculaGalmelioEFA, False)
				End If
			End Set
		End Property

		<XmlAttribute("MatriculaGalmelioProfissional")> _
		Public Property MatriculaGalmelioProfissional() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioProfissional)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MatriculaGalmelioProfissional, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MatriculaGalmelioProfissionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioProfissional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column. Setting True fills a null with False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaGalmelioProfissional)
				If Not value Then
					SetColumnValue(Columns.MatriculaGalmelioProfissional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MatriculaGalmelioProfissional, False)
				End If
			End Set
		End Property

		<XmlAttribute("MatriculaInovarAlunos")> _
		Public Property MatriculaInovarAlunos() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaInovarAlunos)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MatriculaInovarAlunos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MatriculaInovarAlunosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaInovarAlunos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True never changes a stored True or False; it only replaces a null with
				' False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaInovarAlunos)
				If Not value Then
					SetColumnValue(Columns.MatriculaInovarAlunos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MatriculaInovarAlunos, False)
				End If
			End Set
		End Property

		<XmlAttribute("MatriculaInovarEFA")> _
		Public Property MatriculaInovarEFA() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaInovarEFA)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MatriculaInovarEFA, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MatriculaInovarEFAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaInovarEFA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes null. Setting True writes False only when no value is
				' present.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaInovarEFA)
				If Not value Then
					SetColumnValue(Columns.MatriculaInovarEFA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MatriculaInovarEFA, False)
				End If
			End Set
		End Property

		<XmlAttribute("MatriculaInovarProfissional")> _
		Public Property MatriculaInovarProfissional() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaInovarProfissional)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MatriculaInovarProfissional, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MatriculaInovarProfissionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaInovarProfissional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column stores False, and setting False clears the flag.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaInovarProfissional)
				If Not value Then
					SetColumnValue(Columns.MatriculaInovarProfissional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MatriculaInovarProfissional, False)
				End If
			End Set
		End Property

		<XmlAttribute("MudouEscalaoManual")> _
		Public Property MudouEscalaoManual() As Boolean
			Get
				' A null is reported as False. MudouEscalaoManualHasValue tells whether the flag
				' was ever stored.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MudouEscalaoManual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MudouEscalaoManual, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MudouEscalaoManualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MudouEscalaoManual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes null. Setting True stores False only when the column is
				' null.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MudouEscalaoManual)
				If Not value Then
					SetColumnValue(Columns.MudouEscalaoManual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MudouEscalaoManual, False)
				End If
			End Set
		End Property

		<XmlAttribute("NaoAtribuirAse")> _
		Public Property NaoAtribuirAse() As Boolean
			Get
				' A null is reported as False, so an unset row and an explicit False look the same
				' here.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NaoAtribuirAse)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NaoAtribuirAse, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NaoAtribuirAseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NaoAtribuirAse) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column. Setting True writes False only if it is empty.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NaoAtribuirAse)
				If Not value Then
					SetColumnValue(Columns.NaoAtribuirAse, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NaoAtribuirAse, False)
				End If
			End Set
		End Property

		<XmlAttribute("NomeTurma")> _
		Public Property NomeTurma() As String
			Get
				' This is a string column with no HasValue companion, unlike the nullable
				' value-type columns. The getter returns what GetColumnValue gives without
				' substituting a default.
				Return GetColumnValue(Of String)(Columns.NomeTurma)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeTurma, value)
			End Set
		End Property

		<XmlAttribute("NumeroElementosAgregado")> _
		Public Property NumeroElementosAgregado() As Integer
			Get
				' A null count reads as 0, the same as a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroElementosAgregado)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroElementosAgregado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroElementosAgregadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroElementosAgregado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: with NumeroElementosAgregado null, setting True stores 0. With it at 4,
				' setting True keeps 4, and setting False clears it.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroElementosAgregado)
				If Not value Then
					SetColumnValue(Columns.NumeroElementosAgregado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroElementosAgregado, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				' No default is substituted and there is no HasValue companion, as with the other
				' string columns.
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property

		<XmlAttribute("ObservacoesAlteracao")> _
		Public Property ObservacoesAlteracao() As String
			Get
				' Read and written as stored, like Observacoes.
				Return GetColumnValue(Of String)(Columns.ObservacoesAlteracao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObservacoesAlteracao, value)
			End Set
		End Property

		<XmlAttribute("Repetente")> _
		Public Property Repetente() As Boolean
			Get
				' A null is reported as False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Repetente)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Repetente, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RepetenteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Repetente) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears to null. Setting True writes False only when nothing is
				' stored.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Repetente)
				If Not value Then
					SetColumnValue(Columns.Repetente, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Repetente, False)
				End If
			End Set
		End Property

		<XmlAttribute("Rsi")> _
		Public Property Rsi() As Boolean
			Get
				' A null is reported as False. RsiHasValue separates unset from False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rsi)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Rsi, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RsiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Rsi) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True fills a null with False and leaves a stored value unchanged.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rsi)
				If Not value Then
					SetColumnValue(Columns.Rsi, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Rsi, False)
				End If
			End Set
		End Property

		<XmlAttribute("SemLivros")> _
		Public Property SemLivros() As Boolean
			Get
				' A null is reported as False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SemLivros)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SemLivros, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SemLivrosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SemLivros) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes null. Setting True writes False only if the column is
				' empty.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SemLivros)
				If Not value Then
					SetColumnValue(Columns.SemLivros, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SemLivros, False)
				End If
			End Set
		End Property

		<XmlAttribute("TemIrmaos")> _
		Public Property TemIrmaos() As Boolean
			Get
				' A null is reported as False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemIrmaos)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemIrmaos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TemIrmaosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemIrmaos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True only replaces a null with False, and setting False always clears
				' the column.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemIrmaos)
				If Not value Then
					SetColumnValue(Columns.TemIrmaos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemIrmaos, False)
				End If
			End Set
		End Property

		<XmlAttribute("ValorCapitacao")> _
		Public Property ValorCapitacao() As Decimal
			Get
				' A null Decimal is returned as 0. ValorCapitacaoHasValue tells whether a value is
				' stored.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorCapitacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorCapitacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorCapitacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorCapitacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: with ValorCapitacao null, setting True stores 0. With it at 150.75,
				' setting True keeps 150.75, and setting False clears it.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorCapitacao)
				If Not value Then
					SetColumnValue(Columns.ValorCapitacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorCapitacao, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These typed accessors index into Schema.Columns in the order GetTableSchema adds the
		''' columns, from PK_Candidatura at 0 to ValorCapitacao at 30. Inserting a column there
		''' shifts every later index.
		''' </summary>
		Public Shared ReadOnly Property Pk_CandidaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AlunoNEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 matches DataUltimaAlteracao, the only DateTime column.
		''' </summary>
		Public Shared ReadOnly Property DataUltimaAlteracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property EmprestimoLivrosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property EscAbonoFamiliaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property FichaIncompletaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Indexes 7 to 12 are the six foreign key columns, in the order they are added.
		''' </summary>
		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property InstitucionalizadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Indexes 14 to 19 cover the six Matricula flags, in the order they are added.
		''' </summary>
		Public Shared ReadOnly Property MatriculaGalmelioAlunosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property MatriculaGalmelioEFAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property MatriculaGalmelioProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property MatriculaInovarAlunosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property MatriculaInovarEFAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property MatriculaInovarProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property MudouEscalaoManualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property NaoAtribuirAseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		''' <summary>
		''' Index 22 is NomeTurma, the first of the three string columns.
		''' </summary>
		Public Shared ReadOnly Property NomeTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroElementosAgregadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesAlteracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property RepetenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		Public Shared ReadOnly Property RsiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		Public Shared ReadOnly Property SemLivrosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		Public Shared ReadOnly Property TemIrmaosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		''' <summary>
		''' Index 30 is the last column added; an index past it would be out of range.
		''' </summary>
		Public Shared ReadOnly Property ValorCapitacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name constants used by every accessor and suited to LoadByParam. The values match
		''' the ColumnName strings set in GetTableSchema, including the upper-case FK_ and PK_
		''' prefixes.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure needs at least one instance member. x fills that role,
			''' since every name below is Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Candidatura As String = "PK_Candidatura"
			Public Shared AlunoNEE As String = "AlunoNEE"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared DataUltimaAlteracao As String = "DataUltimaAlteracao"
			Public Shared EmprestimoLivros As String = "EmprestimoLivros"
			Public Shared EscAbonoFamilia As String = "EscAbonoFamilia"
			Public Shared FichaIncompleta As String = "FichaIncompleta"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Ano As String = "FK_Ano"
			Public Shared Fk_Escalao As String = "FK_Escalao"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Institucionalizado As String = "Institucionalizado"
			Public Shared MatriculaGalmelioAlunos As String = "MatriculaGalmelioAlunos"
			Public Shared MatriculaGalmelioEFA As String = "MatriculaGalmelioEFA"
			Public Shared MatriculaGalmelioProfissional As String = "MatriculaGalmelioProfissional"
			Public Shared MatriculaInovarAlunos As String = "MatriculaInovarAlunos"
			Public Shared MatriculaInovarEFA As String = "MatriculaInovarEFA"
			Public Shared MatriculaInovarProfissional As String = "MatriculaInovarProfissional"
			Public Shared MudouEscalaoManual As String = "MudouEscalaoManual"
			Public Shared NaoAtribuirAse As String = "NaoAtribuirAse"
			Public Shared NomeTurma As String = "NomeTurma"
			Public Shared NumeroElementosAgregado As String = "NumeroElementosAgregado"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared ObservacoesAlteracao As String = "ObservacoesAlteracao"
			Public Shared Repetente As String = "Repetente"
			Public Shared Rsi As String = "Rsi"
			Public Shared SemLivros As String = "SemLivros"
			Public Shared TemIrmaos As String = "TemIrmaos"
			Public Shared ValorCapitacao As String = "ValorCapitacao"
		End Structure
#End Region
	End Class
End Namespace
