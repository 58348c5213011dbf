Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProfessorCargaHoraria table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorCargaHorarium
		Inherits ActiveRecord(Of ProfessorCargaHorarium)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a new, unsaved record. The schema is set up before SetDefaults runs so that
		''' defaults are applied against the registered column list. MarkNew then flags the object
		''' as new, which SubSonic's Save treats as an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. Passing True
		''' applies ForceDefaults, and passing False leaves every column unset before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Sends SetDefaults through one place for the constructors that apply defaults: the
		''' parameterless one and the two loading ones.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose primary key equals keyID. The schema must be set up first because
		''' LoadByKey reads the key column from it. MarkNew is not called, so a loaded record is
		''' saved as an update.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. Pass a name from the Columns structure, such as
		''' Columns.Fk_Professor, so the name matches a column built in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property go through here. GetTableSchema's
		''' IsSchemaInitialized guard means the column list is built at most once per process,
		''' however many records are created.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Sets the schema up on first use when BaseSchema is still Nothing, so shared members such
		''' as the typed column properties work before any instance exists.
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
		''' The columns are added in a fixed order: key, CargaHoraria, FK_OfertaTurno, FK_Professor,
		''' FK_Turma, FK_Disciplina. The typed column properties below read them by position 0 to 5,
		''' so inserting or reordering a column here shifts every one of those lookups.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table lives in the dbo schema and is reached through the provider named
				' "SubSonicProvider". The same provider is used below to register the schema.
				Dim schema As New TableSchema.Table("P_ProfessorCargaHoraria", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is an auto-increment Int32 that cannot be null, so a new record gets its
				' value from the database on insert.
				Dim colvarPk_ProfessorCargaHoraria As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorCargaHoraria.ColumnName = "PK_ProfessorCargaHoraria"
				colvarPk_ProfessorCargaHoraria.DataType = DbType.Int32
				colvarPk_ProfessorCargaHoraria.MaxLength = 0
				colvarPk_ProfessorCargaHoraria.AutoIncrement = True
				colvarPk_ProfessorCargaHoraria.IsNullable = False
				colvarPk_ProfessorCargaHoraria.IsPrimaryKey = True
				colvarPk_ProfessorCargaHoraria.IsForeignKey = False
				colvarPk_ProfessorCargaHoraria.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorCargaHoraria)

				' CargaHoraria is the only non-key value column. It is a nullable Double, which is
				' why its property has a HasValue companion.
				Dim colvarCargaHoraria As New TableSchema.TableColumn(schema)
				colvarCargaHoraria.ColumnName = "CargaHoraria"
				colvarCargaHoraria.DataType = DbType.Double
				colvarCargaHoraria.MaxLength = 0
				colvarCargaHoraria.AutoIncrement = False
				colvarCargaHoraria.IsNullable = True
				colvarCargaHoraria.IsPrimaryKey = False
				colvarCargaHoraria.IsForeignKey = False
				colvarCargaHoraria.IsReadOnly = False
				schema.Columns.Add(colvarCargaHoraria)

				' Each of the four foreign keys is a nullable Int32 and names the table it points
				' to. A row can exist with any of them unset.
				Dim colvarFk_OfertaTurno As New TableSchema.TableColumn(schema)
				colvarFk_OfertaTurno.ColumnName = "FK_OfertaTurno"
				colvarFk_OfertaTurno.DataType = DbType.Int32
				colvarFk_OfertaTurno.MaxLength = 0
				colvarFk_OfertaTurno.AutoIncrement = False
				colvarFk_OfertaTurno.IsNullable = True
				colvarFk_OfertaTurno.IsPrimaryKey = False
				colvarFk_OfertaTurno.IsForeignKey = True
				colvarFk_OfertaTurno.IsReadOnly = False
				colvarFk_OfertaTurno.ForeignKeyTableName = "M_OfertaTurno"
				schema.Columns.Add(colvarFk_OfertaTurno)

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

				' BaseSchema is assigned before the schema is added to the provider. Schema
				' returns BaseSchema, so a non-Nothing value there is what later calls receive.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("P_ProfessorCargaHoraria", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the Schema property, so calling CreateQuery first also triggers the schema
		''' build.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key column is not nullable, so it is read as a plain Integer with no null mapping.
		''' </summary>
		<XmlAttribute("Pk_ProfessorCargaHoraria")> _
		Public Property Pk_ProfessorCargaHoraria() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorCargaHoraria)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorCargaHoraria, value)
			End Set
		End Property

		''' <summary>
		''' A database null reads as 0, so a stored 0 and a missing value look the same here.
		''' CargaHorariaHasValue tells them apart.
		''' </summary>
		<XmlAttribute("CargaHoraria")> _
		Public Property CargaHoraria() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CargaHoraria)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.CargaHoraria, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes Nothing, so the column becomes null on save. Setting True writes 0
		''' only when the column is currently null. For example, an existing 12.5 stays 12.5, while
		''' a null becomes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property CargaHorariaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.CargaHoraria) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CargaHoraria)
				If Not value Then
					SetColumnValue(Columns.CargaHoraria, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CargaHoraria, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 mapping as CargaHoraria. A row with no FK_OfertaTurno reads as 0, which
		''' is not a valid auto-increment key, so check Fk_OfertaTurnoHasValue before using it as a
		''' link.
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
		''' Same rule as CargaHorariaHasValue: False clears the link to null, and True writes 0 only
		''' over a null.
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
		''' A null FK_Professor reads as 0. Fk_ProfessorHasValue separates that from a stored value.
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
		''' A null FK_Turma reads as 0. Fk_TurmaHasValue separates that from a stored value.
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
		''' A null FK_Disciplina reads as 0. Fk_DisciplinaHasValue separates that from a stored
		''' value.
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
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the first column added in GetTableSchema. Each property below uses the next
		''' index in that same order.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorCargaHorariaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CargaHorariaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaTurnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				' Index 5 is FK_Disciplina, the last column added.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names as strings. Every property getter and setter passes one
		''' of these to GetColumnValue or SetColumnValue, so each string must match the ColumnName
		''' given in GetTableSchema exactly, including case such as "PK_" and "FK_".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ProfessorCargaHoraria As String = "PK_ProfessorCargaHoraria"
			Public Shared CargaHoraria As String = "CargaHoraria"
			Public Shared Fk_OfertaTurno As String = "FK_OfertaTurno"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
		End Structure
#End Region
	End Class
End Namespace
