Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_RegistoExames table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RegistoExame
		Inherits ActiveRecord(Of RegistoExame)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record for insertion. The shared schema is ensured first, then
		''' InitSetDefaults applies column defaults, and MarkNew flags the instance as new so that a
		''' later save inserts a row rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor skips InitSetDefaults. With useDatabaseDefaults False no defaults are
		''' applied at all; with True the base class's ForceDefaults runs instead. In both cases the
		''' record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Called by the parameterless, key and column/value constructors, each only after
		''' SetSQLProps has run, so the schema's columns exist before defaults are set.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key value instead of marking the instance new. Defaults
		''' are applied before the load, so the loaded values take precedence for any column the
		''' load fills.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Works like the key constructor but loads by matching columnName against columnValue.
		''' Passing one of the Columns strings keeps the name identical to a ColumnName registered
		''' in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema getter call this to make sure the table schema exists.
		''' It only delegates to GetTableSchema, which does nothing once the schema is initialized,
		''' so repeated calls are cheap.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access. Shared callers such as CreateQuery and the
		''' typed column properties therefore work even before any instance has been constructed.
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
		''' Builds the table description once per type, stores it in BaseSchema and registers it
		''' with the named provider under the table name. The Add order below fixes each column's
		''' index (PK_RegistoExames is 0, ModifiedOn is 13), and the typed column properties read
		''' Schema.Columns by those indices. Inserting or reordering a column here shifts every
		''' later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name, the "dbo" schema name and the provider name must match the
				' database. The same provider name is used again at the end to register the
				' finished schema.
				Dim schema As New TableSchema.Table("M_RegistoExames", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_RegistoExames As New TableSchema.TableColumn(schema)
				colvarPk_RegistoExames.ColumnName = "PK_RegistoExames"
				colvarPk_RegistoExames.DataType = DbType.Int32
				colvarPk_RegistoExames.MaxLength = 0
				' The key is auto-incremented and not nullable, and its property reads it as a
				' plain Integer with no null fallback.
				colvarPk_RegistoExames.AutoIncrement = True
				colvarPk_RegistoExames.IsNullable = False
				colvarPk_RegistoExames.IsPrimaryKey = True
				colvarPk_RegistoExames.IsForeignKey = False
				colvarPk_RegistoExames.IsReadOnly = False
				schema.Columns.Add(colvarPk_RegistoExames)

				' Every column after the key is declared nullable. The value-type properties below
				' map null to a fallback value, and the paired HasValue properties report or set
				' null.
				Dim colvarAlunoExterno As New TableSchema.TableColumn(schema)
				colvarAlunoExterno.ColumnName = "AlunoExterno"
				colvarAlunoExterno.DataType = DbType.Boolean
				colvarAlunoExterno.MaxLength = 0
				colvarAlunoExterno.AutoIncrement = False
				colvarAlunoExterno.IsNullable = True
				colvarAlunoExterno.IsPrimaryKey = False
				colvarAlunoExterno.IsForeignKey = False
				colvarAlunoExterno.IsReadOnly = False
				schema.Columns.Add(colvarAlunoExterno)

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

				' FK_Aluno, FK_Disciplina, FK_Escola and FK_NivelEnsino are declared here as plain
				' nullable Int32 columns with IsForeignKey False, so the schema itself records no
				' relation to other tables.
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

				Dim colvarFk_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelEnsino.ColumnName = "FK_NivelEnsino"
				colvarFk_NivelEnsino.DataType = DbType.Int32
				colvarFk_NivelEnsino.MaxLength = 0
				colvarFk_NivelEnsino.AutoIncrement = False
				colvarFk_NivelEnsino.IsNullable = True
				colvarFk_NivelEnsino.IsPrimaryKey = False
				colvarFk_NivelEnsino.IsForeignKey = False
				colvarFk_NivelEnsino.IsReadOnly = False
				schema.Columns.Add(colvarFk_NivelEnsino)

				' Both exam grade columns are nullable Int32. Their properties read null as 0.
				Dim colvarNotaExame1Fase As New TableSchema.TableColumn(schema)
				colvarNotaExame1Fase.ColumnName = "NotaExame1Fase"
				colvarNotaExame1Fase.DataType = DbType.Int32
				colvarNotaExame1Fase.MaxLength = 0
				colvarNotaExame1Fase.AutoIncrement = False
				colvarNotaExame1Fase.IsNullable = True
				colvarNotaExame1Fase.IsPrimaryKey = False
				colvarNotaExame1Fase.IsForeignKey = False
				colvarNotaExame1Fase.IsReadOnly = False
				schema.Columns.Add(colvarNotaExame1Fase)

				Dim colvarNotaExame2Fase As New TableSchema.TableColumn(schema)
				colvarNotaExame2Fase.ColumnName = "NotaExame2Fase"
				colvarNotaExame2Fase.DataType = DbType.Int32
				colvarNotaExame2Fase.MaxLength = 0
				colvarNotaExame2Fase.AutoIncrement = False
				colvarNotaExame2Fase.IsNullable = True
				colvarNotaExame2Fase.IsPrimaryKey = False
				colvarNotaExame2Fase.IsForeignKey = False
				colvarNotaExame2Fase.IsReadOnly = False
				schema.Columns.Add(colvarNotaExame2Fase)

				' DataExame, CreatedOn and ModifiedOn are nullable DateTime columns. Their
				' properties read null as 1 January 1900.
				Dim colvarDataExame As New TableSchema.TableColumn(schema)
				colvarDataExame.ColumnName = "DataExame"
				colvarDataExame.DataType = DbType.DateTime
				colvarDataExame.MaxLength = 0
				colvarDataExame.AutoIncrement = False
				colvarDataExame.IsNullable = True
				colvarDataExame.IsPrimaryKey = False
				colvarDataExame.IsForeignKey = False
				colvarDataExame.IsReadOnly = False
				schema.Columns.Add(colvarDataExame)

				' CreatedBy and ModifiedBy are strings. Their properties return the stored value
				' directly, so a null column reads as Nothing rather than as a fallback.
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

				' Once BaseSchema is assigned, the Schema getter stops calling SetSQLProps.
				BaseSchema = schema
				' Registers the schema with the provider under "M_RegistoExames", the same table
				' name given to the Table constructor above.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_RegistoExames", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a fresh Query over this table on each call. Because it goes through Schema, it
		''' triggers the lazy schema build if that has not happened yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_RegistoExames")> _
		Public Property Pk_RegistoExames() As Integer
			Get
				' Read as a non-nullable Integer, consistent with the key being declared not
				' nullable and auto-incremented; the database supplies the value on insert.
				Return GetColumnValue(Of Integer)(Columns.Pk_RegistoExames)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RegistoExames, value)
			End Set
		End Property

		<XmlAttribute("AlunoExterno")> _
		Public Property AlunoExterno() As Boolean
			Get
				' A null column reads as False, so False here cannot tell null from a stored
				' False. Use AlunoExternoHasValue to distinguish them.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoExterno)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AlunoExterno, value)
			End Set
		End Property

		''' <summary>
		''' Marked XmlIgnore so XML output carries only the value attributes. Reading it tests the
		''' column for null. Setting False writes null. Setting True writes False only when the
		''' column is null and leaves a stored value as it is, so a stored True stays True.
		''' </summary>
		<XmlIgnore()> _
		Public Property AlunoExternoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoExterno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoExterno)
				If Not value Then
					SetColumnValue(Columns.AlunoExterno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AlunoExterno, False)
				End If
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A null column reads as 0, the same as a stored 0. AnoLectivoHasValue separates
				' the two cases.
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
				' Setting True on a null AnoLectivo stores 0, while a column holding 5 keeps 5.
				' Setting False always clears the column to null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' A null column reads as 0, which is also what setting Fk_AlunoHasValue to True
				' writes into a null column. A 0 here therefore does not show that a related row
				' exists.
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
				' Uses the same null-to-0 mapping as Fk_Aluno, so check Fk_DisciplinaHasValue
				' before treating 0 as a reference.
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' Null reads as 0. Setting Fk_EscolaHasValue to True on a null column stores that
				' same 0.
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_NivelEnsino")> _
		Public Property Fk_NivelEnsino() As Integer
			Get
				' Null reads as 0, matching the other reference columns of this record.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelEnsino, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_NivelEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelEnsino, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NotaExame1Fase")> _
		Public Property NotaExame1Fase() As Integer
			Get
				' A missing first-phase grade reads as 0, which cannot be told apart from a
				' recorded 0 unless NotaExame1FaseHasValue is checked.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NotaExame1Fase)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NotaExame1Fase, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NotaExame1FaseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NotaExame1Fase) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NotaExame1Fase)
				If Not value Then
					SetColumnValue(Columns.NotaExame1Fase, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NotaExame1Fase, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NotaExame2Fase")> _
		Public Property NotaExame2Fase() As Integer
			Get
				' The second-phase grade follows the same rule. For example, a row whose
				' second-phase column is null reads 0 here while NotaExame2FaseHasValue reads
				' False.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NotaExame2Fase)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NotaExame2Fase, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NotaExame2FaseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NotaExame2Fase) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NotaExame2Fase)
				If Not value Then
					SetColumnValue(Columns.NotaExame2Fase, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NotaExame2Fase, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataExame")> _
		Public Property DataExame() As DateTime
			Get
				' A null date reads as 1 January 1900, not DateTime.MinValue. Code looking for "no
				' date" must compare against that date or use DataExameHasValue.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataExame)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataExame, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataExameHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataExame) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null DataExame stores 1 January 1900, the same value the
				' getter returns for null. Afterwards DataExameHasValue reads True even though no
				' real date was supplied.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataExame)
				If Not value Then
					SetColumnValue(Columns.DataExame, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataExame, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				' There is no null fallback here, unlike the DateTime columns, so callers may
				' receive Nothing.
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				' Uses the same 1900 fallback as DataExame when the column is null.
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
				' Setting True on a null CreatedOn writes 1 January 1900; setting False clears the
				' column to null.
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
				' Returns Nothing when the column is null, just as CreatedBy does.
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' Uses the same 1900 fallback as CreatedOn.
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
				' Setting True on a null ModifiedOn stores 1 January 1900; an existing timestamp
				' is left unchanged.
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
		''' This is a positional lookup. Index 0 is valid only while the key stays the first column
		''' added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_RegistoExamesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AlunoExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NotaExame1FaseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NotaExame2FaseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property DataExameColumn() As TableSchema.TableColumn
			Get
				' Index 9 is DataExame, the tenth column added in GetTableSchema.
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				' Index 13 is ModifiedOn, the last of the fourteen columns added in
				' GetTableSchema. A column appended after it would take index 14.
				Return Schema.Columns(13)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the exact ColumnName text from GetTableSchema that the properties pass to
		''' GetColumnValue and SetColumnValue. Some of these names differ in casing from the member
		''' names, such as "PK_RegistoExames" and "FK_Aluno".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member, and x fills that
			''' role; all the useful members are Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_RegistoExames As String = "PK_RegistoExames"
			Public Shared AlunoExterno As String = "AlunoExterno"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
			Public Shared NotaExame1Fase As String = "NotaExame1Fase"
			Public Shared NotaExame2Fase As String = "NotaExame2Fase"
			Public Shared DataExame As String = "DataExame"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
		End Structure
#End Region
	End Class
End Namespace
