Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Turma table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Turma
		Inherits ActiveRecord(Of Turma)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. SetSQLProps runs first so the 31-column schema is in place
		''' before defaults are applied. MarkNew comes last and flags the instance so that a later
		''' save inserts a new M_Turma row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, this overload applies no defaults at all, because it
		''' never reaches InitSetDefaults; True calls ForceDefaults instead. In either case the
		''' record is marked new afterwards.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Private wrapper so that the three constructors wanting ordinary defaults share one call.
		''' The useDatabaseDefaults overload does not call it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' keyID is matched against PK_Turma. There is no MarkNew here, so LoadByKey, not this
		''' constructor, decides whether the instance counts as new or loaded.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. Pass one of the Columns field values, such as
		''' Columns.Fk_Escola, so the name matches a column registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, so the table metadata is built once per type rather than once per record. Every
		''' constructor and the Schema getter route through it.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor: the first read while BaseSchema is Nothing builds the schema. This lets
		''' CreateQuery and all the typed column accessors below work even before any Turma has been
		''' constructed.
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
			' IsSchemaInitialized turns repeat calls into no-ops. That is what lets every
			' constructor call SetSQLProps without rebuilding the column list or registering
			' M_Turma with the provider a second time.
			If Not IsSchemaInitialized Then
				' The table is bound to the SubSonicProviderEnsinoBasico provider here. The
				' AddSchema call at the end names the same provider, and the two names must stay
				' identical.
				Dim schema As New TableSchema.Table("M_Turma", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				' A fresh column collection is created before any Add, so the 31 Add calls below
				' define the complete list and their order.
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Column position 0. It is the only primary key, auto-incremented and
				' non-nullable, which is why Pk_Turma below reads a plain Integer and has no
				' HasValue companion.
				Dim colvarPk_Turma As New TableSchema.TableColumn(schema)
				colvarPk_Turma.ColumnName = "PK_Turma"
				colvarPk_Turma.DataType = DbType.Int32
				colvarPk_Turma.MaxLength = 0
				' Marked auto-incremented, so the schema tells SubSonic that the database supplies
				' this value when a row is inserted.
				colvarPk_Turma.AutoIncrement = True
				colvarPk_Turma.IsNullable = False
				colvarPk_Turma.IsPrimaryKey = True
				colvarPk_Turma.IsForeignKey = False
				colvarPk_Turma.IsReadOnly = False
				schema.Columns.Add(colvarPk_Turma)

				' From here on, every column is nullable. Each nullable Int32, Boolean or DateTime
				' column gets a getter with a fallback plus a HasValue property, while String
				' columns get a plain pass-through property.
				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				' The order of these Add calls fixes each column's index. AnoLectivo is the second
				' column added, so it sits at index 1, which is exactly what AnoLectivoColumn
				' reads.
				schema.Columns.Add(colvarAnoLectivo)

				Dim colvarDTDiaSemanaAtende As New TableSchema.TableColumn(schema)
				colvarDTDiaSemanaAtende.ColumnName = "DTDiaSemanaAtende"
				colvarDTDiaSemanaAtende.DataType = DbType.Int32
				colvarDTDiaSemanaAtende.MaxLength = 0
				colvarDTDiaSemanaAtende.AutoIncrement = False
				colvarDTDiaSemanaAtende.IsNullable = True
				colvarDTDiaSemanaAtende.IsPrimaryKey = False
				colvarDTDiaSemanaAtende.IsForeignKey = False
				colvarDTDiaSemanaAtende.IsReadOnly = False
				schema.Columns.Add(colvarDTDiaSemanaAtende)

				' DadosExtra and Designacao, at indices 3 and 4, are String columns. Their
				' properties hand back whatever text is stored without substituting a fallback.
				Dim colvarDadosExtra As New TableSchema.TableColumn(schema)
				colvarDadosExtra.ColumnName = "DadosExtra"
				colvarDadosExtra.DataType = DbType.String
				colvarDadosExtra.MaxLength = 0
				colvarDadosExtra.AutoIncrement = False
				colvarDadosExtra.IsNullable = True
				colvarDadosExtra.IsPrimaryKey = False
				colvarDadosExtra.IsForeignKey = False
				colvarDadosExtra.IsReadOnly = False
				schema.Columns.Add(colvarDadosExtra)

				Dim colvarDesignacao As New TableSchema.TableColumn(schema)
				colvarDesignacao.ColumnName = "Designacao"
				colvarDesignacao.DataType = DbType.String
				colvarDesignacao.MaxLength = 0
				colvarDesignacao.AutoIncrement = False
				colvarDesignacao.IsNullable = True
				colvarDesignacao.IsPrimaryKey = False
				colvarDesignacao.IsForeignKey = False
				colvarDesignacao.IsReadOnly = False
				schema.Columns.Add(colvarDesignacao)

				' FK_Ano through FK_ProfessorSubDirectorTurma occupy indices 5 to 9 and are
				' nullable Int32. Each property reads NULL as 0 and is paired with a HasValue
				' flag.
				Dim colvarFk_Ano As New TableSchema.TableColumn(schema)
				colvarFk_Ano.ColumnName = "FK_Ano"
				colvarFk_Ano.DataType = DbType.Int32
				colvarFk_Ano.MaxLength = 0
				colvarFk_Ano.AutoIncrement = False
				colvarFk_Ano.IsNullable = True
				colvarFk_Ano.IsPrimaryKey = False
				colvarFk_Ano.IsForeignKey = False
				colvarFk_Ano.IsReadOnly = False
				schema.Columns.Add(colvarFk_Ano)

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

				Dim colvarFk_Gestor As New TableSchema.TableColumn(schema)
				colvarFk_Gestor.ColumnName = "FK_Gestor"
				colvarFk_Gestor.DataType = DbType.Int32
				colvarFk_Gestor.MaxLength = 0
				colvarFk_Gestor.AutoIncrement = False
				colvarFk_Gestor.IsNullable = True
				colvarFk_Gestor.IsPrimaryKey = False
				colvarFk_Gestor.IsForeignKey = False
				colvarFk_Gestor.IsReadOnly = False
				schema.Columns.Add(colvarFk_Gestor)

				Dim colvarFk_ProfessorDirectorTurma As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorDirectorTurma.ColumnName = "FK_ProfessorDirectorTurma"
				colvarFk_ProfessorDirectorTurma.DataType = DbType.Int32
				colvarFk_ProfessorDirectorTurma.MaxLength = 0
				colvarFk_ProfessorDirectorTurma.AutoIncrement = False
				colvarFk_ProfessorDirectorTurma.IsNullable = True
				colvarFk_ProfessorDirectorTurma.IsPrimaryKey = False
				colvarFk_ProfessorDirectorTurma.IsForeignKey = False
				colvarFk_ProfessorDirectorTurma.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorDirectorTurma)

				Dim colvarFk_ProfessorSubDirectorTurma As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorSubDirectorTurma.ColumnName = "FK_ProfessorSubDirectorTurma"
				colvarFk_ProfessorSubDirectorTurma.DataType = DbType.Int32
				colvarFk_ProfessorSubDirectorTurma.MaxLength = 0
				colvarFk_ProfessorSubDirectorTurma.AutoIncrement = False
				colvarFk_ProfessorSubDirectorTurma.IsNullable = True
				colvarFk_ProfessorSubDirectorTurma.IsPrimaryKey = False
				colvarFk_ProfessorSubDirectorTurma.IsForeignKey = False
				colvarFk_ProfessorSubDirectorTurma.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorSubDirectorTurma)

				' HoraInicioDTAtende and HoraTermoDTAtende, at indices 10 and 11, are stored as
				' String rather than a time type. This class does no parsing or format check on
				' them.
				Dim colvarHoraInicioDTAtende As New TableSchema.TableColumn(schema)
				colvarHoraInicioDTAtende.ColumnName = "HoraInicioDTAtende"
				colvarHoraInicioDTAtende.DataType = DbType.String
				colvarHoraInicioDTAtende.MaxLength = 0
				colvarHoraInicioDTAtende.AutoIncrement = False
				colvarHoraInicioDTAtende.IsNullable = True
				colvarHoraInicioDTAtende.IsPrimaryKey = False
				colvarHoraInicioDTAtende.IsForeignKey = False
				colvarHoraInicioDTAtende.IsReadOnly = False
				schema.Columns.Add(colvarHoraInicioDTAtende)

				Dim colvarHoraTermoDTAtende As New TableSchema.TableColumn(schema)
				colvarHoraTermoDTAtende.ColumnName = "HoraTermoDTAtende"
				colvarHoraTermoDTAtende.DataType = DbType.String
				colvarHoraTermoDTAtende.MaxLength = 0
				colvarHoraTermoDTAtende.AutoIncrement = False
				colvarHoraTermoDTAtende.IsNullable = True
				colvarHoraTermoDTAtende.IsPrimaryKey = False
				colvarHoraTermoDTAtende.IsForeignKey = False
				colvarHoraTermoDTAtende.IsReadOnly = False
				schema.Columns.Add(colvarHoraTermoDTAtende)

				' Nullable Boolean at index 12. Its property reads NULL as False, so
				' MigrouTurmaParaNovoAnoHasValue is the only way to tell an unset flag from an
				' explicit False.
				Dim colvarMigrouTurmaParaNovoAno As New TableSchema.TableColumn(schema)
				colvarMigrouTurmaParaNovoAno.ColumnName = "MigrouTurmaParaNovoAno"
				colvarMigrouTurmaParaNovoAno.DataType = DbType.Boolean
				colvarMigrouTurmaParaNovoAno.MaxLength = 0
				colvarMigrouTurmaParaNovoAno.AutoIncrement = False
				colvarMigrouTurmaParaNovoAno.IsNullable = True
				colvarMigrouTurmaParaNovoAno.IsPrimaryKey = False
				colvarMigrouTurmaParaNovoAno.IsForeignKey = False
				colvarMigrouTurmaParaNovoAno.IsReadOnly = False
				schema.Columns.Add(colvarMigrouTurmaParaNovoAno)

				' Nullable DateTime at index 13. ModifiedOn reads NULL as a fixed fallback date
				' rather than failing.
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

				' The numeric Previstas triple sits at 14 to 16, followed by the Bloqueadas
				' Boolean triple at 17 to 19. So Previstas{n}P is at 13+n and
				' Previstas{n}PBloqueadas at 16+n; for n = 2 that gives 15 and 18.
				Dim colvarPrevistas1P As New TableSchema.TableColumn(schema)
				colvarPrevistas1P.ColumnName = "Previstas1P"
				colvarPrevistas1P.DataType = DbType.Int32
				colvarPrevistas1P.MaxLength = 0
				colvarPrevistas1P.AutoIncrement = False
				colvarPrevistas1P.IsNullable = True
				colvarPrevistas1P.IsPrimaryKey = False
				colvarPrevistas1P.IsForeignKey = False
				colvarPrevistas1P.IsReadOnly = False
				schema.Columns.Add(colvarPrevistas1P)

				Dim colvarPrevistas2P As New TableSchema.TableColumn(schema)
				colvarPrevistas2P.ColumnName = "Previstas2P"
				colvarPrevistas2P.DataType = DbType.Int32
				colvarPrevistas2P.MaxLength = 0
				colvarPrevistas2P.AutoIncrement = False
				colvarPrevistas2P.IsNullable = True
				colvarPrevistas2P.IsPrimaryKey = False
				colvarPrevistas2P.IsForeignKey = False
				colvarPrevistas2P.IsReadOnly = False
				schema.Columns.Add(colvarPrevistas2P)

				Dim colvarPrevistas3P As New TableSchema.TableColumn(schema)
				colvarPrevistas3P.ColumnName = "Previstas3P"
				colvarPrevistas3P.DataType = DbType.Int32
				colvarPrevistas3P.MaxLength = 0
				colvarPrevistas3P.AutoIncrement = False
				colvarPrevistas3P.IsNullable = True
				colvarPrevistas3P.IsPrimaryKey = False
				colvarPrevistas3P.IsForeignKey = False
				colvarPrevistas3P.IsReadOnly = False
				schema.Columns.Add(colvarPrevistas3P)

				Dim colvarPrevistas1PBloqueadas As New TableSchema.TableColumn(schema)
				colvarPrevistas1PBloqueadas.ColumnName = "Previstas1PBloqueadas"
				colvarPrevistas1PBloqueadas.DataType = DbType.Boolean
				colvarPrevistas1PBloqueadas.MaxLength = 0
				colvarPrevistas1PBloqueadas.AutoIncrement = False
				colvarPrevistas1PBloqueadas.IsNullable = True
				colvarPrevistas1PBloqueadas.IsPrimaryKey = False
				colvarPrevistas1PBloqueadas.IsForeignKey = False
				colvarPrevistas1PBloqueadas.IsReadOnly = False
				schema.Columns.Add(colvarPrevistas1PBloqueadas)

				Dim colvarPrevistas2PBloqueadas As New TableSchema.TableColumn(schema)
				colvarPrevistas2PBloqueadas.ColumnName = "Previstas2PBloqueadas"
				colvarPrevistas2PBloqueadas.DataType = DbType.Boolean
				colvarPrevistas2PBloqueadas.MaxLength = 0
				colvarPrevistas2PBloqueadas.AutoIncrement = False
				colvarPrevistas2PBloqueadas.IsNullable = True
				colvarPrevistas2PBloqueadas.IsPrimaryKey = False
				colvarPrevistas2PBloqueadas.IsForeignKey = False
				colvarPrevistas2PBloqueadas.IsReadOnly = False
				schema.Columns.Add(colvarPrevistas2PBloqueadas)

				Dim colvarPrevistas3PBloqueadas As New TableSchema.TableColumn(schema)
				colvarPrevistas3PBloqueadas.ColumnName = "Previstas3PBloqueadas"
				colvarPrevistas3PBloqueadas.DataType = DbType.Boolean
				colvarPrevistas3PBloqueadas.MaxLength = 0
				colvarPrevistas3PBloqueadas.AutoIncrement = False
				colvarPrevistas3PBloqueadas.IsNullable = True
				colvarPrevistas3PBloqueadas.IsPrimaryKey = False
				colvarPrevistas3PBloqueadas.IsForeignKey = False
				colvarPrevistas3PBloqueadas.IsReadOnly = False
				schema.Columns.Add(colvarPrevistas3PBloqueadas)

				' Intercalares follows the same layout shifted by six. Intercalares{n}P sits at
				' 19+n and Intercalares{n}PBloqueadas at 22+n, so Intercalares3P is at 22 and
				' Intercalares1PBloqueadas at 23.
				Dim colvarIntercalares1P As New TableSchema.TableColumn(schema)
				colvarIntercalares1P.ColumnName = "Intercalares1P"
				colvarIntercalares1P.DataType = DbType.Int32
				colvarIntercalares1P.MaxLength = 0
				colvarIntercalares1P.AutoIncrement = False
				colvarIntercalares1P.IsNullable = True
				colvarIntercalares1P.IsPrimaryKey = False
				colvarIntercalares1P.IsForeignKey = False
				colvarIntercalares1P.IsReadOnly = False
				schema.Columns.Add(colvarIntercalares1P)

				Dim colvarIntercalares2P As New TableSchema.TableColumn(schema)
				colvarIntercalares2P.ColumnName = "Intercalares2P"
				colvarIntercalares2P.DataType = DbType.Int32
				colvarIntercalares2P.MaxLength = 0
				colvarIntercalares2P.AutoIncrement = False
				colvarIntercalares2P.IsNullable = True
				colvarIntercalares2P.IsPrimaryKey = False
				colvarIntercalares2P.IsForeignKey = False
				colvarIntercalares2P.IsReadOnly = False
				schema.Columns.Add(colvarIntercalares2P)

				Dim colvarIntercalares3P As New TableSchema.TableColumn(schema)
				colvarIntercalares3P.ColumnName = "Intercalares3P"
				colvarIntercalares3P.DataType = DbType.Int32
				colvarIntercalares3P.MaxLength = 0
				colvarIntercalares3P.AutoIncrement = False
				colvarIntercalares3P.IsNullable = True
				colvarIntercalares3P.IsPrimaryKey = False
				colvarIntercalares3P.IsForeignKey = False
				colvarIntercalares3P.IsReadOnly = False
				schema.Columns.Add(colvarIntercalares3P)

				Dim colvarIntercalares1PBloqueadas As New TableSchema.TableColumn(schema)
				colvarIntercalares1PBloqueadas.ColumnName = "Intercalares1PBloqueadas"
				colvarIntercalares1PBloqueadas.DataType = DbType.Boolean
				colvarIntercalares1PBloqueadas.MaxLength = 0
				colvarIntercalares1PBloqueadas.AutoIncrement = False
				colvarIntercalares1PBloqueadas.IsNullable = True
				colvarIntercalares1PBloqueadas.IsPrimaryKey = False
				colvarIntercalares1PBloqueadas.IsForeignKey = False
				colvarIntercalares1PBloqueadas.IsReadOnly = False
				schema.Columns.Add(colvarIntercalares1PBloqueadas)

				Dim colvarIntercalares2PBloqueadas As New TableSchema.TableColumn(schema)
				colvarIntercalares2PBloqueadas.ColumnName = "Intercalares2PBloqueadas"
				colvarIntercalares2PBloqueadas.DataType = DbType.Boolean
				colvarIntercalares2PBloqueadas.MaxLength = 0
				colvarIntercalares2PBloqueadas.AutoIncrement = False
				colvarIntercalares2PBloqueadas.IsNullable = True
				colvarIntercalares2PBloqueadas.IsPrimaryKey = False
				colvarIntercalares2PBloqueadas.IsForeignKey = False
				colvarIntercalares2PBloqueadas.IsReadOnly = False
				schema.Columns.Add(colvarIntercalares2PBloqueadas)

				Dim colvarIntercalares3PBloqueadas As New TableSchema.TableColumn(schema)
				colvarIntercalares3PBloqueadas.ColumnName = "Intercalares3PBloqueadas"
				colvarIntercalares3PBloqueadas.DataType = DbType.Boolean
				colvarIntercalares3PBloqueadas.MaxLength = 0
				colvarIntercalares3PBloqueadas.AutoIncrement = False
				colvarIntercalares3PBloqueadas.IsNullable = True
				colvarIntercalares3PBloqueadas.IsPrimaryKey = False
				colvarIntercalares3PBloqueadas.IsForeignKey = False
				colvarIntercalares3PBloqueadas.IsReadOnly = False
				schema.Columns.Add(colvarIntercalares3PBloqueadas)

				' The three Observacao columns are String and sit at 25+n for period n, so
				' Observacao1Periodo is at 26 and Observacao3Periodo at 28.
				Dim colvarObservacao1Periodo As New TableSchema.TableColumn(schema)
				colvarObservacao1Periodo.ColumnName = "Observacao1Periodo"
				colvarObservacao1Periodo.DataType = DbType.String
				colvarObservacao1Periodo.MaxLength = 0
				colvarObservacao1Periodo.AutoIncrement = False
				colvarObservacao1Periodo.IsNullable = True
				colvarObservacao1Periodo.IsPrimaryKey = False
				colvarObservacao1Periodo.IsForeignKey = False
				colvarObservacao1Periodo.IsReadOnly = False
				schema.Columns.Add(colvarObservacao1Periodo)

				Dim colvarObservacao2Periodo As New TableSchema.TableColumn(schema)
				colvarObservacao2Periodo.ColumnName = "Observacao2Periodo"
				colvarObservacao2Periodo.DataType = DbType.String
				colvarObservacao2Periodo.MaxLength = 0
				colvarObservacao2Periodo.AutoIncrement = False
				colvarObservacao2Periodo.IsNullable = True
				colvarObservacao2Periodo.IsPrimaryKey = False
				colvarObservacao2Periodo.IsForeignKey = False
				colvarObservacao2Periodo.IsReadOnly = False
				schema.Columns.Add(colvarObservacao2Periodo)

				Dim colvarObservacao3Periodo As New TableSchema.TableColumn(schema)
				colvarObservacao3Periodo.ColumnName = "Observacao3Periodo"
				colvarObservacao3Periodo.DataType = DbType.String
				colvarObservacao3Periodo.MaxLength = 0
				colvarObservacao3Periodo.AutoIncrement = False
				colvarObservacao3Periodo.IsNullable = True
				colvarObservacao3Periodo.IsPrimaryKey = False
				colvarObservacao3Periodo.IsForeignKey = False
				colvarObservacao3Periodo.IsReadOnly = False
				schema.Columns.Add(colvarObservacao3Periodo)

				' Appended after the observations, so FK_TempoLectivoTurmaDTTempoAtende sits at 29
				' rather than beside the other FK_ columns. Its typed accessor must keep using
				' that position.
				Dim colvarFk_TempoLectivoTurmaDTTempoAtende As New TableSchema.TableColumn(schema)
				colvarFk_TempoLectivoTurmaDTTempoAtende.ColumnName = "FK_TempoLectivoTurmaDTTempoAtende"
				colvarFk_TempoLectivoTurmaDTTempoAtende.DataType = DbType.Int32
				colvarFk_TempoLectivoTurmaDTTempoAtende.MaxLength = 0
				colvarFk_TempoLectivoTurmaDTTempoAtende.AutoIncrement = False
				colvarFk_TempoLectivoTurmaDTTempoAtende.IsNullable = True
				colvarFk_TempoLectivoTurmaDTTempoAtende.IsPrimaryKey = False
				colvarFk_TempoLectivoTurmaDTTempoAtende.IsForeignKey = False
				colvarFk_TempoLectivoTurmaDTTempoAtende.IsReadOnly = False
				schema.Columns.Add(colvarFk_TempoLectivoTurmaDTTempoAtende)

				' Last column, at index 30. Adding a new column after it keeps every existing
				' index stable, while inserting one earlier would shift all later typed accessors.
				Dim colvarFk_ProfessorSecretario As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorSecretario.ColumnName = "FK_ProfessorSecretario"
				colvarFk_ProfessorSecretario.DataType = DbType.Int32
				colvarFk_ProfessorSecretario.MaxLength = 0
				colvarFk_ProfessorSecretario.AutoIncrement = False
				colvarFk_ProfessorSecretario.IsNullable = True
				colvarFk_ProfessorSecretario.IsPrimaryKey = False
				colvarFk_ProfessorSecretario.IsForeignKey = False
				colvarFk_ProfessorSecretario.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorSecretario)

				' Assigned only after all 31 columns are in place. The Schema getter checks this
				' same BaseSchema for Nothing to decide whether a build is needed.
				BaseSchema = schema
				' Registers the finished schema with the provider under M_Turma, the same table
				' name passed to the TableSchema.Table constructor above.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_Turma", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a query bound to the full M_Turma schema. Going through Schema rather than
		''' BaseSchema means the schema is built on demand if nothing has built it yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Non-nullable, auto-incremented key read straight as Integer, with no NULL fallback and
		''' no HasValue pair.
		''' </summary>
		<XmlAttribute("Pk_Turma")> _
		Public Property Pk_Turma() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Turma)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Turma, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' Reads through Nullable(Of Integer) so that a NULL can be detected and mapped to
				' 0. A stored 0 and a NULL therefore both return 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Stores any Integer, including 0, as a real value, so after AnoLectivo = 0 the
				' HasValue flag reads True. Writing NULL needs AnoLectivoHasValue = False.
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Reports whether the column holds a value at all, which the zero-fallback getter cannot
		''' show.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setter rules, traced: on a NULL column, True writes 0, so AnoLectivo reads 0 and
				' HasValue reads True. On a column holding 7, True changes nothing. False always
				' writes Nothing, whatever was stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same nullable-integer pattern as AnoLectivo: NULL reads as 0 and no range check is
		''' applied on set. Use DTDiaSemanaAtendeHasValue to detect NULL.
		''' </summary>
		<XmlAttribute("DTDiaSemanaAtende")> _
		Public Property DTDiaSemanaAtende() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DTDiaSemanaAtende)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.DTDiaSemanaAtende, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DTDiaSemanaAtendeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DTDiaSemanaAtende) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read before the test only so that True can leave an
				' existing number untouched. For example, a stored 3 survives HasValue = True,
				' while NULL becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DTDiaSemanaAtende)
				If Not value Then
					SetColumnValue(Columns.DTDiaSemanaAtende, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DTDiaSemanaAtende, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Pass-through String. Unlike the numeric properties, no fallback is substituted, so
		''' callers must handle a missing value themselves.
		''' </summary>
		<XmlAttribute("DadosExtra")> _
		Public Property DadosExtra() As String
			Get
				Return GetColumnValue(Of String)(Columns.DadosExtra)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DadosExtra, value)
			End Set
		End Property

		''' <summary>
		''' Same pass-through as DadosExtra, with no trimming or fallback applied to the stored
		''' text.
		''' </summary>
		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. Code comparing Fk_Ano with another key should check Fk_AnoHasValue
		''' first, because 0 here may mean there is no value at all.
		''' </summary>
		<XmlAttribute("Fk_Ano")> _
		Public Property Fk_Ano() As Integer
			Get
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

		''' <summary>
		''' HasValue pair for Fk_Ano. The AnoLectivoHasValue trace applies unchanged, with the same
		''' fill value of 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If Not value Then
					SetColumnValue(Columns.Fk_Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Ano, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 mapping. Setting Fk_Escola = 0 through this setter stores a real 0, which
		''' then makes Fk_EscolaHasValue read True.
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
				' False clears the column to NULL whatever key was stored; True fills in 0 only
				' when the column is currently NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. No lookup or existence check against any other table is made when this
		''' is set.
		''' </summary>
		<XmlAttribute("Fk_Gestor")> _
		Public Property Fk_Gestor() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Gestor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Gestor, value)
			End Set
		End Property

		''' <summary>
		''' HasValue pair for Fk_Gestor. Reading it changes nothing, but setting it may write 0 or
		''' Nothing into FK_Gestor and so alter what a later save sends.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_GestorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Gestor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Gestor)
				If Not value Then
					SetColumnValue(Columns.Fk_Gestor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Gestor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same nullable-integer mapping as the other FK_ properties. Pair it with
		''' Fk_ProfessorDirectorTurmaHasValue whenever 0 could be confused with a missing reference.
		''' </summary>
		<XmlAttribute("Fk_ProfessorDirectorTurma")> _
		Public Property Fk_ProfessorDirectorTurma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDirectorTurma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorDirectorTurma, value)
			End Set
		End Property

		''' <summary>
		''' Only this HasValue property can store NULL into FK_ProfessorDirectorTurma, because the
		''' main setter takes a non-nullable Integer.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorDirectorTurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDirectorTurma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDirectorTurma)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorDirectorTurma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorDirectorTurma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Mirrors Fk_ProfessorDirectorTurma against its own column. The two properties share no
		''' state, so setting one never changes the other.
		''' </summary>
		<XmlAttribute("Fk_ProfessorSubDirectorTurma")> _
		Public Property Fk_ProfessorSubDirectorTurma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSubDirectorTurma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorSubDirectorTurma, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores 0. The record then holds a 0 key that the getter
		''' cannot tell apart from an unset one; only this flag can.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorSubDirectorTurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSubDirectorTurma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSubDirectorTurma)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorSubDirectorTurma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorSubDirectorTurma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Pass-through String. No ordering check against HoraTermoDTAtende is made here, so any
		''' pair of texts can be stored.
		''' </summary>
		<XmlAttribute("HoraInicioDTAtende")> _
		Public Property HoraInicioDTAtende() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraInicioDTAtende)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicioDTAtende, value)
			End Set
		End Property

		<XmlAttribute("HoraTermoDTAtende")> _
		Public Property HoraTermoDTAtende() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraTermoDTAtende)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraTermoDTAtende, value)
			End Set
		End Property

		<XmlAttribute("MigrouTurmaParaNovoAno")> _
		Public Property MigrouTurmaParaNovoAno() As Boolean
			Get
				' Reads through Nullable(Of Boolean) and maps NULL to False, so a False from this
				' getter does not prove the flag was ever set.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MigrouTurmaParaNovoAno)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				' Writes a definite True or False. Clearing the column back to NULL needs
				' MigrouTurmaParaNovoAnoHasValue = False.
				SetColumnValue(Columns.MigrouTurmaParaNovoAno, value)
			End Set
		End Property

		''' <summary>
		''' Reports NULL versus set for MigrouTurmaParaNovoAno; unlike the getter, it never falls
		''' back to False.
		''' </summary>
		<XmlIgnore()> _
		Public Property MigrouTurmaParaNovoAnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MigrouTurmaParaNovoAno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Traced: on NULL, True writes False, so the getter still returns False but
				' HasValue becomes True. On a stored True, True leaves it as it is. False clears
				' the column to NULL.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MigrouTurmaParaNovoAno)
				If Not value Then
					SetColumnValue(Columns.MigrouTurmaParaNovoAno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MigrouTurmaParaNovoAno, False)
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' A NULL ModifiedOn reads as the fallback date built on the next lines, so
				' comparisons on this getter treat unset rows as holding that date rather than
				' failing.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Stores the given DateTime as a real value. None of the other setters here write
				' ModifiedOn.
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		''' <summary>
		''' Reports whether ModifiedOn holds a real value, which the fallback-date getter hides.
		''' </summary>
		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' On NULL, True writes the same fallback date the getter returns, so the visible
				' value does not change but HasValue flips to True. False clears the column to
				' NULL.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Previstas1P follows the nullable-integer pattern: NULL reads as 0, and any value that is
		''' set, 0 included, counts as present.
		''' </summary>
		<XmlAttribute("Previstas1P")> _
		Public Property Previstas1P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Previstas1P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Previstas1P, value)
			End Set
		End Property

		''' <summary>
		''' HasValue pair for Previstas1P. The same three cases as AnoLectivoHasValue apply, with 0
		''' as the fill value.
		''' </summary>
		<XmlIgnore()> _
		Public Property Previstas1PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Previstas1P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Previstas1P)
				If Not value Then
					SetColumnValue(Columns.Previstas1P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Previstas1P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Second of the three Previstas periods, at index 15. It is an independent column with the
		''' same NULL-to-0 mapping.
		''' </summary>
		<XmlAttribute("Previstas2P")> _
		Public Property Previstas2P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Previstas2P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Previstas2P, value)
			End Set
		End Property

		''' <summary>
		''' HasValue pair for Previstas2P: on NULL, True writes 0; on a stored value, True keeps it;
		''' False clears the column.
		''' </summary>
		<XmlIgnore()> _
		Public Property Previstas2PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Previstas2P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Previstas2P)
				If Not value Then
					SetColumnValue(Columns.Previstas2P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Previstas2P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Third Previstas period, at index 16. No total across the three periods is computed in
		''' this class.
		''' </summary>
		<XmlAttribute("Previstas3P")> _
		Public Property Previstas3P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Previstas3P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Previstas3P, value)
			End Set
		End Property

		''' <summary>
		''' HasValue pair for Previstas3P. It only touches FK-free column 16, so the other two
		''' periods are unaffected.
		''' </summary>
		<XmlIgnore()> _
		Public Property Previstas3PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Previstas3P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Previstas3P)
				If Not value Then
					SetColumnValue(Columns.Previstas3P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Previstas3P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean companion of Previstas1P, stored in its own column. NULL reads as False, and
		''' nothing here stops Previstas1P from being set while this reads True.
		''' </summary>
		<XmlAttribute("Previstas1PBloqueadas")> _
		Public Property Previstas1PBloqueadas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Previstas1PBloqueadas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Previstas1PBloqueadas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Previstas1PBloqueadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Previstas1PBloqueadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Traced: NULL plus True writes False; a stored True plus True is kept; False
				' always clears. The getter reads False in the first and last cases.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Previstas1PBloqueadas)
				If Not value Then
					SetColumnValue(Columns.Previstas1PBloqueadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Previstas1PBloqueadas, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same Boolean mapping for the second period: NULL and False are indistinguishable through
		''' the getter.
		''' </summary>
		<XmlAttribute("Previstas2PBloqueadas")> _
		Public Property Previstas2PBloqueadas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Previstas2PBloqueadas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Previstas2PBloqueadas, value)
			End Set
		End Property

		''' <summary>
		''' HasValue pair for Previstas2PBloqueadas. True fills in False only when the column is
		''' NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Previstas2PBloqueadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Previstas2PBloqueadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Previstas2PBloqueadas)
				If Not value Then
					SetColumnValue(Columns.Previstas2PBloqueadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Previstas2PBloqueadas, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same Boolean mapping for the third period. Check Previstas3PBloqueadasHasValue to tell
		''' NULL from False.
		''' </summary>
		<XmlAttribute("Previstas3PBloqueadas")> _
		Public Property Previstas3PBloqueadas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Previstas3PBloqueadas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Previstas3PBloqueadas, value)
			End Set
		End Property

		''' <summary>
		''' HasValue pair for Previstas3PBloqueadas, following the same three cases as the other
		''' Boolean flags.
		''' </summary>
		<XmlIgnore()> _
		Public Property Previstas3PBloqueadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Previstas3PBloqueadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Previstas3PBloqueadas)
				If Not value Then
					SetColumnValue(Columns.Previstas3PBloqueadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Previstas3PBloqueadas, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Intercalares1P uses the nullable-integer pattern at index 20. NULL reads as 0, and
		''' Intercalares1PHasValue separates NULL from a stored 0.
		''' </summary>
		<XmlAttribute("Intercalares1P")> _
		Public Property Intercalares1P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Intercalares1P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Intercalares1P, value)
			End Set
		End Property

		''' <summary>
		''' HasValue pair for Intercalares1P. On NULL, True stores 0 and False always clears.
		''' </summary>
		<XmlIgnore()> _
		Public Property Intercalares1PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Intercalares1P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Intercalares1P)
				If Not value Then
					SetColumnValue(Columns.Intercalares1P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Intercalares1P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Second Intercalares period, at index 21. Its value is independent of Previstas2P, which
		''' lives in a separate column.
		''' </summary>
		<XmlAttribute("Intercalares2P")> _
		Public Property Intercalares2P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Intercalares2P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Intercalares2P, value)
			End Set
		End Property

		''' <summary>
		''' HasValue pair for Intercalares2P. A stored value survives True unchanged, and only False
		''' removes it.
		''' </summary>
		<XmlIgnore()> _
		Public Property Intercalares2PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Intercalares2P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Intercalares2P)
				If Not value Then
					SetColumnValue(Columns.Intercalares2P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Intercalares2P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Third Intercalares period, at index 22. A NULL here reads as 0.
		''' </summary>
		<XmlAttribute("Intercalares3P")> _
		Public Property Intercalares3P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Intercalares3P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Intercalares3P, value)
			End Set
		End Property

		''' <summary>
		''' HasValue pair for Intercalares3P. Setting True on NULL makes the getter return 0 as a
		''' real stored value.
		''' </summary>
		<XmlIgnore()> _
		Public Property Intercalares3PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Intercalares3P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Intercalares3P)
				If Not value Then
					SetColumnValue(Columns.Intercalares3P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Intercalares3P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean at index 23, separate from Intercalares1P itself. NULL reads as False, so use
		''' the HasValue pair to find unset rows.
		''' </summary>
		<XmlAttribute("Intercalares1PBloqueadas")> _
		Public Property Intercalares1PBloqueadas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Intercalares1PBloqueadas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Intercalares1PBloqueadas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Intercalares1PBloqueadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Intercalares1PBloqueadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same three-case setter as the other Boolean HasValue properties: True fills in
				' False only when the column is NULL, and False clears it.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Intercalares1PBloqueadas)
				If Not value Then
					SetColumnValue(Columns.Intercalares1PBloqueadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Intercalares1PBloqueadas, False)
				End If
			End Set
		End Property

		<XmlAttribute("Intercalares2PBloqueadas")> _
		Public Property Intercalares2PBloqueadas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Intercalares2PBloqueadas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Intercalares2PBloqueadas, value)
			End Set
		End Property

		''' <summary>
		''' HasValue pair for Intercalares2PBloqueadas. Reading it never writes to the column.
		''' </summary>
		<XmlIgnore()> _
		Public Property Intercalares2PBloqueadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Intercalares2PBloqueadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Intercalares2PBloqueadas)
				If Not value Then
					SetColumnValue(Columns.Intercalares2PBloqueadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Intercalares2PBloqueadas, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean at index 25, the last of the Bloqueadas columns. NULL reads as False.
		''' </summary>
		<XmlAttribute("Intercalares3PBloqueadas")> _
		Public Property Intercalares3PBloqueadas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Intercalares3PBloqueadas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Intercalares3PBloqueadas, value)
			End Set
		End Property

		''' <summary>
		''' HasValue pair for Intercalares3PBloqueadas. False writes Nothing even if True was
		''' stored.
		''' </summary>
		<XmlIgnore()> _
		Public Property Intercalares3PBloqueadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Intercalares3PBloqueadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Intercalares3PBloqueadas)
				If Not value Then
					SetColumnValue(Columns.Intercalares3PBloqueadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Intercalares3PBloqueadas, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Pass-through String at index 26. No fallback text is supplied for a missing observation.
		''' </summary>
		<XmlAttribute("Observacao1Periodo")> _
		Public Property Observacao1Periodo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacao1Periodo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacao1Periodo, value)
			End Set
		End Property

		''' <summary>
		''' Second observation column, at index 27, returned exactly as stored.
		''' </summary>
		<XmlAttribute("Observacao2Periodo")> _
		Public Property Observacao2Periodo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacao2Periodo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacao2Periodo, value)
			End Set
		End Property

		''' <summary>
		''' Third observation column, at index 28, read and written unchanged.
		''' </summary>
		<XmlAttribute("Observacao3Periodo")> _
		Public Property Observacao3Periodo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacao3Periodo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacao3Periodo, value)
			End Set
		End Property

		''' <summary>
		''' Nullable integer at index 29. NULL reads as 0, and the HasValue pair below separates
		''' that from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_TempoLectivoTurmaDTTempoAtende")> _
		Public Property Fk_TempoLectivoTurmaDTTempoAtende() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivoTurmaDTTempoAtende)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TempoLectivoTurmaDTTempoAtende, value)
			End Set
		End Property

		''' <summary>
		''' HasValue pair for Fk_TempoLectivoTurmaDTTempoAtende. True writes 0 only over NULL, and
		''' False clears any stored key.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TempoLectivoTurmaDTTempoAtendeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivoTurmaDTTempoAtende) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivoTurmaDTTempoAtende)
				If Not value Then
					SetColumnValue(Columns.Fk_TempoLectivoTurmaDTTempoAtende, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TempoLectivoTurmaDTTempoAtende, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Last property, at index 30. NULL reads as 0, like every other nullable FK_ integer here.
		''' </summary>
		<XmlAttribute("Fk_ProfessorSecretario")> _
		Public Property Fk_ProfessorSecretario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSecretario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorSecretario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorSecretarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSecretario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same three cases: on NULL, True stores 0; on a stored key, True keeps it; False
				' writes Nothing.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSecretario)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorSecretario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorSecretario, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor returns Schema.Columns(i) by position, not by name. So i must equal
		''' the column's place in the GetTableSchema Add sequence; Pk_TurmaColumn at 0 is the first
		''' Add.
		''' </summary>
		Public Shared ReadOnly Property Pk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 matches AnoLectivo, the second Add. Moving that Add would make this accessor
		''' return a different column without any error.
		''' </summary>
		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Going through Schema means even the first call builds the schema on demand, so these
		''' accessors can be used from static code such as query building.
		''' </summary>
		Public Shared ReadOnly Property DTDiaSemanaAtendeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is DadosExtra, the first String column in the Add sequence.
		''' </summary>
		Public Shared ReadOnly Property DadosExtraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 is FK_Ano, the first of the five consecutive FK_ integer columns.
		''' </summary>
		Public Shared ReadOnly Property Fk_AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 is FK_Escola, because six columns were added before it, from PK_Turma through
		''' FK_Ano.
		''' </summary>
		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_GestorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorDirectorTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorSubDirectorTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10 is HoraInicioDTAtende, and index 11 directly below is its HoraTermoDTAtende
		''' partner.
		''' </summary>
		Public Shared ReadOnly Property HoraInicioDTAtendeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoDTAtendeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Index 12 is the only Boolean column outside the Bloqueadas groups.
		''' </summary>
		Public Shared ReadOnly Property MigrouTurmaParaNovoAnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13 is ModifiedOn, the only DateTime column in this table.
		''' </summary>
		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Previstas1PColumn through Previstas3PBloqueadasColumn cover 14 to 19, using the same
		''' 13+n and 16+n layout applied when the columns were added.
		''' </summary>
		Public Shared ReadOnly Property Previstas1PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property Previstas2PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property Previstas3PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		''' <summary>
		''' Previstas1PBloqueadasColumn reads 16+1 = 17, the first Boolean after the three numeric
		''' Previstas columns.
		''' </summary>
		Public Shared ReadOnly Property Previstas1PBloqueadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property Previstas2PBloqueadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property Previstas3PBloqueadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		''' <summary>
		''' Intercalares accessors cover 20 to 25, with numeric periods at 19+n and Bloqueadas at
		''' 22+n; for example, Intercalares2PBloqueadasColumn reads 22+2 = 24.
		''' </summary>
		Public Shared ReadOnly Property Intercalares1PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property Intercalares2PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property Intercalares3PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		''' <summary>
		''' Intercalares1PBloqueadasColumn reads 22+1 = 23, right after Intercalares3P at 22.
		''' </summary>
		Public Shared ReadOnly Property Intercalares1PBloqueadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property Intercalares2PBloqueadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property Intercalares3PBloqueadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		''' <summary>
		''' Observacao accessors read 26 to 28, one per period at 25+n.
		''' </summary>
		Public Shared ReadOnly Property Observacao1PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		Public Shared ReadOnly Property Observacao2PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		Public Shared ReadOnly Property Observacao3PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		''' <summary>
		''' Index 29 follows Observacao3Periodo at 28, not the other FK_ columns at 5 to 9.
		''' </summary>
		Public Shared ReadOnly Property Fk_TempoLectivoTurmaDTTempoAtendeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		''' <summary>
		''' Highest index, 30, which is the column count of 31 minus one. A new column added after
		''' FK_ProfessorSecretario would take index 31.
		''' </summary>
		Public Shared ReadOnly Property Fk_ProfessorSecretarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The Shared string fields are the keys every property passes to GetColumnValue and
		''' SetColumnValue, and they must equal the ColumnName values in GetTableSchema. Note the
		''' database spelling: Columns.Fk_Ano, for example, holds FK_Ano with an upper-case FK_.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Turma As String = "PK_Turma"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared DTDiaSemanaAtende As String = "DTDiaSemanaAtende"
			Public Shared DadosExtra As String = "DadosExtra"
			Public Shared Designacao As String = "Designacao"
			Public Shared Fk_Ano As String = "FK_Ano"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_Gestor As String = "FK_Gestor"
			Public Shared Fk_ProfessorDirectorTurma As String = "FK_ProfessorDirectorTurma"
			Public Shared Fk_ProfessorSubDirectorTurma As String = "FK_ProfessorSubDirectorTurma"
			Public Shared HoraInicioDTAtende As String = "HoraInicioDTAtende"
			Public Shared HoraTermoDTAtende As String = "HoraTermoDTAtende"
			Public Shared MigrouTurmaParaNovoAno As String = "MigrouTurmaParaNovoAno"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared Previstas1P As String = "Previstas1P"
			Public Shared Previstas2P As String = "Previstas2P"
			Public Shared Previstas3P As String = "Previstas3P"
			Public Shared Previstas1PBloqueadas As String = "Previstas1PBloqueadas"
			Public Shared Previstas2PBloqueadas As String = "Previstas2PBloqueadas"
			Public Shared Previstas3PBloqueadas As String = "Previstas3PBloqueadas"
			Public Shared Intercalares1P As String = "Intercalares1P"
			Public Shared Intercalares2P As String = "Intercalares2P"
			Public Shared Intercalares3P As String = "Intercalares3P"
			Public Shared Intercalares1PBloqueadas As String = "Intercalares1PBloqueadas"
			Public Shared Intercalares2PBloqueadas As String = "Intercalares2PBloqueadas"
			Public Shared Intercalares3PBloqueadas As String = "Intercalares3PBloqueadas"
			Public Shared Observacao1Periodo As String = "Observacao1Periodo"
			Public Shared Observacao2Periodo As String = "Observacao2Periodo"
			Public Shared Observacao3Periodo As String = "Observacao3Periodo"
			Public Shared Fk_TempoLectivoTurmaDTTempoAtende As String = "FK_TempoLectivoTurmaDTTempoAtende"
			Public Shared Fk_ProfessorSecretario As String = "FK_ProfessorSecretario"
		End Structure
#End Region
	End Class
End Namespace
