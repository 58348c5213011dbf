Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the H_HorarioProfessores table.
	''' </summary>
	<Serializable()> _
	Public Partial Class HorarioProfessore
		Inherits ActiveRecord(Of HorarioProfessore)

#Region ".ctors and Default Settings"
		''' <summary>
		''' GravaActualizacoesHorarioProfessores uses this constructor: it creates a new record,
		''' sets Fk_HorarioDatas and Fk_Professor, then calls Save with the user name, writing one
		''' row per distinct teacher of a cell.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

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
		''' Loads the row whose PK_HorarioProfessore equals keyID. The schema must already be built,
		''' because the key column is found through it.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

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
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Adds three columns in the order the typed properties index them: key 0, FK_HorarioDatas
		''' 1, FK_Professor 2. Changing this order changes what each typed property returns.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("H_HorarioProfessores", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_HorarioProfessore As New TableSchema.TableColumn(schema)
				colvarPk_HorarioProfessore.ColumnName = "PK_HorarioProfessore"
				colvarPk_HorarioProfessore.DataType = DbType.Int32
				colvarPk_HorarioProfessore.MaxLength = 0
				colvarPk_HorarioProfessore.AutoIncrement = True
				colvarPk_HorarioProfessore.IsNullable = False
				colvarPk_HorarioProfessore.IsPrimaryKey = True
				colvarPk_HorarioProfessore.IsForeignKey = False
				colvarPk_HorarioProfessore.IsReadOnly = False
				schema.Columns.Add(colvarPk_HorarioProfessore)

				' Holds the key of an H_HorarioDatas cell, but this schema declares it without
				' IsForeignKey or a referenced table, unlike FK_Professor. The services work on it
				' directly: ApagaDoHorario deletes a cell's rows by this column before deleting
				' the cell, and GetFKsProfessoresDasCelulasHorario groups teachers by it.
				Dim colvarFk_HorarioDatas As New TableSchema.TableColumn(schema)
				colvarFk_HorarioDatas.ColumnName = "FK_HorarioDatas"
				colvarFk_HorarioDatas.DataType = DbType.Int32
				colvarFk_HorarioDatas.MaxLength = 0
				colvarFk_HorarioDatas.AutoIncrement = False
				colvarFk_HorarioDatas.IsNullable = True
				colvarFk_HorarioDatas.IsPrimaryKey = False
				colvarFk_HorarioDatas.IsForeignKey = False
				colvarFk_HorarioDatas.IsReadOnly = False
				schema.Columns.Add(colvarFk_HorarioDatas)

				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = True
				colvarFk_Professor.IsReadOnly = False
				' Records P_Professor as the table this column refers to.
				colvarFk_Professor.ForeignKeyTableName = "P_Professor"
				schema.Columns.Add(colvarFk_Professor)

				BaseSchema = schema
				' Registers the schema with the provider under the table name; DB.Select and
				' DB.Delete in HorariosService reach the table through HorarioProfessore.Schema.
				DataService.Providers("SubSonicProvider").AddSchema("H_HorarioProfessores", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_HorarioProfessore")> _
		Public Property Pk_HorarioProfessore() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_HorarioProfessore)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_HorarioProfessore, value)
			End Set
		End Property

		<XmlAttribute("Fk_HorarioDatas")> _
		Public Property Fk_HorarioDatas() As Integer
			Get
				' A null reads as 0. GravaActualizacoesHorarioProfessores skips cell key 0, so it
				' never writes rows with 0 here itself.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HorarioDatas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_HorarioDatas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_HorarioDatasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HorarioDatas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HorarioDatas)
				If Not value Then
					SetColumnValue(Columns.Fk_HorarioDatas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_HorarioDatas, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				' A null reads as 0. GetFKsProfessoresDasCelulasHorario reads the raw row with 0
				' as its default, so a row whose teacher is null appears there as teacher 0 too.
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
				' Setting False clears the teacher to null. Setting True stores 0 only when the
				' column is currently null and leaves an existing teacher unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not value Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Professor, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_HorarioProfessoreColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_HorarioDatasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These names must equal the ColumnName values in GetTableSchema, because the properties
		''' and the queries in HorariosService refer to the columns by these strings.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present only because a Visual Basic structure needs at least one instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_HorarioProfessore As String = "PK_HorarioProfessore"
			Public Shared Fk_HorarioDatas As String = "FK_HorarioDatas"
			Public Shared Fk_Professor As String = "FK_Professor"
		End Structure
#End Region
	End Class
End Namespace
