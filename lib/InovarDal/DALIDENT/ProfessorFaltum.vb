Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_ProfessorFalta table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorFaltum
		Inherits ActiveRecord(Of ProfessorFaltum)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema is built or reused before anything else, because applying defaults and every
		''' later column access look columns up in it. The instance is then marked new, so it starts
		''' as a record not yet saved.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. With False,
		''' no column defaults are applied at all. With True, ForceDefaults is used instead. In both
		''' cases the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Only the parameterless, key and column/value constructors go through this wrapper. The
		''' useDatabaseDefaults constructor bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are set before LoadByKey, so loaded values are written over them. Unlike the
		''' two constructors above, this one does not call MarkNew itself.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is matched against the schema built in GetTableSchema, so passing a name from
		''' the Columns structure, such as Columns.Fk_Professor, keeps the spelling in step with it.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property call this. Repeated calls do not rebuild
		''' anything, because GetTableSchema checks IsSchemaInitialized first.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access when BaseSchema is still Nothing. This lets shared
		''' members such as CreateQuery and the typed column properties work before any instance has
		''' been created.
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
		''' Describes table D_ProfessorFalta in schema dbo for the SubSonicProviderIdentificacao
		''' provider, one TableColumn per field. The order of the Add calls fixes each column's
		''' position: PK_ProfessorFalta is 0 and NumeroTurno is 14. The typed column properties
		''' further down read by those positions, so inserting or reordering a column here shifts
		''' every later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name given here and the one used with AddSchema at the end of this
				' method must be the same.
				Dim schema As New TableSchema.Table("D_ProfessorFalta", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is the only column here that is auto-increment and not nullable, which
				' is why its property below reads a plain Integer with no HasValue companion.
				Dim colvarPk_ProfessorFalta As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorFalta.ColumnName = "PK_ProfessorFalta"
				colvarPk_ProfessorFalta.DataType = DbType.Int32
				colvarPk_ProfessorFalta.MaxLength = 0
				colvarPk_ProfessorFalta.AutoIncrement = True
				colvarPk_ProfessorFalta.IsNullable = False
				colvarPk_ProfessorFalta.IsPrimaryKey = True
				colvarPk_ProfessorFalta.IsForeignKey = False
				colvarPk_ProfessorFalta.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorFalta)

				' The string columns of this table all declare MaxLength 0. ProfessorGrupo's
				' IdEnumGrupo, by contrast, declares 50.
				Dim colvarAplicacao As New TableSchema.TableColumn(schema)
				colvarAplicacao.ColumnName = "Aplicacao"
				colvarAplicacao.DataType = DbType.String
				colvarAplicacao.MaxLength = 0
				colvarAplicacao.AutoIncrement = False
				colvarAplicacao.IsNullable = True
				colvarAplicacao.IsPrimaryKey = False
				colvarAplicacao.IsForeignKey = False
				colvarAplicacao.IsReadOnly = False
				schema.Columns.Add(colvarAplicacao)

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

				' DeletedOn and Dia are the two nullable DateTime columns. Their properties turn
				' null into 1 January 1900.
				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				Dim colvarDia As New TableSchema.TableColumn(schema)
				colvarDia.ColumnName = "Dia"
				colvarDia.DataType = DbType.DateTime
				colvarDia.MaxLength = 0
				colvarDia.AutoIncrement = False
				colvarDia.IsNullable = True
				colvarDia.IsPrimaryKey = False
				colvarDia.IsForeignKey = False
				colvarDia.IsReadOnly = False
				schema.Columns.Add(colvarDia)

				' FK_ActividadeNaoLectiva and the five FK_ columns after it are all nullable Int32
				' foreign keys, each naming its target table. Because they can be null, each is
				' paired with a HasValue property.
				Dim colvarFk_ActividadeNaoLectiva As New TableSchema.TableColumn(schema)
				colvarFk_ActividadeNaoLectiva.ColumnName = "FK_ActividadeNaoLectiva"
				colvarFk_ActividadeNaoLectiva.DataType = DbType.Int32
				colvarFk_ActividadeNaoLectiva.MaxLength = 0
				colvarFk_ActividadeNaoLectiva.AutoIncrement = False
				colvarFk_ActividadeNaoLectiva.IsNullable = True
				colvarFk_ActividadeNaoLectiva.IsPrimaryKey = False
				colvarFk_ActividadeNaoLectiva.IsForeignKey = True
				colvarFk_ActividadeNaoLectiva.IsReadOnly = False
				colvarFk_ActividadeNaoLectiva.ForeignKeyTableName = "D_ActividadeNaoLectiva"
				schema.Columns.Add(colvarFk_ActividadeNaoLectiva)

				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = True
				colvarFk_Disciplina.IsReadOnly = False
				colvarFk_Disciplina.ForeignKeyTableName = "D_Disciplina"
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarFk_GrupoOpcaoDisciplinar As New TableSchema.TableColumn(schema)
				colvarFk_GrupoOpcaoDisciplinar.ColumnName = "FK_GrupoOpcaoDisciplinar"
				colvarFk_GrupoOpcaoDisciplinar.DataType = DbType.Int32
				colvarFk_GrupoOpcaoDisciplinar.MaxLength = 0
				colvarFk_GrupoOpcaoDisciplinar.AutoIncrement = False
				colvarFk_GrupoOpcaoDisciplinar.IsNullable = True
				colvarFk_GrupoOpcaoDisciplinar.IsPrimaryKey = False
				colvarFk_GrupoOpcaoDisciplinar.IsForeignKey = True
				colvarFk_GrupoOpcaoDisciplinar.IsReadOnly = False
				colvarFk_GrupoOpcaoDisciplinar.ForeignKeyTableName = "D_GrupoOpcaoDisciplinar"
				schema.Columns.Add(colvarFk_GrupoOpcaoDisciplinar)

				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = True
				colvarFk_Professor.IsReadOnly = False
				colvarFk_Professor.ForeignKeyTableName = "D_Professor"
				schema.Columns.Add(colvarFk_Professor)

				Dim colvarFk_TipoDisciplina As New TableSchema.TableColumn(schema)
				colvarFk_TipoDisciplina.ColumnName = "FK_TipoDisciplina"
				colvarFk_TipoDisciplina.DataType = DbType.Int32
				colvarFk_TipoDisciplina.MaxLength = 0
				colvarFk_TipoDisciplina.AutoIncrement = False
				colvarFk_TipoDisciplina.IsNullable = True
				colvarFk_TipoDisciplina.IsPrimaryKey = False
				colvarFk_TipoDisciplina.IsForeignKey = True
				colvarFk_TipoDisciplina.IsReadOnly = False
				colvarFk_TipoDisciplina.ForeignKeyTableName = "D_TipoDisciplina"
				schema.Columns.Add(colvarFk_TipoDisciplina)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = True
				colvarFk_Turma.IsReadOnly = False
				colvarFk_Turma.ForeignKeyTableName = "D_Turma"
				schema.Columns.Add(colvarFk_Turma)

				Dim colvarGrupoApoio As New TableSchema.TableColumn(schema)
				colvarGrupoApoio.ColumnName = "GrupoApoio"
				colvarGrupoApoio.DataType = DbType.String
				colvarGrupoApoio.MaxLength = 0
				colvarGrupoApoio.AutoIncrement = False
				colvarGrupoApoio.IsNullable = True
				colvarGrupoApoio.IsPrimaryKey = False
				colvarGrupoApoio.IsForeignKey = False
				colvarGrupoApoio.IsReadOnly = False
				schema.Columns.Add(colvarGrupoApoio)

				' HoraInicio and HoraTermo are typed as strings, not DateTime, so nothing in this
				' class parses, validates or compares them as times.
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

				' NumeroTurno is nullable Int32 but not a foreign key. Its property still uses 0
				' for null, just like the FK columns.
				Dim colvarNumeroTurno As New TableSchema.TableColumn(schema)
				colvarNumeroTurno.ColumnName = "NumeroTurno"
				colvarNumeroTurno.DataType = DbType.Int32
				colvarNumeroTurno.MaxLength = 0
				colvarNumeroTurno.AutoIncrement = False
				colvarNumeroTurno.IsNullable = True
				colvarNumeroTurno.IsPrimaryKey = False
				colvarNumeroTurno.IsForeignKey = False
				colvarNumeroTurno.IsReadOnly = False
				schema.Columns.Add(colvarNumeroTurno)

				' From this point on, the Schema property returns this object instead of calling
				' SetSQLProps, since BaseSchema is no longer Nothing.
				BaseSchema = schema
				' Registers the finished schema with the provider under the table name
				' D_ProfessorFalta, the same name passed to the Table constructor above.
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_ProfessorFalta", schema)
			End If
		End Sub

		''' <summary>
		''' Each call gives a new Query over the shared schema. Going through the Schema property
		''' builds that schema first if no instance has done so yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The column is not nullable, so the value is read directly as Integer, with no Nothing
		''' check.
		''' </summary>
		<XmlAttribute("Pk_ProfessorFalta")> _
		Public Property Pk_ProfessorFalta() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorFalta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorFalta, value)
			End Set
		End Property

		''' <summary>
		''' Aplicacao is a nullable string column with no placeholder mapping, so this getter can
		''' return Nothing.
		''' </summary>
		<XmlAttribute("Aplicacao")> _
		Public Property Aplicacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Aplicacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Aplicacao, value)
			End Set
		End Property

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
		''' A null DeletedOn reads as 1 January 1900, so this getter cannot tell null apart from a
		''' stored 1900-01-01; DeletedOnHasValue can. Assigning through this setter always stores a
		''' date and never restores null.
		''' </summary>
		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				' Asking for Nullable(Of DateTime) lets a null column come back as Nothing, which
				' the test below turns into the placeholder.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore leaves this flag out of XML. Only the DeletedOn attribute is written, and for
		''' a null column it carries the 1900 placeholder. Reading that XML back in therefore stores
		''' a real date rather than null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value matters only in the True branch, where it decides whether a
				' placeholder has to be written.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				' Setting False clears the column to null. Setting True writes 1 January 1900 only
				' when the column is null, so a date already present stays unchanged.
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Dia uses the same null handling as DeletedOn. For example, if Dia is null and
		''' DiaHasValue is then set True, Dia reads 1900-01-01, and a save stores that date instead
		''' of null.
		''' </summary>
		<XmlAttribute("Dia")> _
		Public Property Dia() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Dia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia)
				If Not value Then
					SetColumnValue(Columns.Dia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dia, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_ActividadeNaoLectiva reads as 0, so 0 can mean either no reference or a stored
		''' 0. Fk_ActividadeNaoLectivaHasValue tells them apart.
		''' </summary>
		<XmlAttribute("Fk_ActividadeNaoLectiva")> _
		Public Property Fk_ActividadeNaoLectiva() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ActividadeNaoLectiva)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ActividadeNaoLectiva, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ActividadeNaoLectivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ActividadeNaoLectiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ActividadeNaoLectiva)
				If Not value Then
					SetColumnValue(Columns.Fk_ActividadeNaoLectiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ActividadeNaoLectiva, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Assigning any Integer here, including 0, makes FK_Disciplina non-null. Only setting
		''' Fk_DisciplinaHasValue to False puts null back.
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
		''' Trace: with FK_GrupoOpcaoDisciplinar null, this reads 0 and
		''' Fk_GrupoOpcaoDisciplinarHasValue reads False. After assigning 7, they read 7 and True.
		''' After setting HasValue to False, they go back to 0 and False.
		''' </summary>
		<XmlAttribute("Fk_GrupoOpcaoDisciplinar")> _
		Public Property Fk_GrupoOpcaoDisciplinar() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplinar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_GrupoOpcaoDisciplinarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplinar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplinar)
				If Not value Then
					SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The 0-for-null rule applies here as well. Callers filtering on Fk_Professor = 0 also
		''' match rows with no professor unless they check Fk_ProfessorHasValue.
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
				' True exactly when the column holds a value, 0 included. This is the only
				' property here that separates a null column from a stored 0.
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
		''' Same mapping as the other FK properties: null reads as 0, and the setter always stores
		''' the given value.
		''' </summary>
		<XmlAttribute("Fk_TipoDisciplina")> _
		Public Property Fk_TipoDisciplina() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoDisciplina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoDisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoDisciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoDisciplina, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Fk_Turma reads 0 for null. An assigned 0 is stored as 0, not as null.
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
				' False always clears the column. True leaves an existing turma reference
				' untouched and writes 0 only where there was none.
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' GrupoApoio is a nullable string with no placeholder, so Nothing passes through in both
		''' directions.
		''' </summary>
		<XmlAttribute("GrupoApoio")> _
		Public Property GrupoApoio() As String
			Get
				Return GetColumnValue(Of String)(Columns.GrupoApoio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.GrupoApoio, value)
			End Set
		End Property

		''' <summary>
		''' HoraInicio is free text; the setter applies no format or range check.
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
		''' NumeroTurno reads 0 when null. NumeroTurnoHasValue is what shows whether 0 was actually
		''' stored.
		''' </summary>
		<XmlAttribute("NumeroTurno")> _
		Public Property NumeroTurno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroTurno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroTurno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroTurnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroTurno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroTurno)
				If Not value Then
					SetColumnValue(Columns.NumeroTurno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroTurno, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property returns a column by position in Schema.Columns, not by name.
		''' These positions depend on the Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AplicacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ActividadeNaoLectivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_GrupoOpcaoDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property GrupoApoioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Position 14 is the fifteenth and last column added, NumeroTurno. A column appended in
		''' GetTableSchema would take position 15.
		''' </summary>
		Public Shared ReadOnly Property NumeroTurnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These shared strings are the column names passed to GetColumnValue and SetColumnValue,
		''' and each must equal a ColumnName set in GetTableSchema. The member names differ in case
		''' from some values, for example Pk_ProfessorFalta holds "PK_ProfessorFalta".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member. This
			''' field meets that rule; nothing reads it.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ProfessorFalta As String = "PK_ProfessorFalta"
			Public Shared Aplicacao As String = "Aplicacao"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared Dia As String = "Dia"
			Public Shared Fk_ActividadeNaoLectiva As String = "FK_ActividadeNaoLectiva"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_GrupoOpcaoDisciplinar As String = "FK_GrupoOpcaoDisciplinar"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_TipoDisciplina As String = "FK_TipoDisciplina"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared GrupoApoio As String = "GrupoApoio"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared NumeroTurno As String = "NumeroTurno"
		End Structure
#End Region
	End Class
End Namespace
