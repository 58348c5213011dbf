Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the H_HorarioModulo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class HorarioModulo
		Inherits ActiveRecord(Of HorarioModulo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a row that is not yet in H_HorarioModulo. It first makes sure the shared table
		''' schema exists, then applies SetDefaults, then calls MarkNew so that a later save is
		''' treated as an insert rather than an update.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Second way to create a new row. SetDefaults is never called on this path. ForceDefaults
		''' runs only when useDatabaseDefaults is True, so passing False leaves the columns as the
		''' base class starts them. In both cases the record ends up marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' One shared wrapper so that the three constructors that want defaults make the same
		''' single SetDefaults call; New(Boolean) does not use it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row through LoadByKey, using the primary key value. SetDefaults runs
		''' before the load, and unlike the new-row constructors, MarkNew is not called.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose column equals the given value, for example New(Columns.Fk_Modulo, 7)
		''' asks LoadByParam for the row where "FK_Modulo" is 7. The name must be the database
		''' spelling held in Columns, not the property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the schema exists before any load or column
		''' access. The build itself runs only once, because GetTableSchema checks
		''' IsSchemaInitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor: if BaseSchema is still Nothing it starts the build. This lets shared
		''' members such as CreateQuery and the typed column properties work before any instance has
		''' been constructed.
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
			' Guard that limits the build to one run per type; any later call leaves BaseSchema
			' and the provider registration as they are.
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named "SubSonicProviderIdentificacao". The
				' same name is used at the end for AddSchema, so the two strings must change
				' together.
				Dim schema As New TableSchema.Table("H_HorarioModulo", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				' A fresh column list. The order of the Add calls below fixes each column's index,
				' and the typed column properties read by that index: PK_HorarioModulos is 0 and
				' NumeroTurno is 11.
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Index 0 is the primary key. It is the only non-nullable column and the only
				' auto-increment one, so the database supplies its value on insert.
				Dim colvarPk_HorarioModulos As New TableSchema.TableColumn(schema)
				colvarPk_HorarioModulos.ColumnName = "PK_HorarioModulos"
				colvarPk_HorarioModulos.DataType = DbType.Int32
				colvarPk_HorarioModulos.MaxLength = 0
				colvarPk_HorarioModulos.AutoIncrement = True
				colvarPk_HorarioModulos.IsNullable = False
				colvarPk_HorarioModulos.IsPrimaryKey = True
				colvarPk_HorarioModulos.IsForeignKey = False
				colvarPk_HorarioModulos.IsReadOnly = False
				schema.Columns.Add(colvarPk_HorarioModulos)

				' Index 1, a nullable String. MaxLength is 0 here and on every other column of
				' this table, so the schema records no length limit.
				Dim colvarDia As New TableSchema.TableColumn(schema)
				colvarDia.ColumnName = "Dia"
				colvarDia.DataType = DbType.String
				colvarDia.MaxLength = 0
				colvarDia.AutoIncrement = False
				colvarDia.IsNullable = True
				colvarDia.IsPrimaryKey = False
				colvarDia.IsForeignKey = False
				colvarDia.IsReadOnly = False
				schema.Columns.Add(colvarDia)

				' Index 2, the first of six nullable Int32 foreign keys. Each one names its
				' referenced table through ForeignKeyTableName, here D_ActividadeNaoLectiva.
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

				' Index 3, a foreign key to D_GrupoOpcaoModular.
				Dim colvarFk_GrupoOpcaoModular As New TableSchema.TableColumn(schema)
				colvarFk_GrupoOpcaoModular.ColumnName = "FK_GrupoOpcaoModular"
				colvarFk_GrupoOpcaoModular.DataType = DbType.Int32
				colvarFk_GrupoOpcaoModular.MaxLength = 0
				colvarFk_GrupoOpcaoModular.AutoIncrement = False
				colvarFk_GrupoOpcaoModular.IsNullable = True
				colvarFk_GrupoOpcaoModular.IsPrimaryKey = False
				colvarFk_GrupoOpcaoModular.IsForeignKey = True
				colvarFk_GrupoOpcaoModular.IsReadOnly = False
				colvarFk_GrupoOpcaoModular.ForeignKeyTableName = "D_GrupoOpcaoModular"
				schema.Columns.Add(colvarFk_GrupoOpcaoModular)

				' Index 4, a foreign key whose target is spelled D_Moduloes. The string must match
				' the database name exactly as written.
				Dim colvarFk_Modulo As New TableSchema.TableColumn(schema)
				colvarFk_Modulo.ColumnName = "FK_Modulo"
				colvarFk_Modulo.DataType = DbType.Int32
				colvarFk_Modulo.MaxLength = 0
				colvarFk_Modulo.AutoIncrement = False
				colvarFk_Modulo.IsNullable = True
				colvarFk_Modulo.IsPrimaryKey = False
				colvarFk_Modulo.IsForeignKey = True
				colvarFk_Modulo.IsReadOnly = False
				colvarFk_Modulo.ForeignKeyTableName = "D_Moduloes"
				schema.Columns.Add(colvarFk_Modulo)

				' Index 5, a foreign key to D_Professor.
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

				' Index 6, a foreign key to H_Sala, which carries the same H_ prefix as this
				' table; the other references point to D_ tables.
				Dim colvarFk_Sala As New TableSchema.TableColumn(schema)
				colvarFk_Sala.ColumnName = "FK_Sala"
				colvarFk_Sala.DataType = DbType.Int32
				colvarFk_Sala.MaxLength = 0
				colvarFk_Sala.AutoIncrement = False
				colvarFk_Sala.IsNullable = True
				colvarFk_Sala.IsPrimaryKey = False
				colvarFk_Sala.IsForeignKey = True
				colvarFk_Sala.IsReadOnly = False
				colvarFk_Sala.ForeignKeyTableName = "H_Sala"
				schema.Columns.Add(colvarFk_Sala)

				' Index 7, the last foreign key, referencing D_Turma.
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

				' Index 8, a nullable String with no foreign key.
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

				' Index 9, stored as a String rather than a time type, so any parsing or ordering
				' of these values has to happen outside this class.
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

				' Index 10, also a String. Nothing in the schema or in the properties checks it
				' against HoraInicio.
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

				' Index 11, the last column: a nullable Int32 that is not a foreign key.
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

				' BaseSchema is assigned before the provider registration; from this point Schema
				' and the typed column properties use this instance.
				BaseSchema = schema
				' Registers the same schema object with the named provider under
				' "H_HorarioModulo", so lookups through the provider see this column list.
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("H_HorarioModulo", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a new Query over this table on every call. It goes through Schema, so it also
		''' works when no instance exists yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Primary key accessor. It reads a plain Integer rather than Nullable(Of Integer),
		''' matching the only non-nullable column. The XML attribute uses the property casing, not
		''' the database name "PK_HorarioModulos".
		''' </summary>
		<XmlAttribute("Pk_HorarioModulos")> _
		Public Property Pk_HorarioModulos() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_HorarioModulos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_HorarioModulos, value)
			End Set
		End Property

		''' <summary>
		''' String columns skip the NULL-to-default substitution that the Integer properties apply;
		''' whatever GetColumnValue returns is handed back unchanged.
		''' </summary>
		<XmlAttribute("Dia")> _
		Public Property Dia() As String
			Get
				Return GetColumnValue(Of String)(Columns.Dia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Dia, value)
			End Set
		End Property

		''' <summary>
		''' A NULL in the column is read as 0, so 0 cannot distinguish "no reference" from a real
		''' key of 0; Fk_ActividadeNaoLectivaHasValue gives that answer. The setter always writes an
		''' Integer, so it cannot put NULL back.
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

		''' <summary>
		''' Companion flag, left out of XML. Reading it reports whether the column is non-NULL.
		''' Writing False stores NULL. Writing True stores 0 only if the column is currently NULL,
		''' so a stored 42 stays 42.
		''' </summary>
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
		''' Same NULL-to-0 reading as the other foreign keys; assigning any Integer, including 0,
		''' makes the column non-NULL.
		''' </summary>
		<XmlAttribute("Fk_GrupoOpcaoModular")> _
		Public Property Fk_GrupoOpcaoModular() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoModular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_GrupoOpcaoModular, value)
			End Set
		End Property

		''' <summary>
		''' Setting this to True on a NULL column stores 0, which Fk_GrupoOpcaoModular then returns.
		''' Setting it to False is the way back to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_GrupoOpcaoModularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoModular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoModular)
				If Not value Then
					SetColumnValue(Columns.Fk_GrupoOpcaoModular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_GrupoOpcaoModular, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads NULL as 0; use Fk_ModuloHasValue before treating 0 as a real D_Moduloes key.
		''' </summary>
		<XmlAttribute("Fk_Modulo")> _
		Public Property Fk_Modulo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Modulo, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL column writes 0; False always writes NULL, whatever was stored before.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo)
				If Not value Then
					SetColumnValue(Columns.Fk_Modulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Modulo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same mapping: NULL in, 0 out; the setter cannot clear the column.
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
		''' The only way through this class to clear FK_Professor is to set this flag to False.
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
		''' NULL is returned as 0, exactly as for the other H_Sala-independent keys above.
		''' </summary>
		<XmlAttribute("Fk_Sala")> _
		Public Property Fk_Sala() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sala)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Sala, value)
			End Set
		End Property

		''' <summary>
		''' Setting True keeps any existing room value and only fills NULL with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SalaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sala) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sala)
				If Not value Then
					SetColumnValue(Columns.Fk_Sala, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Sala, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads NULL as 0; the setter always stores a concrete Integer.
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
		''' Flag for FK_Turma: reading shows whether it is NULL, writing False clears it, and
		''' writing True fills only a NULL with 0.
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
		''' String column; no substitution is applied to NULL.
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
		''' Returned exactly as stored; because it is text, any time format is set by whoever writes
		''' it.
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
		''' Text like HoraInicio; the two are not compared or validated here.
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
		''' Not a foreign key, but it follows the same rule: NULL is read as 0, and
		''' NumeroTurnoHasValue tells the two apart.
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

		''' <summary>
		''' Writing True on a NULL NumeroTurno stores 0; writing False stores NULL.
		''' </summary>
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
		''' The typed accessors pick Schema.Columns by position. Those positions come from the Add
		''' order in GetTableSchema, so inserting or moving a column there shifts every index after
		''' it.
		''' </summary>
		Public Shared ReadOnly Property Pk_HorarioModulosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ActividadeNaoLectivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_GrupoOpcaoModularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SalaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property GrupoApoioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroTurnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name constants passed to GetColumnValue and SetColumnValue. The values
		''' are database names, such as "FK_Sala", whose casing differs from the property names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure must declare at least one instance member. Every other member here is
			''' Shared, so this field satisfies that rule.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_HorarioModulos As String = "PK_HorarioModulos"
			Public Shared Dia As String = "Dia"
			Public Shared Fk_ActividadeNaoLectiva As String = "FK_ActividadeNaoLectiva"
			Public Shared Fk_GrupoOpcaoModular As String = "FK_GrupoOpcaoModular"
			Public Shared Fk_Modulo As String = "FK_Modulo"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_Sala As String = "FK_Sala"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared GrupoApoio As String = "GrupoApoio"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared NumeroTurno As String = "NumeroTurno"
		End Structure
#End Region
	End Class
End Namespace
