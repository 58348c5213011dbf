Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the A_FichaApoio table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FichaApoio
		Inherits ActiveRecord(Of FichaApoio)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved A_FichaApoio row. The schema is built first because SetDefaults walks
		''' its columns, and MarkNew makes the next save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Alternative construction: True applies ForceDefaults; False leaves defaults unapplied.
		''' Either way the object is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads by PK_FichaApoio. Without MarkNew, a later save writes back to the loaded row
		''' instead of inserting a new one.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the first row matching one column, e.g. Columns.Fk_Aluno with 305. Names come from
		''' Columns because they use the database casing such as "FK_Aluno".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, so it can run from both constructors and the Schema getter. The real work and
		''' the once-only guard are in GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' BaseSchema Is Nothing means the schema was never built. The first read builds
				' it, and every later read returns the same cached table.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Runs only while IsSchemaInitialized is False. It declares 21 columns whose Add order
			' defines the Columns(0) to Columns(20) indexes used further down, so new columns
			' belong at the end to keep existing indexes stable.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("A_FichaApoio", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key: AutoIncrement lets the database assign it on insert, so callers do
				' not set it for new rows.
				Dim colvarPk_FichaApoio As New TableSchema.TableColumn(schema)
				colvarPk_FichaApoio.ColumnName = "PK_FichaApoio"
				colvarPk_FichaApoio.DataType = DbType.Int32
				colvarPk_FichaApoio.MaxLength = 0
				colvarPk_FichaApoio.AutoIncrement = True
				colvarPk_FichaApoio.IsNullable = False
				colvarPk_FichaApoio.IsPrimaryKey = True
				colvarPk_FichaApoio.IsForeignKey = False
				colvarPk_FichaApoio.IsReadOnly = False
				schema.Columns.Add(colvarPk_FichaApoio)

				' First of six nullable DateTime columns. Each maps null to 1 January 1900 in its
				' property getter.
				Dim colvarAceiteEm As New TableSchema.TableColumn(schema)
				colvarAceiteEm.ColumnName = "AceiteEm"
				colvarAceiteEm.DataType = DbType.DateTime
				colvarAceiteEm.MaxLength = 0
				colvarAceiteEm.AutoIncrement = False
				colvarAceiteEm.IsNullable = True
				colvarAceiteEm.IsPrimaryKey = False
				colvarAceiteEm.IsForeignKey = False
				colvarAceiteEm.IsReadOnly = False
				schema.Columns.Add(colvarAceiteEm)

				' Nullable integer column. Its property reports null as 0, with AnoLectivoHasValue
				' to distinguish the two.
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

				' Nullable Boolean. The getter turns null into False, so an unset approval and an
				' explicit False look the same without AprovadoExecutivoHasValue.
				Dim colvarAprovadoExecutivo As New TableSchema.TableColumn(schema)
				colvarAprovadoExecutivo.ColumnName = "AprovadoExecutivo"
				colvarAprovadoExecutivo.DataType = DbType.Boolean
				colvarAprovadoExecutivo.MaxLength = 0
				colvarAprovadoExecutivo.AutoIncrement = False
				colvarAprovadoExecutivo.IsNullable = True
				colvarAprovadoExecutivo.IsPrimaryKey = False
				colvarAprovadoExecutivo.IsForeignKey = False
				colvarAprovadoExecutivo.IsReadOnly = False
				schema.Columns.Add(colvarAprovadoExecutivo)

				Dim colvarAvaliadoEm As New TableSchema.TableColumn(schema)
				colvarAvaliadoEm.ColumnName = "AvaliadoEm"
				colvarAvaliadoEm.DataType = DbType.DateTime
				colvarAvaliadoEm.MaxLength = 0
				colvarAvaliadoEm.AutoIncrement = False
				colvarAvaliadoEm.IsNullable = True
				colvarAvaliadoEm.IsPrimaryKey = False
				colvarAvaliadoEm.IsForeignKey = False
				colvarAvaliadoEm.IsReadOnly = False
				schema.Columns.Add(colvarAvaliadoEm)

				' Plain string column with no placeholder logic in its property.
				Dim colvarEstadoFicha As New TableSchema.TableColumn(schema)
				colvarEstadoFicha.ColumnName = "EstadoFicha"
				colvarEstadoFicha.DataType = DbType.String
				colvarEstadoFicha.MaxLength = 0
				colvarEstadoFicha.AutoIncrement = False
				colvarEstadoFicha.IsNullable = True
				colvarEstadoFicha.IsPrimaryKey = False
				colvarEstadoFicha.IsForeignKey = False
				colvarEstadoFicha.IsReadOnly = False
				schema.Columns.Add(colvarEstadoFicha)

				' Integer reference columns from here to FK_TipoApoio are nullable, and their
				' properties map null to 0.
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

				Dim colvarFk_ProfessorApoio As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorApoio.ColumnName = "FK_ProfessorApoio"
				colvarFk_ProfessorApoio.DataType = DbType.Int32
				colvarFk_ProfessorApoio.MaxLength = 0
				colvarFk_ProfessorApoio.AutoIncrement = False
				colvarFk_ProfessorApoio.IsNullable = True
				colvarFk_ProfessorApoio.IsPrimaryKey = False
				colvarFk_ProfessorApoio.IsForeignKey = False
				colvarFk_ProfessorApoio.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorApoio)

				Dim colvarFk_TipoApoio As New TableSchema.TableColumn(schema)
				colvarFk_TipoApoio.ColumnName = "FK_TipoApoio"
				colvarFk_TipoApoio.DataType = DbType.Int32
				colvarFk_TipoApoio.MaxLength = 0
				colvarFk_TipoApoio.AutoIncrement = False
				colvarFk_TipoApoio.IsNullable = True
				colvarFk_TipoApoio.IsPrimaryKey = False
				colvarFk_TipoApoio.IsForeignKey = False
				colvarFk_TipoApoio.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoApoio)

				Dim colvarGrupo As New TableSchema.TableColumn(schema)
				colvarGrupo.ColumnName = "Grupo"
				colvarGrupo.DataType = DbType.String
				colvarGrupo.MaxLength = 0
				colvarGrupo.AutoIncrement = False
				colvarGrupo.IsNullable = True
				colvarGrupo.IsPrimaryKey = False
				colvarGrupo.IsForeignKey = False
				colvarGrupo.IsReadOnly = False
				schema.Columns.Add(colvarGrupo)

				Dim colvarIniciadoEm As New TableSchema.TableColumn(schema)
				colvarIniciadoEm.ColumnName = "IniciadoEm"
				colvarIniciadoEm.DataType = DbType.DateTime
				colvarIniciadoEm.MaxLength = 0
				colvarIniciadoEm.AutoIncrement = False
				colvarIniciadoEm.IsNullable = True
				colvarIniciadoEm.IsPrimaryKey = False
				colvarIniciadoEm.IsForeignKey = False
				colvarIniciadoEm.IsReadOnly = False
				schema.Columns.Add(colvarIniciadoEm)

				Dim colvarPropostoEm As New TableSchema.TableColumn(schema)
				colvarPropostoEm.ColumnName = "PropostoEm"
				colvarPropostoEm.DataType = DbType.DateTime
				colvarPropostoEm.MaxLength = 0
				colvarPropostoEm.AutoIncrement = False
				colvarPropostoEm.IsNullable = True
				colvarPropostoEm.IsPrimaryKey = False
				colvarPropostoEm.IsForeignKey = False
				colvarPropostoEm.IsReadOnly = False
				schema.Columns.Add(colvarPropostoEm)

				Dim colvarTerminadoEm As New TableSchema.TableColumn(schema)
				colvarTerminadoEm.ColumnName = "TerminadoEm"
				colvarTerminadoEm.DataType = DbType.DateTime
				colvarTerminadoEm.MaxLength = 0
				colvarTerminadoEm.AutoIncrement = False
				colvarTerminadoEm.IsNullable = True
				colvarTerminadoEm.IsPrimaryKey = False
				colvarTerminadoEm.IsForeignKey = False
				colvarTerminadoEm.IsReadOnly = False
				schema.Columns.Add(colvarTerminadoEm)

				' The three string columns from here are passed through unchanged by their
				' properties. The names are spelled as they are in the table and in Columns.
				Dim colvarJustifcacaoProfessor As New TableSchema.TableColumn(schema)
				colvarJustifcacaoProfessor.ColumnName = "JustifcacaoProfessor"
				colvarJustifcacaoProfessor.DataType = DbType.String
				colvarJustifcacaoProfessor.MaxLength = 0
				colvarJustifcacaoProfessor.AutoIncrement = False
				colvarJustifcacaoProfessor.IsNullable = True
				colvarJustifcacaoProfessor.IsPrimaryKey = False
				colvarJustifcacaoProfessor.IsForeignKey = False
				colvarJustifcacaoProfessor.IsReadOnly = False
				schema.Columns.Add(colvarJustifcacaoProfessor)

				Dim colvarJustifcacaoDirectorTurma As New TableSchema.TableColumn(schema)
				colvarJustifcacaoDirectorTurma.ColumnName = "JustifcacaoDirectorTurma"
				colvarJustifcacaoDirectorTurma.DataType = DbType.String
				colvarJustifcacaoDirectorTurma.MaxLength = 0
				colvarJustifcacaoDirectorTurma.AutoIncrement = False
				colvarJustifcacaoDirectorTurma.IsNullable = True
				colvarJustifcacaoDirectorTurma.IsPrimaryKey = False
				colvarJustifcacaoDirectorTurma.IsForeignKey = False
				colvarJustifcacaoDirectorTurma.IsReadOnly = False
				schema.Columns.Add(colvarJustifcacaoDirectorTurma)

				Dim colvarJustifcacaoExecutivo As New TableSchema.TableColumn(schema)
				colvarJustifcacaoExecutivo.ColumnName = "JustifcacaoExecutivo"
				colvarJustifcacaoExecutivo.DataType = DbType.String
				colvarJustifcacaoExecutivo.MaxLength = 0
				colvarJustifcacaoExecutivo.AutoIncrement = False
				colvarJustifcacaoExecutivo.IsNullable = True
				colvarJustifcacaoExecutivo.IsPrimaryKey = False
				colvarJustifcacaoExecutivo.IsForeignKey = False
				colvarJustifcacaoExecutivo.IsReadOnly = False
				schema.Columns.Add(colvarJustifcacaoExecutivo)

				' Audit columns: two strings and two nullable DateTimes. This class only stores
				' what callers set; nothing here fills them automatically.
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

				' Caching in BaseSchema is what lets the Schema getter skip rebuilding on later
				' calls.
				BaseSchema = schema
				' Registration uses the same provider name and table name as the constructor call
				' above, so the provider knows this table's layout.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("A_FichaApoio", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' A new Query per call, built on Schema, so the schema is created on demand even if no
			' FichaApoio object exists yet.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_FichaApoio")> _
		Public Property Pk_FichaApoio() As Integer
			Get
				' Not nullable in the schema, so the value is read directly as Integer. A new
				' unsaved record reads 0 here until the database has assigned the key.
				Return GetColumnValue(Of Integer)(Columns.Pk_FichaApoio)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FichaApoio, value)
			End Set
		End Property

		<XmlAttribute("AceiteEm")> _
		Public Property AceiteEm() As DateTime
			Get
				' When AceiteEm is null the getter returns a DateTime for 1 January 1900 instead.
				' A caller comparing against that date cannot tell it from a stored 1900-01-01;
				' use AceiteEmHasValue instead.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.AceiteEm)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Takes a non-nullable DateTime, so this setter cannot store null. Clearing the
				' column goes through AceiteEmHasValue = False.
				SetColumnValue(Columns.AceiteEm, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AceiteEmHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.AceiteEm) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first so that setting True changes only a null column
				' (to 1900-01-01) and leaves a real date untouched.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.AceiteEm)
				If Not value Then
					SetColumnValue(Columns.AceiteEm, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AceiteEm, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' Null becomes 0, e.g. a record whose AnoLectivo was never set reports 0 here
				' while AnoLectivoHasValue reports False.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Assigning 0 stores a real 0, so AnoLectivoHasValue becomes True even though the
				' getter's output looks the same as for null.
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Trace: column null, set True, the column becomes 0. Column 2023, set True,
				' nothing changes. Any value, set False, the column becomes null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("AprovadoExecutivo")> _
		Public Property AprovadoExecutivo() As Boolean
			Get
				' Null reads as False. Because XmlAttribute serializes this getter, a null column
				' is written as False and comes back as a stored False after deserialization.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AprovadoExecutivo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AprovadoExecutivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AprovadoExecutivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AprovadoExecutivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column stores False, not True. It only makes the column
				' non-null and does not approve anything.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AprovadoExecutivo)
				If Not value Then
					SetColumnValue(Columns.AprovadoExecutivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AprovadoExecutivo, False)
				End If
			End Set
		End Property

		<XmlAttribute("AvaliadoEm")> _
		Public Property AvaliadoEm() As DateTime
			Get
				' Same 1900-01-01 substitution as AceiteEm; a real date passes through unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.AvaliadoEm)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.AvaliadoEm, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AvaliadoEmHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.AvaliadoEm) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears AvaliadoEm; True fills 1900-01-01 only when the column is currently
				' null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.AvaliadoEm)
				If Not value Then
					SetColumnValue(Columns.AvaliadoEm, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AvaliadoEm, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("EstadoFicha")> _
		Public Property EstadoFicha() As String
			Get
				' No null handling: the string from GetColumnValue is returned as is.
				Return GetColumnValue(Of String)(Columns.EstadoFicha)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EstadoFicha, value)
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' Null maps to 0. Code that treats 0 as "no student" relies on this mapping, and
				' Fk_AlunoHasValue gives the exact state.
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
				' Setting True on a null Fk_Aluno stores 0. It does not pick or keep any student
				' reference beyond what was already there.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' Null Fk_Disciplina is reported as 0, the same convention as the other integer
				' references in this class.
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

		<XmlIgnore()> _
		Public Property Fk_DisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Reads the current value before acting, so True cannot overwrite an existing
				' discipline reference.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorApoio")> _
		Public Property Fk_ProfessorApoio() As Integer
			Get
				' Null maps to 0. The XML output of this property therefore always carries a
				' number, and null does not survive a round trip.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorApoio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorApoio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorApoioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorApoio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes Nothing to the column; True on an already-set column, e.g. 8,
				' leaves 8 in place.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorApoio)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorApoio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorApoio, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoApoio")> _
		Public Property Fk_TipoApoio() As Integer
			Get
				' Returns 0 for a null Fk_TipoApoio, otherwise the stored integer.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoApoio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoApoio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoApoioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoApoio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same three-way behaviour: clear to null, fill null with 0, or leave an existing
				' value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoApoio)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoApoio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoApoio, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Grupo")> _
		Public Property Grupo() As String
			Get
				' Pass-through string accessor for Grupo; null handling is left to GetColumnValue.
				Return GetColumnValue(Of String)(Columns.Grupo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Grupo, value)
			End Set
		End Property

		<XmlAttribute("IniciadoEm")> _
		Public Property IniciadoEm() As DateTime
			Get
				' 1 January 1900 stands in for a null IniciadoEm; IniciadoEmHasValue separates it
				' from a stored date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.IniciadoEm)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.IniciadoEm, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IniciadoEmHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.IniciadoEm) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' A True assignment on a null IniciadoEm stores 1900-01-01, which then reads back
				' exactly like the null placeholder.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.IniciadoEm)
				If Not value Then
					SetColumnValue(Columns.IniciadoEm, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IniciadoEm, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("PropostoEm")> _
		Public Property PropostoEm() As DateTime
			Get
				' Null PropostoEm reads as 1 January 1900.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.PropostoEm)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.PropostoEm, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PropostoEmHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.PropostoEm) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clears PropostoEm on False; on True sets 1900-01-01 only if the column held
				' null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.PropostoEm)
				If Not value Then
					SetColumnValue(Columns.PropostoEm, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PropostoEm, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("TerminadoEm")> _
		Public Property TerminadoEm() As DateTime
			Get
				' Null TerminadoEm reads as 1 January 1900, so date comparisons on this getter
				' treat an unfinished record as dated 1900.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.TerminadoEm)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.TerminadoEm, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TerminadoEmHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.TerminadoEm) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' TerminadoEmHasValue = True on a null column stores 1900-01-01. A real date
				' stored afterwards replaces it through the TerminadoEm setter.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.TerminadoEm)
				If Not value Then
					SetColumnValue(Columns.TerminadoEm, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TerminadoEm, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("JustifcacaoProfessor")> _
		Public Property JustifcacaoProfessor() As String
			Get
				' Each of the three justification properties reads and writes its string column
				' directly.
				Return GetColumnValue(Of String)(Columns.JustifcacaoProfessor)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.JustifcacaoProfessor, value)
			End Set
		End Property

		<XmlAttribute("JustifcacaoDirectorTurma")> _
		Public Property JustifcacaoDirectorTurma() As String
			Get
				Return GetColumnValue(Of String)(Columns.JustifcacaoDirectorTurma)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.JustifcacaoDirectorTurma, value)
			End Set
		End Property

		<XmlAttribute("JustifcacaoExecutivo")> _
		Public Property JustifcacaoExecutivo() As String
			Get
				Return GetColumnValue(Of String)(Columns.JustifcacaoExecutivo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.JustifcacaoExecutivo, value)
			End Set
		End Property

		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				' CreatedBy is stored only when a caller sets it; no code in this class assigns
				' it.
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				' A record without a CreatedOn value reads 1 January 1900 here.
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

		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clearing with False removes the creation date; True only supplies 1900-01-01
				' when none was stored.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				' Plain string pass-through for ModifiedBy.
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' Null ModifiedOn maps to 1 January 1900, like the other dates in this class.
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

		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False nulls ModifiedOn; True leaves an existing date and fills a null one with
				' 1900-01-01.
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
		Public Shared ReadOnly Property Pk_FichaApoioColumn() As TableSchema.TableColumn
			Get
				' Position 0 is PK_FichaApoio because it is added first in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AceiteEmColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AprovadoExecutivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property AvaliadoEmColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property EstadoFichaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				' Index 6 holds only while FK_Aluno stays the seventh Columns.Add call.
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorApoioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoApoioColumn() As TableSchema.TableColumn
			Get
				' Index 9 matches FK_TipoApoio, the last of the four integer reference columns
				' added.
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property GrupoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property IniciadoEmColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property PropostoEmColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property TerminadoEmColumn() As TableSchema.TableColumn
			Get
				' Index 13 is TerminadoEm, the last of the workflow dates added before the
				' justification strings.
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property JustifcacaoProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property JustifcacaoDirectorTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property JustifcacaoExecutivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				' Index 20 is the last of the 21 columns. A column appended later would get 21,
				' and inserting one earlier would shift this one.
				Return Schema.Columns(20)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Required instance member: a Visual Basic structure must have one, and the names
			''' below are Shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These strings hold the database spelling (e.g. "PK_FichaApoio" versus the property
			''' Pk_FichaApoio). They are what the properties and LoadByParam pass as column names.
			''' </summary>
			Public Shared Pk_FichaApoio As String = "PK_FichaApoio"
			Public Shared AceiteEm As String = "AceiteEm"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared AprovadoExecutivo As String = "AprovadoExecutivo"
			Public Shared AvaliadoEm As String = "AvaliadoEm"
			Public Shared EstadoFicha As String = "EstadoFicha"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_ProfessorApoio As String = "FK_ProfessorApoio"
			Public Shared Fk_TipoApoio As String = "FK_TipoApoio"
			Public Shared Grupo As String = "Grupo"
			Public Shared IniciadoEm As String = "IniciadoEm"
			Public Shared PropostoEm As String = "PropostoEm"
			Public Shared TerminadoEm As String = "TerminadoEm"
			Public Shared JustifcacaoProfessor As String = "JustifcacaoProfessor"
			Public Shared JustifcacaoDirectorTurma As String = "JustifcacaoDirectorTurma"
			Public Shared JustifcacaoExecutivo As String = "JustifcacaoExecutivo"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
		End Structure
#End Region
	End Class
End Namespace
