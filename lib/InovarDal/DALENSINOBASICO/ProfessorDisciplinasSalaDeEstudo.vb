Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProfessorDisciplinasSalaDeEstudos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorDisciplinasSalaDeEstudo
		Inherits ActiveRecord(Of ProfessorDisciplinasSalaDeEstudo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a fresh, unsaved record. SetSQLProps runs first so BaseSchema is set before
		''' SetDefaults applies defaults, and MarkNew then flags the row as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. With
		''' useDatabaseDefaults False no defaults are applied at all, and with True only
		''' ForceDefaults runs before MarkNew.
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
		''' Loads an existing row by its primary key. MarkNew is not called, so the record's state
		''' comes from LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose column, named as in the Columns structure, equals columnValue.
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
		''' <summary>
		''' Lazily builds the table description on first access. This lets static callers such as
		''' CreateQuery and the typed column properties work before any instance exists.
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
		''' Builds the column list only while IsSchemaInitialized is False, stores it in BaseSchema
		''' and registers it under the same provider name used to create it. The order of the Add
		''' calls fixes the indexes read by the typed column properties:
		''' PK_ProfessorDisciplinasSalaDeEstudo at 0, FK_DisciplinasSalaDeEstudo at 1 and
		''' FK_Professor at 2.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("P_ProfessorDisciplinasSalaDeEstudos", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The only non-nullable column. It is flagged as both primary key and
				' auto-incrementing.
				Dim colvarPk_ProfessorDisciplinasSalaDeEstudo As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorDisciplinasSalaDeEstudo.ColumnName = "PK_ProfessorDisciplinasSalaDeEstudo"
				colvarPk_ProfessorDisciplinasSalaDeEstudo.DataType = DbType.Int32
				colvarPk_ProfessorDisciplinasSalaDeEstudo.MaxLength = 0
				colvarPk_ProfessorDisciplinasSalaDeEstudo.AutoIncrement = True
				colvarPk_ProfessorDisciplinasSalaDeEstudo.IsNullable = False
				colvarPk_ProfessorDisciplinasSalaDeEstudo.IsPrimaryKey = True
				colvarPk_ProfessorDisciplinasSalaDeEstudo.IsForeignKey = False
				colvarPk_ProfessorDisciplinasSalaDeEstudo.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorDisciplinasSalaDeEstudo)

				' Both FK-named columns are nullable and have IsForeignKey False, so the schema
				' declares no relationship for them.
				Dim colvarFk_DisciplinasSalaDeEstudo As New TableSchema.TableColumn(schema)
				colvarFk_DisciplinasSalaDeEstudo.ColumnName = "FK_DisciplinasSalaDeEstudo"
				colvarFk_DisciplinasSalaDeEstudo.DataType = DbType.Int32
				colvarFk_DisciplinasSalaDeEstudo.MaxLength = 0
				colvarFk_DisciplinasSalaDeEstudo.AutoIncrement = False
				colvarFk_DisciplinasSalaDeEstudo.IsNullable = True
				colvarFk_DisciplinasSalaDeEstudo.IsPrimaryKey = False
				colvarFk_DisciplinasSalaDeEstudo.IsForeignKey = False
				colvarFk_DisciplinasSalaDeEstudo.IsReadOnly = False
				schema.Columns.Add(colvarFk_DisciplinasSalaDeEstudo)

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

				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_ProfessorDisciplinasSalaDeEstudos", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ProfessorDisciplinasSalaDeEstudo")> _
		Public Property Pk_ProfessorDisciplinasSalaDeEstudo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorDisciplinasSalaDeEstudo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorDisciplinasSalaDeEstudo, value)
			End Set
		End Property

		<XmlAttribute("Fk_DisciplinasSalaDeEstudo")> _
		Public Property Fk_DisciplinasSalaDeEstudo() As Integer
			Get
				' A database null reads back as 0, the same as a stored 0. Use
				' Fk_DisciplinasSalaDeEstudoHasValue to tell the two apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinasSalaDeEstudo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DisciplinasSalaDeEstudo, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so serialized output carries only the value attribute, which shows 0
		''' for null. Setting False stores null. Setting True on a null column stores 0, so the
		''' getter then returns 0 with HasValue True. Setting True on a column that already holds a
		''' value leaves it unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DisciplinasSalaDeEstudoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinasSalaDeEstudo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinasSalaDeEstudo)
				If Not value Then
					SetColumnValue(Columns.Fk_DisciplinasSalaDeEstudo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DisciplinasSalaDeEstudo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				' Uses the same null-to-0 mapping as Fk_DisciplinasSalaDeEstudo.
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
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Lookup is by position, so reordering the Add calls in GetTableSchema would make these
		''' properties return the wrong column.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorDisciplinasSalaDeEstudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinasSalaDeEstudoColumn() As TableSchema.TableColumn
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
		''' Shared String fields hold the exact database column names used by every property
		''' accessor. They are not constants, so assigning to one changes the column that accessors
		''' read and write.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance field, and this one only
			''' satisfies that rule.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ProfessorDisciplinasSalaDeEstudo As String = "PK_ProfessorDisciplinasSalaDeEstudo"
			Public Shared Fk_DisciplinasSalaDeEstudo As String = "FK_DisciplinasSalaDeEstudo"
			Public Shared Fk_Professor As String = "FK_Professor"
		End Structure
#End Region
	End Class
End Namespace
