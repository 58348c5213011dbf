Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_NovosLimitesParaSumarios table.
	''' </summary>
	<Serializable()> _
	Public Partial Class NovosLimitesParaSumario
		Inherits ActiveRecord(Of NovosLimitesParaSumario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Parameterless constructor for a new row. The schema is built first because SetDefaults
		''' and every column accessor work against it. SetDefaults then fills the column defaults,
		''' and MarkNew flags the record so that a save inserts it rather than updates it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor never calls InitSetDefaults. With True it applies ForceDefaults; with
		''' False it calls neither defaults method. In both cases it then marks the record as new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Private wrapper, so that the constructors which want defaults share one call to
		''' SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value. There is no MarkNew here, because the
		''' record's state comes from LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose named column equals the given value. Pass a name from the Columns
		''' structure so it matches the spelling used in the schema: for example, Columns.Fk_Turma
		''' holds "FK_Turma".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property go through this shared method to make sure the
		''' table schema exists. It only delegates to GetTableSchema, which does nothing once the
		''' schema is initialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access. This lets shared callers such as CreateQuery
		''' and the typed column properties work before any instance has been constructed.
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
		''' Describes the columns of M_NovosLimitesParaSumarios once, stores the result in
		''' BaseSchema and registers it with the SubSonicProviderEnsinoBasico provider. The order of
		''' the Columns.Add calls fixes each column's index, and the typed column properties below
		''' read columns by that index. Inserting or reordering a column here means renumbering
		''' those properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_NovosLimitesParaSumarios", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is the only column declared non-nullable and auto-increment, so the
				' database assigns its value on insert. All eleven other columns allow NULL, which
				' is why each of their properties below has a HasValue companion.
				Dim colvarPk_NovosLimitesParaSumarios As New TableSchema.TableColumn(schema)
				colvarPk_NovosLimitesParaSumarios.ColumnName = "PK_NovosLimitesParaSumarios"
				colvarPk_NovosLimitesParaSumarios.DataType = DbType.Int32
				colvarPk_NovosLimitesParaSumarios.MaxLength = 0
				colvarPk_NovosLimitesParaSumarios.AutoIncrement = True
				colvarPk_NovosLimitesParaSumarios.IsNullable = False
				colvarPk_NovosLimitesParaSumarios.IsPrimaryKey = True
				colvarPk_NovosLimitesParaSumarios.IsForeignKey = False
				colvarPk_NovosLimitesParaSumarios.IsReadOnly = False
				schema.Columns.Add(colvarPk_NovosLimitesParaSumarios)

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

				Dim colvarModalidadeEnsino As New TableSchema.TableColumn(schema)
				colvarModalidadeEnsino.ColumnName = "ModalidadeEnsino"
				colvarModalidadeEnsino.DataType = DbType.Int32
				colvarModalidadeEnsino.MaxLength = 0
				colvarModalidadeEnsino.AutoIncrement = False
				colvarModalidadeEnsino.IsNullable = True
				colvarModalidadeEnsino.IsPrimaryKey = False
				colvarModalidadeEnsino.IsForeignKey = False
				colvarModalidadeEnsino.IsReadOnly = False
				schema.Columns.Add(colvarModalidadeEnsino)

				' Inicio, Termo and NovoLimite are the three DateTime columns. Their properties
				' map NULL to 1 January 1900 instead of 0.
				Dim colvarInicio As New TableSchema.TableColumn(schema)
				colvarInicio.ColumnName = "Inicio"
				colvarInicio.DataType = DbType.DateTime
				colvarInicio.MaxLength = 0
				colvarInicio.AutoIncrement = False
				colvarInicio.IsNullable = True
				colvarInicio.IsPrimaryKey = False
				colvarInicio.IsForeignKey = False
				colvarInicio.IsReadOnly = False
				schema.Columns.Add(colvarInicio)

				Dim colvarTermo As New TableSchema.TableColumn(schema)
				colvarTermo.ColumnName = "Termo"
				colvarTermo.DataType = DbType.DateTime
				colvarTermo.MaxLength = 0
				colvarTermo.AutoIncrement = False
				colvarTermo.IsNullable = True
				colvarTermo.IsPrimaryKey = False
				colvarTermo.IsForeignKey = False
				colvarTermo.IsReadOnly = False
				schema.Columns.Add(colvarTermo)

				Dim colvarNovoLimite As New TableSchema.TableColumn(schema)
				colvarNovoLimite.ColumnName = "NovoLimite"
				colvarNovoLimite.DataType = DbType.DateTime
				colvarNovoLimite.MaxLength = 0
				colvarNovoLimite.AutoIncrement = False
				colvarNovoLimite.IsNullable = True
				colvarNovoLimite.IsPrimaryKey = False
				colvarNovoLimite.IsForeignKey = False
				colvarNovoLimite.IsReadOnly = False
				schema.Columns.Add(colvarNovoLimite)

				Dim colvarFk_ProfessorSumario As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorSumario.ColumnName = "FK_ProfessorSumario"
				colvarFk_ProfessorSumario.DataType = DbType.Int32
				colvarFk_ProfessorSumario.MaxLength = 0
				colvarFk_ProfessorSumario.AutoIncrement = False
				colvarFk_ProfessorSumario.IsNullable = True
				colvarFk_ProfessorSumario.IsPrimaryKey = False
				colvarFk_ProfessorSumario.IsForeignKey = False
				colvarFk_ProfessorSumario.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorSumario)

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

				Dim colvarTurno As New TableSchema.TableColumn(schema)
				colvarTurno.ColumnName = "Turno"
				colvarTurno.DataType = DbType.Int32
				colvarTurno.MaxLength = 0
				colvarTurno.AutoIncrement = False
				colvarTurno.IsNullable = True
				colvarTurno.IsPrimaryKey = False
				colvarTurno.IsForeignKey = False
				colvarTurno.IsReadOnly = False
				schema.Columns.Add(colvarTurno)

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

				Dim colvarFk_Tipo As New TableSchema.TableColumn(schema)
				colvarFk_Tipo.ColumnName = "FK_Tipo"
				colvarFk_Tipo.DataType = DbType.Int32
				colvarFk_Tipo.MaxLength = 0
				colvarFk_Tipo.AutoIncrement = False
				colvarFk_Tipo.IsNullable = True
				colvarFk_Tipo.IsPrimaryKey = False
				colvarFk_Tipo.IsForeignKey = False
				colvarFk_Tipo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Tipo)

				' PodeMarcarFaltas is the only Boolean column, and its property maps NULL to
				' False.
				Dim colvarPodeMarcarFaltas As New TableSchema.TableColumn(schema)
				colvarPodeMarcarFaltas.ColumnName = "PodeMarcarFaltas"
				colvarPodeMarcarFaltas.DataType = DbType.Boolean
				colvarPodeMarcarFaltas.MaxLength = 0
				colvarPodeMarcarFaltas.AutoIncrement = False
				colvarPodeMarcarFaltas.IsNullable = True
				colvarPodeMarcarFaltas.IsPrimaryKey = False
				colvarPodeMarcarFaltas.IsForeignKey = False
				colvarPodeMarcarFaltas.IsReadOnly = False
				schema.Columns.Add(colvarPodeMarcarFaltas)

				' Setting BaseSchema is what the null check in the Schema property tests, so later
				' reads of Schema return this object instead of rebuilding it.
				BaseSchema = schema
				' Registers the finished schema with the named provider under the table name. This
				' happens only after all twelve columns have been added.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_NovosLimitesParaSumarios", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new SubSonic Query bound to this table. Because it reads the Schema property,
		''' it works even when no instance has been created yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer, with no HasValue companion, because its column is
		''' the one declared non-nullable.
		''' </summary>
		<XmlAttribute("Pk_NovosLimitesParaSumarios")> _
		Public Property Pk_NovosLimitesParaSumarios() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_NovosLimitesParaSumarios)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_NovosLimitesParaSumarios, value)
			End Set
		End Property

		''' <summary>
		''' Exposes a nullable INT column as a plain Integer. NULL reads back as 0, so a stored 0
		''' and a missing value look the same here; use Fk_DisciplinaHasValue to tell them apart.
		''' The setter always stores a non-null value, so writing NULL is only possible through that
		''' HasValue property.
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
		''' This property is excluded from XML, so serialization writes only the placeholder value.
		''' Setting False writes NULL. Setting True writes 0 only when the column is NULL and leaves
		''' any existing value alone. Example: if the column is NULL, setting True makes it 0 and
		''' Fk_Disciplina reads 0; if the column holds 7, setting True keeps 7.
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
		''' Uses the same NULL-to-0 mapping as Fk_Disciplina. Check ModalidadeEnsinoHasValue before
		''' treating 0 as a stored value.
		''' </summary>
		<XmlAttribute("ModalidadeEnsino")> _
		Public Property ModalidadeEnsino() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ModalidadeEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ModalidadeEnsino, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to NULL; True writes 0 only if the column is currently NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property ModalidadeEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ModalidadeEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ModalidadeEnsino)
				If Not value Then
					SetColumnValue(Columns.ModalidadeEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModalidadeEnsino, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads back as 1 January 1900. Assigning that value back through the setter stores a
		''' real 1900-01-01 date, not NULL. So copying Inicio from a record that has no value turns
		''' NULL into that date unless InicioHasValue is copied as well.
		''' </summary>
		<XmlAttribute("Inicio")> _
		Public Property Inicio() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Inicio, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL column stores 1 January 1900, the same placeholder the getter returns, so
		''' the visible value does not change. True on a column that already holds a date keeps that
		''' date, and False clears it to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property InicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio)
				If Not value Then
					SetColumnValue(Columns.Inicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Inicio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same 1900-01-01 placeholder for NULL as Inicio; TermoHasValue distinguishes a
		''' stored date from a missing one.
		''' </summary>
		<XmlAttribute("Termo")> _
		Public Property Termo() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Termo)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Termo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TermoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Termo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Termo)
				If Not value Then
					SetColumnValue(Columns.Termo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Termo, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Also returns 1 January 1900 for NULL. When comparing NovoLimite with Inicio or Termo, a
		''' NULL on either side is therefore compared as that 1900 date.
		''' </summary>
		<XmlAttribute("NovoLimite")> _
		Public Property NovoLimite() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.NovoLimite)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.NovoLimite, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to NULL. True fills in the 1900 placeholder only when the column
		''' is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property NovoLimiteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.NovoLimite) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.NovoLimite)
				If Not value Then
					SetColumnValue(Columns.NovoLimite, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NovoLimite, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' NULL maps to 0 here. Use Fk_ProfessorSumarioHasValue to tell a stored 0 from NULL.
		''' </summary>
		<XmlAttribute("Fk_ProfessorSumario")> _
		Public Property Fk_ProfessorSumario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorSumario, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL column stores 0; False stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSumario)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorSumario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 mapping; Fk_TurmaHasValue tells a stored 0 from NULL.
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
		''' Same NULL-to-0 mapping; TurnoHasValue tells a stored 0 from NULL.
		''' </summary>
		<XmlAttribute("Turno")> _
		Public Property Turno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Turno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Turno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TurnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Turno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Turno)
				If Not value Then
					SetColumnValue(Columns.Turno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Turno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 mapping; Fk_ProfessorHasValue tells a stored 0 from NULL.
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
		''' Same NULL-to-0 mapping; Fk_TipoHasValue tells a stored 0 from NULL.
		''' </summary>
		<XmlAttribute("Fk_Tipo")> _
		Public Property Fk_Tipo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Tipo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Tipo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Tipo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Tipo)
				If Not value Then
					SetColumnValue(Columns.Fk_Tipo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Tipo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, so an unset flag and an explicit False look the same here.
		''' PodeMarcarFaltasHasValue tells them apart.
		''' </summary>
		<XmlAttribute("PodeMarcarFaltas")> _
		Public Property PodeMarcarFaltas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeMarcarFaltas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PodeMarcarFaltas, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL column stores False, so turning HasValue on does not change what
		''' PodeMarcarFaltas reads. It only makes the value non-null in the database.
		''' </summary>
		<XmlIgnore()> _
		Public Property PodeMarcarFaltasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeMarcarFaltas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeMarcarFaltas)
				If Not value Then
					SetColumnValue(Columns.PodeMarcarFaltas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PodeMarcarFaltas, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the first column added in GetTableSchema. Each typed column property depends
		''' on that order, and each goes through Schema, so it also triggers the lazy schema build.
		''' </summary>
		Public Shared ReadOnly Property Pk_NovosLimitesParaSumariosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ModalidadeEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property InicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property TermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NovoLimiteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property TurnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Index 11 is the last of the twelve columns. A column appended in GetTableSchema would
		''' take index 12.
		''' </summary>
		Public Shared ReadOnly Property PodeMarcarFaltasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column name strings passed to GetColumnValue, SetColumnValue and LoadByParam.
		''' Each string must match a ColumnName in GetTableSchema exactly; for example,
		''' Fk_Disciplina holds "FK_Disciplina", with the database's upper-case prefix.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure needs at least one instance member. This field is what lets
			''' a structure whose names are all shared compile.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_NovosLimitesParaSumarios As String = "PK_NovosLimitesParaSumarios"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared ModalidadeEnsino As String = "ModalidadeEnsino"
			Public Shared Inicio As String = "Inicio"
			Public Shared Termo As String = "Termo"
			Public Shared NovoLimite As String = "NovoLimite"
			Public Shared Fk_ProfessorSumario As String = "FK_ProfessorSumario"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Turno As String = "Turno"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_Tipo As String = "FK_Tipo"
			Public Shared PodeMarcarFaltas As String = "PodeMarcarFaltas"
		End Structure
#End Region
	End Class
End Namespace
