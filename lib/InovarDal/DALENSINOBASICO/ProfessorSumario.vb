Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProfessorSumario table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorSumario
		Inherits ActiveRecord(Of ProfessorSumario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record for a new summary row: the schema first, then SetDefaults, then
		''' MarkNew, so a save goes down the insert path. None of the date or audit columns is
		''' filled in here.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False leaves all 28 columns unset with no defaults, while passing True applies
		''' ForceDefaults. Either way the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wrapper around the base SetDefaults, called by the parameterless, key and column-value
		''' constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_ProfessorSumario equals keyID through the base LoadByKey.
		''' Defaults are set beforehand, and the schema before that.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column, for example Columns.Fk_Turma with a numeric id or
		''' Columns.NumeroSumario with 12. Pass names from the Columns structure so they match the
		''' registered columns.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared bridge from the constructors and the Schema getter to the one-time schema build.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Returns the stored schema, building it first if BaseSchema is Nothing, so shared callers
		''' never receive Nothing.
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
		''' Builds the P_ProfessorSumario description once: 28 columns, indexed 0 to 27 in the order
		''' they are added. That order stops being alphabetical after SumarioAulasConjuntas, because
		''' CreatedOn, CreatedBy and four more columns follow it. The IsSchemaInitialized guard
		''' prevents a second build.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Uses the same named provider that the schema is registered with at the end of
				' this method.
				Dim schema As New TableSchema.Table("P_ProfessorSumario", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key at index 0, not nullable. The database supplies its value on
				' insert.
				Dim colvarPk_ProfessorSumario As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorSumario.ColumnName = "PK_ProfessorSumario"
				colvarPk_ProfessorSumario.DataType = DbType.Int32
				colvarPk_ProfessorSumario.MaxLength = 0
				colvarPk_ProfessorSumario.AutoIncrement = True
				colvarPk_ProfessorSumario.IsNullable = False
				colvarPk_ProfessorSumario.IsPrimaryKey = True
				colvarPk_ProfessorSumario.IsForeignKey = False
				colvarPk_ProfessorSumario.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorSumario)

				' The first of four Boolean columns: AulaComParteAssincrona, MateriaDaDisciplina,
				' NumeracaoCanceladaPelaGestao and SemNumeracao. Each property reads null as
				' False.
				Dim colvarAulaComParteAssincrona As New TableSchema.TableColumn(schema)
				colvarAulaComParteAssincrona.ColumnName = "AulaComParteAssincrona"
				colvarAulaComParteAssincrona.DataType = DbType.Boolean
				colvarAulaComParteAssincrona.MaxLength = 0
				colvarAulaComParteAssincrona.AutoIncrement = False
				colvarAulaComParteAssincrona.IsNullable = True
				colvarAulaComParteAssincrona.IsPrimaryKey = False
				colvarAulaComParteAssincrona.IsForeignKey = False
				colvarAulaComParteAssincrona.IsReadOnly = False
				schema.Columns.Add(colvarAulaComParteAssincrona)

				' The first of four DateTime columns: DataGravacao, DataSumario, ModifiedOn and
				' CreatedOn. Their properties read null as 1 January 1900.
				Dim colvarDataGravacao As New TableSchema.TableColumn(schema)
				colvarDataGravacao.ColumnName = "DataGravacao"
				colvarDataGravacao.DataType = DbType.DateTime
				colvarDataGravacao.MaxLength = 0
				colvarDataGravacao.AutoIncrement = False
				colvarDataGravacao.IsNullable = True
				colvarDataGravacao.IsPrimaryKey = False
				colvarDataGravacao.IsForeignKey = False
				colvarDataGravacao.IsReadOnly = False
				schema.Columns.Add(colvarDataGravacao)

				Dim colvarDataSumario As New TableSchema.TableColumn(schema)
				colvarDataSumario.ColumnName = "DataSumario"
				colvarDataSumario.DataType = DbType.DateTime
				colvarDataSumario.MaxLength = 0
				colvarDataSumario.AutoIncrement = False
				colvarDataSumario.IsNullable = True
				colvarDataSumario.IsPrimaryKey = False
				colvarDataSumario.IsForeignKey = False
				colvarDataSumario.IsReadOnly = False
				schema.Columns.Add(colvarDataSumario)

				' String columns such as DescricaoSumario get plain String properties, with no
				' null substitute and no HasValue flag.
				Dim colvarDescricaoSumario As New TableSchema.TableColumn(schema)
				colvarDescricaoSumario.ColumnName = "DescricaoSumario"
				colvarDescricaoSumario.DataType = DbType.String
				colvarDescricaoSumario.MaxLength = 0
				colvarDescricaoSumario.AutoIncrement = False
				colvarDescricaoSumario.IsNullable = True
				colvarDescricaoSumario.IsPrimaryKey = False
				colvarDescricaoSumario.IsForeignKey = False
				colvarDescricaoSumario.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoSumario)

				' The first of the nullable Int32 columns. Each one maps to an Integer property
				' that reads null as 0, together with a HasValue flag.
				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = False
				colvarFk_Disciplina.IsReadOnly = False
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarFk_DisciplinaQueFoiSubstituida As New TableSchema.TableColumn(schema)
				colvarFk_DisciplinaQueFoiSubstituida.ColumnName = "FK_DisciplinaQueFoiSubstituida"
				colvarFk_DisciplinaQueFoiSubstituida.DataType = DbType.Int32
				colvarFk_DisciplinaQueFoiSubstituida.MaxLength = 0
				colvarFk_DisciplinaQueFoiSubstituida.AutoIncrement = False
				colvarFk_DisciplinaQueFoiSubstituida.IsNullable = True
				colvarFk_DisciplinaQueFoiSubstituida.IsPrimaryKey = False
				colvarFk_DisciplinaQueFoiSubstituida.IsForeignKey = False
				colvarFk_DisciplinaQueFoiSubstituida.IsReadOnly = False
				schema.Columns.Add(colvarFk_DisciplinaQueFoiSubstituida)

				Dim colvarFk_HorarioAlunosDisciplinaProfessor As New TableSchema.TableColumn(schema)
				colvarFk_HorarioAlunosDisciplinaProfessor.ColumnName = "FK_HorarioAlunosDisciplinaProfessor"
				colvarFk_HorarioAlunosDisciplinaProfessor.DataType = DbType.Int32
				colvarFk_HorarioAlunosDisciplinaProfessor.MaxLength = 0
				colvarFk_HorarioAlunosDisciplinaProfessor.AutoIncrement = False
				colvarFk_HorarioAlunosDisciplinaProfessor.IsNullable = True
				colvarFk_HorarioAlunosDisciplinaProfessor.IsPrimaryKey = False
				colvarFk_HorarioAlunosDisciplinaProfessor.IsForeignKey = False
				colvarFk_HorarioAlunosDisciplinaProfessor.IsReadOnly = False
				schema.Columns.Add(colvarFk_HorarioAlunosDisciplinaProfessor)

				Dim colvarFk_MatrizModuloVocacional As New TableSchema.TableColumn(schema)
				colvarFk_MatrizModuloVocacional.ColumnName = "FK_MatrizModuloVocacional"
				colvarFk_MatrizModuloVocacional.DataType = DbType.Int32
				colvarFk_MatrizModuloVocacional.MaxLength = 0
				colvarFk_MatrizModuloVocacional.AutoIncrement = False
				colvarFk_MatrizModuloVocacional.IsNullable = True
				colvarFk_MatrizModuloVocacional.IsPrimaryKey = False
				colvarFk_MatrizModuloVocacional.IsForeignKey = False
				colvarFk_MatrizModuloVocacional.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatrizModuloVocacional)

				Dim colvarFk_OfertaTurno As New TableSchema.TableColumn(schema)
				colvarFk_OfertaTurno.ColumnName = "FK_OfertaTurno"
				colvarFk_OfertaTurno.DataType = DbType.Int32
				colvarFk_OfertaTurno.MaxLength = 0
				colvarFk_OfertaTurno.AutoIncrement = False
				colvarFk_OfertaTurno.IsNullable = True
				colvarFk_OfertaTurno.IsPrimaryKey = False
				colvarFk_OfertaTurno.IsForeignKey = False
				colvarFk_OfertaTurno.IsReadOnly = False
				schema.Columns.Add(colvarFk_OfertaTurno)

				Dim colvarFk_OfertaTurnoDiscSubstituida As New TableSchema.TableColumn(schema)
				colvarFk_OfertaTurnoDiscSubstituida.ColumnName = "FK_OfertaTurnoDiscSubstituida"
				colvarFk_OfertaTurnoDiscSubstituida.DataType = DbType.Int32
				colvarFk_OfertaTurnoDiscSubstituida.MaxLength = 0
				colvarFk_OfertaTurnoDiscSubstituida.AutoIncrement = False
				colvarFk_OfertaTurnoDiscSubstituida.IsNullable = True
				colvarFk_OfertaTurnoDiscSubstituida.IsPrimaryKey = False
				colvarFk_OfertaTurnoDiscSubstituida.IsForeignKey = False
				colvarFk_OfertaTurnoDiscSubstituida.IsReadOnly = False
				schema.Columns.Add(colvarFk_OfertaTurnoDiscSubstituida)

				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = False
				colvarFk_Professor.IsReadOnly = False
				schema.Columns.Add(colvarFk_Professor)

				Dim colvarFk_ProfessorQueFoiSubstituido As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorQueFoiSubstituido.ColumnName = "FK_ProfessorQueFoiSubstituido"
				colvarFk_ProfessorQueFoiSubstituido.DataType = DbType.Int32
				colvarFk_ProfessorQueFoiSubstituido.MaxLength = 0
				colvarFk_ProfessorQueFoiSubstituido.AutoIncrement = False
				colvarFk_ProfessorQueFoiSubstituido.IsNullable = True
				colvarFk_ProfessorQueFoiSubstituido.IsPrimaryKey = False
				colvarFk_ProfessorQueFoiSubstituido.IsForeignKey = False
				colvarFk_ProfessorQueFoiSubstituido.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorQueFoiSubstituido)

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

				' HoraInicio and HoraTermo are stored as text rather than as times, so this class
				' neither parses nor compares them.
				Dim colvarHoraInicio As New TableSchema.TableColumn(schema)
				colvarHoraInicio.ColumnName = "HoraInicio"
				colvarHoraInicio.DataType = DbType.String
				colvarHoraInicio.MaxLength = 0
				colvarHoraInicio.AutoIncrement = False
				colvarHoraInicio.IsNullable = True
				colvarHoraInicio.IsPrimaryKey = False
				colvarHoraInicio.IsForeignKey = False
				colvarHoraInicio.IsReadOnly = False
				schema.Columns.Add(colvarHoraInicio)

				Dim colvarHoraTermo As New TableSchema.TableColumn(schema)
				colvarHoraTermo.ColumnName = "HoraTermo"
				colvarHoraTermo.DataType = DbType.String
				colvarHoraTermo.MaxLength = 0
				colvarHoraTermo.AutoIncrement = False
				colvarHoraTermo.IsNullable = True
				colvarHoraTermo.IsPrimaryKey = False
				colvarHoraTermo.IsForeignKey = False
				colvarHoraTermo.IsReadOnly = False
				schema.Columns.Add(colvarHoraTermo)

				Dim colvarMateriaDaDisciplina As New TableSchema.TableColumn(schema)
				colvarMateriaDaDisciplina.ColumnName = "MateriaDaDisciplina"
				colvarMateriaDaDisciplina.DataType = DbType.Boolean
				colvarMateriaDaDisciplina.MaxLength = 0
				colvarMateriaDaDisciplina.AutoIncrement = False
				colvarMateriaDaDisciplina.IsNullable = True
				colvarMateriaDaDisciplina.IsPrimaryKey = False
				colvarMateriaDaDisciplina.IsForeignKey = False
				colvarMateriaDaDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarMateriaDaDisciplina)

				' ModifiedBy is text and ModifiedOn is a DateTime. Nothing in this class fills
				' either one.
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

				Dim colvarNumeracaoCanceladaPelaGestao As New TableSchema.TableColumn(schema)
				colvarNumeracaoCanceladaPelaGestao.ColumnName = "NumeracaoCanceladaPelaGestao"
				colvarNumeracaoCanceladaPelaGestao.DataType = DbType.Boolean
				colvarNumeracaoCanceladaPelaGestao.MaxLength = 0
				colvarNumeracaoCanceladaPelaGestao.AutoIncrement = False
				colvarNumeracaoCanceladaPelaGestao.IsNullable = True
				colvarNumeracaoCanceladaPelaGestao.IsPrimaryKey = False
				colvarNumeracaoCanceladaPelaGestao.IsForeignKey = False
				colvarNumeracaoCanceladaPelaGestao.IsReadOnly = False
				schema.Columns.Add(colvarNumeracaoCanceladaPelaGestao)

				Dim colvarSemNumeracao As New TableSchema.TableColumn(schema)
				colvarSemNumeracao.ColumnName = "SemNumeracao"
				colvarSemNumeracao.DataType = DbType.Boolean
				colvarSemNumeracao.MaxLength = 0
				colvarSemNumeracao.AutoIncrement = False
				colvarSemNumeracao.IsNullable = True
				colvarSemNumeracao.IsPrimaryKey = False
				colvarSemNumeracao.IsForeignKey = False
				colvarSemNumeracao.IsReadOnly = False
				schema.Columns.Add(colvarSemNumeracao)

				Dim colvarSumarioAulasConjuntas As New TableSchema.TableColumn(schema)
				colvarSumarioAulasConjuntas.ColumnName = "SumarioAulasConjuntas"
				colvarSumarioAulasConjuntas.DataType = DbType.String
				colvarSumarioAulasConjuntas.MaxLength = 0
				colvarSumarioAulasConjuntas.AutoIncrement = False
				colvarSumarioAulasConjuntas.IsNullable = True
				colvarSumarioAulasConjuntas.IsPrimaryKey = False
				colvarSumarioAulasConjuntas.IsForeignKey = False
				colvarSumarioAulasConjuntas.IsReadOnly = False
				schema.Columns.Add(colvarSumarioAulasConjuntas)

				' CreatedOn and CreatedBy sit at indexes 22 and 23, well after the ModifiedBy and
				' ModifiedOn pair at 17 and 18. This class sets none of the four.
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

				' Index 24, a nullable Int32 placed after the creation columns.
				Dim colvarFk_TempoLectivoTurma As New TableSchema.TableColumn(schema)
				colvarFk_TempoLectivoTurma.ColumnName = "FK_TempoLectivoTurma"
				colvarFk_TempoLectivoTurma.DataType = DbType.Int32
				colvarFk_TempoLectivoTurma.MaxLength = 0
				colvarFk_TempoLectivoTurma.AutoIncrement = False
				colvarFk_TempoLectivoTurma.IsNullable = True
				colvarFk_TempoLectivoTurma.IsPrimaryKey = False
				colvarFk_TempoLectivoTurma.IsForeignKey = False
				colvarFk_TempoLectivoTurma.IsReadOnly = False
				schema.Columns.Add(colvarFk_TempoLectivoTurma)

				' ListaAlunos is a single String column; any structure inside it is not
				' interpreted here.
				Dim colvarListaAlunos As New TableSchema.TableColumn(schema)
				colvarListaAlunos.ColumnName = "ListaAlunos"
				colvarListaAlunos.DataType = DbType.String
				colvarListaAlunos.MaxLength = 0
				colvarListaAlunos.AutoIncrement = False
				colvarListaAlunos.IsNullable = True
				colvarListaAlunos.IsPrimaryKey = False
				colvarListaAlunos.IsForeignKey = False
				colvarListaAlunos.IsReadOnly = False
				schema.Columns.Add(colvarListaAlunos)

				Dim colvarSumarioNaoNumerado As New TableSchema.TableColumn(schema)
				colvarSumarioNaoNumerado.ColumnName = "SumarioNaoNumerado"
				colvarSumarioNaoNumerado.DataType = DbType.String
				colvarSumarioNaoNumerado.MaxLength = 0
				colvarSumarioNaoNumerado.AutoIncrement = False
				colvarSumarioNaoNumerado.IsNullable = True
				colvarSumarioNaoNumerado.IsPrimaryKey = False
				colvarSumarioNaoNumerado.IsForeignKey = False
				colvarSumarioNaoNumerado.IsReadOnly = False
				schema.Columns.Add(colvarSumarioNaoNumerado)

				' NumeroSumario is the last column, at index 27. It is a nullable Int32 that reads
				' as 0 when null.
				Dim colvarNumeroSumario As New TableSchema.TableColumn(schema)
				colvarNumeroSumario.ColumnName = "NumeroSumario"
				colvarNumeroSumario.DataType = DbType.Int32
				colvarNumeroSumario.MaxLength = 0
				colvarNumeroSumario.AutoIncrement = False
				colvarNumeroSumario.IsNullable = True
				colvarNumeroSumario.IsPrimaryKey = False
				colvarNumeroSumario.IsForeignKey = False
				colvarNumeroSumario.IsReadOnly = False
				schema.Columns.Add(colvarNumeroSumario)

				' Stores the finished schema where Schema checks for it and registers it with the
				' provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_ProfessorSumario", schema)
			End If
		End Sub

		''' <summary>
		''' Creates a new Query for P_ProfessorSumario from Schema, so the column list exists first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Key read as a plain Integer. The column is declared not nullable, so there is no
		''' HasValue flag.
		''' </summary>
		<XmlAttribute("Pk_ProfessorSumario")> _
		Public Property Pk_ProfessorSumario() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorSumario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorSumario, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as False, so False alone does not show whether anything was stored.
		''' </summary>
		<XmlAttribute("AulaComParteAssincrona")> _
		Public Property AulaComParteAssincrona() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AulaComParteAssincrona)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AulaComParteAssincrona, value)
			End Set
		End Property

		''' <summary>
		''' False stores null. True stores False only over a null column, and keeps an existing True
		''' as it is.
		''' </summary>
		<XmlIgnore()> _
		Public Property AulaComParteAssincronaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AulaComParteAssincrona) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AulaComParteAssincrona)
				If Not value Then
					SetColumnValue(Columns.AulaComParteAssincrona, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AulaComParteAssincrona, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A null DataGravacao reads as New DateTime(1900, 1, 1) at midnight instead of raising an
		''' error. A stored 1 January 1900 reads the same, so use DataGravacaoHasValue to tell the
		''' two apart.
		''' </summary>
		<XmlAttribute("DataGravacao")> _
		Public Property DataGravacao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataGravacao, value)
			End Set
		End Property

		''' <summary>
		''' Turning this on over a null column writes 1 January 1900 into DataGravacao. Turning it
		''' off writes null, whatever the date was.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataGravacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao)
				If Not value Then
					SetColumnValue(Columns.DataGravacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataGravacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same substitute as DataGravacao: a null DataSumario reads as 1900-01-01 00:00,
		''' and any stored date is returned as is.
		''' </summary>
		<XmlAttribute("DataSumario")> _
		Public Property DataSumario() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataSumario, value)
			End Set
		End Property

		''' <summary>
		''' For example, with DataSumario null, setting True stores 1900-01-01. The getter keeps
		''' returning that date, but it is now backed by a stored value.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If Not value Then
					SetColumnValue(Columns.DataSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSumario, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Text passed through with no substitute value.
		''' </summary>
		<XmlAttribute("DescricaoSumario")> _
		Public Property DescricaoSumario() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoSumario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoSumario, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, so a 0 cannot be told from a missing link without
		''' Fk_DisciplinaHasValue.
		''' </summary>
		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Disciplina, value)
			End Set
		End Property

		''' <summary>
		''' False clears FK_Disciplina to null. True stores 0 over null only, and leaves an existing
		''' id such as 15 untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. This is a separate column from Fk_Disciplina, and nothing here keeps
		''' the two in step.
		''' </summary>
		<XmlAttribute("Fk_DisciplinaQueFoiSubstituida")> _
		Public Property Fk_DisciplinaQueFoiSubstituida() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaQueFoiSubstituida)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DisciplinaQueFoiSubstituida, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML, so a null in FK_DisciplinaQueFoiSubstituida is
		''' serialized through the value attribute as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DisciplinaQueFoiSubstituidaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaQueFoiSubstituida) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaQueFoiSubstituida)
				If Not value Then
					SetColumnValue(Columns.Fk_DisciplinaQueFoiSubstituida, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DisciplinaQueFoiSubstituida, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, while assigning 0 stores a real 0 rather than null.
		''' </summary>
		<XmlAttribute("Fk_HorarioAlunosDisciplinaProfessor")> _
		Public Property Fk_HorarioAlunosDisciplinaProfessor() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HorarioAlunosDisciplinaProfessor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_HorarioAlunosDisciplinaProfessor, value)
			End Set
		End Property

		''' <summary>
		''' Among this class's properties, setting this flag to False is the only one that returns
		''' FK_HorarioAlunosDisciplinaProfessor to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_HorarioAlunosDisciplinaProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HorarioAlunosDisciplinaProfessor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HorarioAlunosDisciplinaProfessor)
				If Not value Then
					SetColumnValue(Columns.Fk_HorarioAlunosDisciplinaProfessor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_HorarioAlunosDisciplinaProfessor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. This is index 8 in the schema.
		''' </summary>
		<XmlAttribute("Fk_MatrizModuloVocacional")> _
		Public Property Fk_MatrizModuloVocacional() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModuloVocacional)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatrizModuloVocacional, value)
			End Set
		End Property

		''' <summary>
		''' True over a null column stores 0. Afterwards HasValue is True and
		''' Fk_MatrizModuloVocacional still reads 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatrizModuloVocacionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModuloVocacional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModuloVocacional)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizModuloVocacional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizModuloVocacional, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0: an unset FK_OfertaTurno and a stored 0 both return 0.
		''' </summary>
		<XmlAttribute("Fk_OfertaTurno")> _
		Public Property Fk_OfertaTurno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaTurno, value)
			End Set
		End Property

		''' <summary>
		''' False stores null. True stores 0 only when the column was null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_OfertaTurnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaTurno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaTurno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. This column is kept separately from Fk_OfertaTurno and is not derived
		''' from it.
		''' </summary>
		<XmlAttribute("Fk_OfertaTurnoDiscSubstituida")> _
		Public Property Fk_OfertaTurnoDiscSubstituida() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoDiscSubstituida)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaTurnoDiscSubstituida, value)
			End Set
		End Property

		''' <summary>
		''' Left out of XML, so after an XML round trip a null column comes back as a stored 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_OfertaTurnoDiscSubstituidaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoDiscSubstituida) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoDiscSubstituida)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaTurnoDiscSubstituida, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaTurnoDiscSubstituida, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. Assigning any value marks the column as set.
		''' </summary>
		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Professor, value)
			End Set
		End Property

		''' <summary>
		''' Check this before trusting Fk_Professor, because 0 is also what a missing value returns.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not value Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Professor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. This is separate from Fk_Professor, and nothing here keeps the two
		''' consistent.
		''' </summary>
		<XmlAttribute("Fk_ProfessorQueFoiSubstituido")> _
		Public Property Fk_ProfessorQueFoiSubstituido() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorQueFoiSubstituido)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorQueFoiSubstituido, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column. True over null stores 0, and True over 42 keeps 42.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorQueFoiSubstituidoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorQueFoiSubstituido) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorQueFoiSubstituido)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorQueFoiSubstituido, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorQueFoiSubstituido, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. This is index 13 in the schema, the last of the nine reference columns
		''' that start at index 5.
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
		''' Follows the same three-way rule as the other flags: False gives null, True over null
		''' gives 0, and True over a value leaves it unchanged.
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
		''' Start time kept as text; no format is checked or converted here.
		''' </summary>
		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraInicio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicio, value)
			End Set
		End Property

		''' <summary>
		''' End time kept as text; nothing here compares it with HoraInicio.
		''' </summary>
		<XmlAttribute("HoraTermo")> _
		Public Property HoraTermo() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraTermo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraTermo, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as False. MateriaDaDisciplinaHasValue tells a stored False from no value.
		''' </summary>
		<XmlAttribute("MateriaDaDisciplina")> _
		Public Property MateriaDaDisciplina() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MateriaDaDisciplina)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MateriaDaDisciplina, value)
			End Set
		End Property

		''' <summary>
		''' Turning this on over a null column stores False, which is what the getter was already
		''' returning.
		''' </summary>
		<XmlIgnore()> _
		Public Property MateriaDaDisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MateriaDaDisciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MateriaDaDisciplina)
				If Not value Then
					SetColumnValue(Columns.MateriaDaDisciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MateriaDaDisciplina, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Free text that this class never fills automatically.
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
		''' Null reads as 1 January 1900, so a record never stamped returns that date rather than
		''' failing.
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
		''' Setting True over null stamps 1 January 1900, not the current time.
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
		''' Null reads as False. This is index 19 in the schema.
		''' </summary>
		<XmlAttribute("NumeracaoCanceladaPelaGestao")> _
		Public Property NumeracaoCanceladaPelaGestao() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NumeracaoCanceladaPelaGestao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NumeracaoCanceladaPelaGestao, value)
			End Set
		End Property

		''' <summary>
		''' False stores null, True over null stores False, and True over True leaves True.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeracaoCanceladaPelaGestaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NumeracaoCanceladaPelaGestao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NumeracaoCanceladaPelaGestao)
				If Not value Then
					SetColumnValue(Columns.NumeracaoCanceladaPelaGestao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeracaoCanceladaPelaGestao, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False. This is index 20, stored apart from NumeracaoCanceladaPelaGestao
		''' with no rule here linking the two.
		''' </summary>
		<XmlAttribute("SemNumeracao")> _
		Public Property SemNumeracao() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SemNumeracao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SemNumeracao, value)
			End Set
		End Property

		''' <summary>
		''' Left out of XML output, so a null SemNumeracao is serialized as False.
		''' </summary>
		<XmlIgnore()> _
		Public Property SemNumeracaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SemNumeracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SemNumeracao)
				If Not value Then
					SetColumnValue(Columns.SemNumeracao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SemNumeracao, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Text with no null substitute, at index 21. It is the last column before the ones added
		''' out of alphabetical order.
		''' </summary>
		<XmlAttribute("SumarioAulasConjuntas")> _
		Public Property SumarioAulasConjuntas() As String
			Get
				Return GetColumnValue(Of String)(Columns.SumarioAulasConjuntas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SumarioAulasConjuntas, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 1 January 1900, so an unset creation time shows up as an early date rather
		''' than as missing.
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
		''' True over null stores 1 January 1900 as the creation time, and False clears the column.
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
		''' Text with no null substitute, at index 23.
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
		''' Null reads as 0. This is index 24 in the schema.
		''' </summary>
		<XmlAttribute("Fk_TempoLectivoTurma")> _
		Public Property Fk_TempoLectivoTurma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivoTurma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TempoLectivoTurma, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to null and True over null stores 0. An existing value is left
		''' as it is.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TempoLectivoTurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivoTurma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivoTurma)
				If Not value Then
					SetColumnValue(Columns.Fk_TempoLectivoTurma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TempoLectivoTurma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Stored as a single string; any list format inside it is left to callers.
		''' </summary>
		<XmlAttribute("ListaAlunos")> _
		Public Property ListaAlunos() As String
			Get
				Return GetColumnValue(Of String)(Columns.ListaAlunos)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ListaAlunos, value)
			End Set
		End Property

		''' <summary>
		''' Text column with no null substitute, at index 26.
		''' </summary>
		<XmlAttribute("SumarioNaoNumerado")> _
		Public Property SumarioNaoNumerado() As String
			Get
				Return GetColumnValue(Of String)(Columns.SumarioNaoNumerado)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SumarioNaoNumerado, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, so an unnumbered row and a row numbered 0 look alike here.
		''' NumeroSumarioHasValue separates them.
		''' </summary>
		<XmlAttribute("NumeroSumario")> _
		Public Property NumeroSumario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroSumario, value)
			End Set
		End Property

		''' <summary>
		''' With NumeroSumario at 12, setting False stores null, and the getter then returns 0.
		''' Setting True again stores 0, not 12.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario)
				If Not value Then
					SetColumnValue(Columns.NumeroSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroSumario, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Every typed column getter selects from Schema.Columns by position, matching the Add
		''' order in GetTableSchema. Index 0 is the key.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AulaComParteAssincronaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2, because DataGravacao is the third column added.
		''' </summary>
		Public Shared ReadOnly Property DataGravacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaQueFoiSubstituidaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_HorarioAlunosDisciplinaProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizModuloVocacionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaTurnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaTurnoDiscSubstituidaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorQueFoiSubstituidoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Index 14, because HoraInicio follows the nine reference columns at 5 to 13.
		''' </summary>
		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property MateriaDaDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property NumeracaoCanceladaPelaGestaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property SemNumeracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property SumarioAulasConjuntasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		''' <summary>
		''' CreatedOn is at 22 even though it sorts before most names, because indexes follow the
		''' Add order, not the alphabet. CreatedBy follows at 23.
		''' </summary>
		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TempoLectivoTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property ListaAlunosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property SumarioNaoNumeradoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		''' <summary>
		''' The last accessor, at index 27. A column added after NumeroSumario in GetTableSchema
		''' would take index 28.
		''' </summary>
		Public Shared ReadOnly Property NumeroSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name constants read by every property. The string values, not the member names,
		''' reach the data layer; for example, Fk_Turma holds "FK_Turma".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Instance field required because a VB Structure must have at least one non-Shared
			''' member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ProfessorSumario As String = "PK_ProfessorSumario"
			Public Shared AulaComParteAssincrona As String = "AulaComParteAssincrona"
			Public Shared DataGravacao As String = "DataGravacao"
			Public Shared DataSumario As String = "DataSumario"
			Public Shared DescricaoSumario As String = "DescricaoSumario"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_DisciplinaQueFoiSubstituida As String = "FK_DisciplinaQueFoiSubstituida"
			Public Shared Fk_HorarioAlunosDisciplinaProfessor As String = "FK_HorarioAlunosDisciplinaProfessor"
			Public Shared Fk_MatrizModuloVocacional As String = "FK_MatrizModuloVocacional"
			Public Shared Fk_OfertaTurno As String = "FK_OfertaTurno"
			Public Shared Fk_OfertaTurnoDiscSubstituida As String = "FK_OfertaTurnoDiscSubstituida"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_ProfessorQueFoiSubstituido As String = "FK_ProfessorQueFoiSubstituido"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared MateriaDaDisciplina As String = "MateriaDaDisciplina"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared NumeracaoCanceladaPelaGestao As String = "NumeracaoCanceladaPelaGestao"
			Public Shared SemNumeracao As String = "SemNumeracao"
			Public Shared SumarioAulasConjuntas As String = "SumarioAulasConjuntas"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared Fk_TempoLectivoTurma As String = "FK_TempoLectivoTurma"
			Public Shared ListaAlunos As String = "ListaAlunos"
			Public Shared SumarioNaoNumerado As String = "SumarioNaoNumerado"
			Public Shared NumeroSumario As String = "NumeroSumario"
		End Structure
#End Region
	End Class
End Namespace
