Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProfessorAgenda table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorAgenda
		Inherits ActiveRecord(Of ProfessorAgenda)

#Region ".ctors and Default Settings"
		''' <summary>
		''' SetSQLProps builds the ten-column schema before SetDefaults runs. MarkNew then makes the
		''' next Save insert into P_ProfessorAgenda.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This path never calls SetDefaults. A True argument runs ForceDefaults instead, and False
		''' leaves the columns unset, so the nullable properties fall back to 0 or 1900-01-01 when
		''' read.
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
		''' Loads an agenda entry by PK_ProfessorAgenda and keeps it in the existing state, so edits
		''' followed by Save update that row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Use a Columns field for columnName; for example, Columns.Fk_Turma supplies the
		''' registered spelling FK_Turma.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' The schema is created lazily on first shared access, so CreateQuery and the
				' typed column accessors do not depend on a prior constructor call.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Because of this guard, the columns are built and registered only once per type,
			' however many instances are created.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("P_ProfessorAgenda", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The Add order fixes the positions read by the typed accessors: 0
				' PK_ProfessorAgenda, 1 CreatedOn, 2 Data, 3 Descricao, 4
				' FK_AnoLectivoTempoLectivo, 5 FK_Disciplina, 6 FK_Professor, 7 FK_Turma, 8
				' HoraInicio, 9 HoraTermo.
				Dim colvarPk_ProfessorAgenda As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorAgenda.ColumnName = "PK_ProfessorAgenda"
				colvarPk_ProfessorAgenda.DataType = DbType.Int32
				colvarPk_ProfessorAgenda.MaxLength = 0
				colvarPk_ProfessorAgenda.AutoIncrement = True
				colvarPk_ProfessorAgenda.IsNullable = False
				colvarPk_ProfessorAgenda.IsPrimaryKey = True
				colvarPk_ProfessorAgenda.IsForeignKey = False
				colvarPk_ProfessorAgenda.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorAgenda)

				' CreatedOn and Data are both nullable DateTime columns. Their properties
				' substitute 1900-01-01 when the value is missing.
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

				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 255
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				' Four foreign keys follow, each naming its referenced table. FK_Professor points
				' at P_Professor, the table described by the Professor class.
				Dim colvarFk_AnoLectivoTempoLectivo As New TableSchema.TableColumn(schema)
				colvarFk_AnoLectivoTempoLectivo.ColumnName = "FK_AnoLectivoTempoLectivo"
				colvarFk_AnoLectivoTempoLectivo.DataType = DbType.Int32
				colvarFk_AnoLectivoTempoLectivo.MaxLength = 0
				colvarFk_AnoLectivoTempoLectivo.AutoIncrement = False
				colvarFk_AnoLectivoTempoLectivo.IsNullable = True
				colvarFk_AnoLectivoTempoLectivo.IsPrimaryKey = False
				colvarFk_AnoLectivoTempoLectivo.IsForeignKey = True
				colvarFk_AnoLectivoTempoLectivo.IsReadOnly = False
				colvarFk_AnoLectivoTempoLectivo.ForeignKeyTableName = "D_AnoLectivoTempoLectivo"
				schema.Columns.Add(colvarFk_AnoLectivoTempoLectivo)

				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = True
				colvarFk_Disciplina.IsReadOnly = False
				colvarFk_Disciplina.ForeignKeyTableName = "C_Disciplina"
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = True
				colvarFk_Professor.IsReadOnly = False
				colvarFk_Professor.ForeignKeyTableName = "P_Professor"
				schema.Columns.Add(colvarFk_Professor)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = True
				colvarFk_Turma.IsReadOnly = False
				colvarFk_Turma.ForeignKeyTableName = "M_Turma"
				schema.Columns.Add(colvarFk_Turma)

				' HoraInicio and HoraTermo are stored as strings of up to 50 characters, so any
				' ordering on them compares text. For example, "10:00" sorts before "9:00" because
				' '1' is less than '9'.
				Dim colvarHoraInicio As New TableSchema.TableColumn(schema)
				colvarHoraInicio.ColumnName = "HoraInicio"
				colvarHoraInicio.DataType = DbType.String
				colvarHoraInicio.MaxLength = 50
				colvarHoraInicio.AutoIncrement = False
				colvarHoraInicio.IsNullable = True
				colvarHoraInicio.IsPrimaryKey = False
				colvarHoraInicio.IsForeignKey = False
				colvarHoraInicio.IsReadOnly = False
				schema.Columns.Add(colvarHoraInicio)

				Dim colvarHoraTermo As New TableSchema.TableColumn(schema)
				colvarHoraTermo.ColumnName = "HoraTermo"
				colvarHoraTermo.DataType = DbType.String
				colvarHoraTermo.MaxLength = 50
				colvarHoraTermo.AutoIncrement = False
				colvarHoraTermo.IsNullable = True
				colvarHoraTermo.IsPrimaryKey = False
				colvarHoraTermo.IsForeignKey = False
				colvarHoraTermo.IsReadOnly = False
				schema.Columns.Add(colvarHoraTermo)

				BaseSchema = schema
				' Registered under P_ProfessorAgenda, matching the table name the schema was
				' constructed with.
				DataService.Providers("SubSonicProvider").AddSchema("P_ProfessorAgenda", schema)
			End If
		End Sub

		''' <summary>
		''' A query built here targets the cached schema and triggers the first build if nothing has
		''' touched the type yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ProfessorAgenda")> _
		Public Property Pk_ProfessorAgenda() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorAgenda)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorAgenda, value)
			End Set
		End Property

		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				' A NULL CreatedOn reads as midnight on 1900-01-01, which cannot be told apart
				' from a stored value of that date without CreatedOnHasValue.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Assigning always stores a concrete DateTime. Clearing the column back to NULL is
				' done through CreatedOnHasValue = False.
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps the presence flag out of XML output, so a NULL CreatedOn serializes as
		''' the 1900-01-01 fallback.
		''' </summary>
		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 1900-01-01 only when the column is NULL, so an
				' existing date is kept. After setting True on a NULL column, CreatedOn reads
				' 1900-01-01 and CreatedOnHasValue reads True.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' Data uses the same fallback as CreatedOn: NULL reads as 1900-01-01.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears Data to NULL. True seeds 1900-01-01 only when no date is stored.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("Fk_AnoLectivoTempoLectivo")> _
		Public Property Fk_AnoLectivoTempoLectivo() As Integer
			Get
				' NULL reads as 0. Callers that must distinguish "no school-year link" from the
				' key 0 should use Fk_AnoLectivoTempoLectivoHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoLectivoTempoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AnoLectivoTempoLectivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AnoLectivoTempoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoLectivoTempoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True stores 0 only if the column is currently NULL and
				' otherwise leaves the existing key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoLectivoTempoLectivo)
				If Not value Then
					SetColumnValue(Columns.Fk_AnoLectivoTempoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AnoLectivoTempoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' NULL maps to 0 here too, so 0 from this getter may mean either no discipline or
				' a stored 0.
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
				' False writes NULL, and True puts 0 into a NULL column while keeping any existing
				' key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				' For example, an entry with FK_Professor NULL reads Fk_Professor = 0 and
				' Fk_ProfessorHasValue = False. Assigning 12 makes them 12 and True.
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
				' Setting False on an entry holding 12 writes NULL, after which Fk_Professor reads
				' 0. Setting True again stores 0, not the old 12.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not value Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Professor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' NULL reads as 0; Fk_TurmaHasValue reports whether a class key is actually
				' stored.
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
				' False writes NULL. True fills in 0 only when the column is NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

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
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Every typed accessor indexes Schema.Columns by position, so it stays correct only while
		''' the Add order in GetTableSchema is unchanged.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorAgendaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoLectivoTempoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				' Index 9 is the last column added, so the schema holds ten entries, positions 0
				' to 9.
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member. x
			''' satisfies that, and the shared strings are the column names.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The values must match ColumnName in GetTableSchema exactly. The key fields differ in
			''' casing from their property names, for example PK_ProfessorAgenda and FK_Turma.
			''' </summary>
			Public Shared Pk_ProfessorAgenda As String = "PK_ProfessorAgenda"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared Data As String = "Data"
			Public Shared Descricao As String = "Descricao"
			Public Shared Fk_AnoLectivoTempoLectivo As String = "FK_AnoLectivoTempoLectivo"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
		End Structure
#End Region
	End Class
End Namespace
