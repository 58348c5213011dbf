Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the SE_Sinistro table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Sinistro
		Inherits ActiveRecord(Of Sinistro)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved record. The shared schema is ensured first so the column lookups
		''' made by SetDefaults can resolve. Defaults are then applied, and MarkNew is called last.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. When
		''' useDatabaseDefaults is True it calls ForceDefaults instead; when False no defaults of
		''' either kind are applied before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Private wrapper through which the constructors that apply defaults call SetDefaults; the
		''' Boolean constructor is the only one that skips it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key value. SetDefaults runs before LoadByKey, and
		''' MarkNew is not called here, unlike the two constructors above.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching a column to a value. columnName should be one of the strings in the
		''' Columns structure, such as Columns.Fk_Aluno, whose value is "FK_Aluno", because those
		''' are the names registered in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. It only delegates to GetTableSchema, which does the
		''' work once per type.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Shared accessor used by CreateQuery and by every typed column property. If BaseSchema is
		''' still Nothing it runs the schema build first, so callers can use it before any instance
		''' has been constructed.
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
		''' Builds the description of SE_Sinistro on the SubSonicProviderSase provider and registers
		''' it. The IsSchemaInitialized guard turns later calls into no-ops. The order in which
		''' columns are added fixes their positions, which the typed column properties read by index
		''' (0 is PK_Sinistro through 14 is Turma), so inserting or reordering a column here shifts
		''' all of them.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("SE_Sinistro", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The primary key is auto-incremented and is the only column marked non-nullable,
				' which is why the Pk_Sinistro property reads a plain Integer rather than
				' Nullable(Of Integer).
				Dim colvarPk_Sinistro As New TableSchema.TableColumn(schema)
				colvarPk_Sinistro.ColumnName = "PK_Sinistro"
				colvarPk_Sinistro.DataType = DbType.Int32
				colvarPk_Sinistro.MaxLength = 0
				colvarPk_Sinistro.AutoIncrement = True
				colvarPk_Sinistro.IsNullable = False
				colvarPk_Sinistro.IsPrimaryKey = True
				colvarPk_Sinistro.IsForeignKey = False
				colvarPk_Sinistro.IsReadOnly = False
				schema.Columns.Add(colvarPk_Sinistro)

				' Each property's .NET type follows the DbType set here: Ano is String, while
				' AnoLectivo below is Int32.
				Dim colvarAno As New TableSchema.TableColumn(schema)
				colvarAno.ColumnName = "Ano"
				colvarAno.DataType = DbType.String
				colvarAno.MaxLength = 0
				colvarAno.AutoIncrement = False
				colvarAno.IsNullable = True
				colvarAno.IsPrimaryKey = False
				colvarAno.IsForeignKey = False
				colvarAno.IsReadOnly = False
				schema.Columns.Add(colvarAno)

				' Nullable Int32, so the AnoLectivo property reads it through Nullable(Of Integer)
				' and reports null as 0.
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

				' The DbType.Boolean columns (this one and the three Matricula columns) are read
				' as Nullable(Of Boolean) and report null as False.
				Dim colvarAtropelamento As New TableSchema.TableColumn(schema)
				colvarAtropelamento.ColumnName = "Atropelamento"
				colvarAtropelamento.DataType = DbType.Boolean
				colvarAtropelamento.MaxLength = 0
				colvarAtropelamento.AutoIncrement = False
				colvarAtropelamento.IsNullable = True
				colvarAtropelamento.IsPrimaryKey = False
				colvarAtropelamento.IsForeignKey = False
				colvarAtropelamento.IsReadOnly = False
				schema.Columns.Add(colvarAtropelamento)

				' Nullable DateTime. The DataHora property reports null as the DateTime(1900, 1,
				' 1) sentinel.
				Dim colvarDataHora As New TableSchema.TableColumn(schema)
				colvarDataHora.ColumnName = "DataHora"
				colvarDataHora.DataType = DbType.DateTime
				colvarDataHora.MaxLength = 0
				colvarDataHora.AutoIncrement = False
				colvarDataHora.IsNullable = True
				colvarDataHora.IsPrimaryKey = False
				colvarDataHora.IsForeignKey = False
				colvarDataHora.IsReadOnly = False
				schema.Columns.Add(colvarDataHora)

				Dim colvarDescricaoSinistro As New TableSchema.TableColumn(schema)
				colvarDescricaoSinistro.ColumnName = "DescricaoSinistro"
				colvarDescricaoSinistro.DataType = DbType.String
				colvarDescricaoSinistro.MaxLength = 0
				colvarDescricaoSinistro.AutoIncrement = False
				colvarDescricaoSinistro.IsNullable = True
				colvarDescricaoSinistro.IsPrimaryKey = False
				colvarDescricaoSinistro.IsForeignKey = False
				colvarDescricaoSinistro.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoSinistro)

				' First of the four foreign-key columns. ForeignKeyTableName names the referenced
				' table, and the column name uses the upper-case "FK_" prefix that
				' Columns.Fk_Aluno must match exactly.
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

				' Foreign key to S_Escola, nullable, so the Fk_Escola property reports null as 0.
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

				' Foreign key to S_TipoEncaminhamento, handled the same way as the other foreign
				' keys.
				Dim colvarFk_TipoEncaminhamento As New TableSchema.TableColumn(schema)
				colvarFk_TipoEncaminhamento.ColumnName = "FK_TipoEncaminhamento"
				colvarFk_TipoEncaminhamento.DataType = DbType.Int32
				colvarFk_TipoEncaminhamento.MaxLength = 0
				colvarFk_TipoEncaminhamento.AutoIncrement = False
				colvarFk_TipoEncaminhamento.IsNullable = True
				colvarFk_TipoEncaminhamento.IsPrimaryKey = False
				colvarFk_TipoEncaminhamento.IsForeignKey = True
				colvarFk_TipoEncaminhamento.IsReadOnly = False
				colvarFk_TipoEncaminhamento.ForeignKeyTableName = "S_TipoEncaminhamento"
				schema.Columns.Add(colvarFk_TipoEncaminhamento)

				' FK_Turma is an Int32 key to S_Turma, while the separate Turma column added last
				' is a String; the two are kept independently.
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

				Dim colvarNumero As New TableSchema.TableColumn(schema)
				colvarNumero.ColumnName = "Numero"
				colvarNumero.DataType = DbType.Int32
				colvarNumero.MaxLength = 0
				colvarNumero.AutoIncrement = False
				colvarNumero.IsNullable = True
				colvarNumero.IsPrimaryKey = False
				colvarNumero.IsForeignKey = False
				colvarNumero.IsReadOnly = False
				schema.Columns.Add(colvarNumero)

				Dim colvarTurma As New TableSchema.TableColumn(schema)
				colvarTurma.ColumnName = "Turma"
				colvarTurma.DataType = DbType.String
				colvarTurma.MaxLength = 0
				colvarTurma.AutoIncrement = False
				colvarTurma.IsNullable = True
				colvarTurma.IsPrimaryKey = False
				colvarTurma.IsForeignKey = False
				colvarTurma.IsReadOnly = False
				schema.Columns.Add(colvarTurma)

				' BaseSchema is assigned before provider registration, so the Schema property
				' returns this object once the block completes. The same object is then added to
				' the provider under "SE_Sinistro".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("SE_Sinistro", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table. Going through the Schema property means the schema
		''' is built even if no Sinistro instance exists yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XmlAttribute name uses "Pk_" casing while the database column is "PK_Sinistro"; the
		''' serialized name and the column key are independent. The getter applies no null handling
		''' and relies on the column being non-nullable.
		''' </summary>
		<XmlAttribute("Pk_Sinistro")> _
		Public Property Pk_Sinistro() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Sinistro)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Sinistro, value)
			End Set
		End Property

		''' <summary>
		''' String columns have no HasValue companion. The getter returns whatever GetColumnValue(Of
		''' String) yields, with no substitute for null.
		''' </summary>
		<XmlAttribute("Ano")> _
		Public Property Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ano, value)
			End Set
		End Property

		''' <summary>
		''' The getter collapses null to 0, so a stored 0 and a missing value look the same here;
		''' AnoLectivoHasValue tells them apart. The setter always stores a value, so assigning 0
		''' makes AnoLectivoHasValue True.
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
		''' XmlIgnore keeps this helper flag out of serialized output. Setting it to False clears
		''' the column to null. Setting it to True fills in 0 only when the column is null and
		''' leaves an existing value alone. For example, a stored 7 stays 7, while a null becomes 0,
		''' after which AnoLectivo reads 0 and this flag reads True.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read before branching so that True can tell an existing
				' value apart from null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same pattern as AnoLectivo, with False standing in for null.
		''' </summary>
		<XmlAttribute("Atropelamento")> _
		Public Property Atropelamento() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Atropelamento)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Atropelamento, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores False. Atropelamento therefore reads False both
		''' before and after, and only this flag changes.
		''' </summary>
		<XmlIgnore()> _
		Public Property AtropelamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Atropelamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Atropelamento)
				If Not value Then
					SetColumnValue(Columns.Atropelamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Atropelamento, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as the DateTime(1900, 1, 1) sentinel. A stored value equal to the sentinel
		''' cannot be told apart from null without DataHoraHasValue.
		''' </summary>
		<XmlAttribute("DataHora")> _
		Public Property DataHora() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataHora)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataHora, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores the same sentinel the getter already returns.
		''' DataHora's visible value stays the same; only this flag changes.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataHoraHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataHora) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataHora)
				If Not value Then
					SetColumnValue(Columns.DataHora, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataHora, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Plain string pass-through with no default or null substitute.
		''' </summary>
		<XmlAttribute("DescricaoSinistro")> _
		Public Property DescricaoSinistro() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoSinistro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoSinistro, value)
			End Set
		End Property

		''' <summary>
		''' Reports 0 when the foreign key is null, so check Fk_AlunoHasValue before treating 0 as a
		''' real key.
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
		''' Setting this to False is the only way these properties store null in the key, because
		''' the Fk_Aluno setter accepts only an Integer.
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
		''' Same null-to-0 mapping as Fk_Aluno; the schema gives S_Escola as the referenced table.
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

		''' <summary>
		''' False clears the key to null; True stores 0 only if the key is currently null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 mapping; the schema gives S_TipoEncaminhamento as the referenced table.
		''' </summary>
		<XmlAttribute("Fk_TipoEncaminhamento")> _
		Public Property Fk_TipoEncaminhamento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoEncaminhamento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoEncaminhamento, value)
			End Set
		End Property

		''' <summary>
		''' False clears the key to null; True stores 0 only if the key is currently null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TipoEncaminhamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoEncaminhamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoEncaminhamento)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoEncaminhamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoEncaminhamento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads the Int32 FK_Turma column, not the String Turma column, and reports null as 0.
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
		''' False clears FK_Turma to null; True stores 0 only if it is currently null.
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
		''' Nullable Boolean reported as False when null; MatriculaInovarAlunosHasValue
		''' distinguishes the two.
		''' </summary>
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

		''' <summary>
		''' True on a null column stores False, leaving the getter's result unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property MatriculaInovarAlunosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaInovarAlunos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaInovarAlunos)
				If Not value Then
					SetColumnValue(Columns.MatriculaInovarAlunos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MatriculaInovarAlunos, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-False pattern as the other Matricula flags.
		''' </summary>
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

		''' <summary>
		''' False clears to null; True stores False only if currently null.
		''' </summary>
		<XmlIgnore()> _
		Public Property MatriculaInovarEFAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaInovarEFA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaInovarEFA)
				If Not value Then
					SetColumnValue(Columns.MatriculaInovarEFA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MatriculaInovarEFA, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-False pattern as the other Matricula flags.
		''' </summary>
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

		''' <summary>
		''' False clears to null; True stores False only if currently null.
		''' </summary>
		<XmlIgnore()> _
		Public Property MatriculaInovarProfissionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaInovarProfissional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MatriculaInovarProfissional)
				If Not value Then
					SetColumnValue(Columns.MatriculaInovarProfissional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MatriculaInovarProfissional, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable Int32 reported as 0 when null.
		''' </summary>
		<XmlAttribute("Numero")> _
		Public Property Numero() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Numero, value)
			End Set
		End Property

		''' <summary>
		''' False clears to null; True stores 0 only if currently null, so an existing Numero is
		''' kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Numero) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If Not value Then
					SetColumnValue(Columns.Numero, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Numero, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The String Turma column, separate from the Int32 FK_Turma key above; no null substitute.
		''' </summary>
		<XmlAttribute("Turma")> _
		Public Property Turma() As String
			Get
				Return GetColumnValue(Of String)(Columns.Turma)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Turma, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed column accessors fetch by position in Schema.Columns. Each index must match the
		''' add order in GetTableSchema; here index 0 is PK_Sinistro.
		''' </summary>
		Public Shared ReadOnly Property Pk_SinistroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AtropelamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is the fifth column added, DataHora.
		''' </summary>
		Public Shared ReadOnly Property DataHoraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoSinistroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 is FK_Aluno, the first foreign key added.
		''' </summary>
		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoEncaminhamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property MatriculaInovarAlunosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property MatriculaInovarEFAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property MatriculaInovarProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Index 14 is Turma, the last of the fifteen columns added.
		''' </summary>
		Public Shared ReadOnly Property TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name keys used by every property getter and setter. Their values must equal the
		''' ColumnName strings set in GetTableSchema, including the "PK_" and "FK_" casing that
		''' differs from the field names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member. All the other
			''' members are Shared, so this field meets that rule.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These are Shared fields rather than Const or ReadOnly, so code can reassign them,
			''' and every property that reads one would follow the new name.
			''' </summary>
			Public Shared Pk_Sinistro As String = "PK_Sinistro"
			Public Shared Ano As String = "Ano"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Atropelamento As String = "Atropelamento"
			Public Shared DataHora As String = "DataHora"
			Public Shared DescricaoSinistro As String = "DescricaoSinistro"
			''' <summary>
			''' The field is named Fk_Aluno but holds "FK_Aluno"; the lookups use the value, not the
			''' field name.
			''' </summary>
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_TipoEncaminhamento As String = "FK_TipoEncaminhamento"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared MatriculaInovarAlunos As String = "MatriculaInovarAlunos"
			Public Shared MatriculaInovarEFA As String = "MatriculaInovarEFA"
			Public Shared MatriculaInovarProfissional As String = "MatriculaInovarProfissional"
			Public Shared Numero As String = "Numero"
			Public Shared Turma As String = "Turma"
		End Structure
#End Region
	End Class
End Namespace
