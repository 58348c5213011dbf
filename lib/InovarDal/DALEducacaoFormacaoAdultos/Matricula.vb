Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALEducacaoFormacaoAdultos
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Matricula table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Matricula
		Inherits ActiveRecord(Of Matricula)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built first, then SetDefaults fills the column
		''' defaults, and MarkNew last flags the instance as new rather than loaded.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. With
		''' useDatabaseDefaults True, ForceDefaults supplies the defaults. With False, no defaults
		''' are applied at all. In both cases the record still ends up marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps SetDefaults so the parameterless and both loading constructors apply defaults
		''' through one call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Builds the schema and applies defaults before LoadByKey fetches the row whose
		''' PK_Matricula matches keyID. MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. columnName should be one of the names held in Columns, for example
		''' Columns.Fk_Turma, so that it matches a column added in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Each constructor calls this first, so the column list exists before defaults, loads or
		''' property accesses use it.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema lazily, so shared members such as the typed column accessors
				' and CreateQuery work before any instance has been created.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The build runs only while IsSchemaInitialized reports False. Columns are added in a
			' fixed order: PK_Matricula, FK_Aluno, FK_Turma, FK_Situacao. The typed column
			' accessors below depend on that order because they read by index.
			If Not IsSchemaInitialized Then
				' The provider name "SubSonicProviderEFA" here must match the one used for
				' AddSchema at the end of this method, so both refer to the same provider.
				Dim schema As New TableSchema.Table("M_Matricula", TableType.Table, DataService.GetInstance("SubSonicProviderEFA"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Matricula As New TableSchema.TableColumn(schema)
				colvarPk_Matricula.ColumnName = "PK_Matricula"
				colvarPk_Matricula.DataType = DbType.Int32
				colvarPk_Matricula.MaxLength = 0
				' PK_Matricula is auto-increment and not nullable, so its value for a new row
				' comes from the database.
				colvarPk_Matricula.AutoIncrement = True
				colvarPk_Matricula.IsNullable = False
				colvarPk_Matricula.IsPrimaryKey = True
				colvarPk_Matricula.IsForeignKey = False
				colvarPk_Matricula.IsReadOnly = False
				schema.Columns.Add(colvarPk_Matricula)

				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = True
				colvarFk_Aluno.IsReadOnly = False
				colvarFk_Aluno.ForeignKeyTableName = "E_Aluno"
				schema.Columns.Add(colvarFk_Aluno)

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

				' FK_Situacao is nullable like the other two integers, but IsForeignKey is False
				' and no ForeignKeyTableName is set. The schema therefore records no referenced
				' table for it.
				Dim colvarFk_Situacao As New TableSchema.TableColumn(schema)
				colvarFk_Situacao.ColumnName = "FK_Situacao"
				colvarFk_Situacao.DataType = DbType.Int32
				colvarFk_Situacao.MaxLength = 0
				colvarFk_Situacao.AutoIncrement = False
				colvarFk_Situacao.IsNullable = True
				colvarFk_Situacao.IsPrimaryKey = False
				colvarFk_Situacao.IsForeignKey = False
				colvarFk_Situacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_Situacao)

				' Assigning BaseSchema is what lets the Schema property skip rebuilding. The
				' schema is also registered with the provider under its table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEFA").AddSchema("M_Matricula", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema, so building a query also builds the schema if it does not exist yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Matricula")> _
		Public Property Pk_Matricula() As Integer
			Get
				' The key column is not nullable, so it is read straight as Integer with no null
				' check.
				Return GetColumnValue(Of Integer)(Columns.Pk_Matricula)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Matricula, value)
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' A null FK_Aluno reads as 0, so a stored 0 and a missing value look the same
				' here. Fk_AlunoHasValue is the way to tell them apart.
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
		''' This flag is not serialized to XML. Setting it False writes null. Setting it True writes
		''' 0 only when the column is null, so an existing value such as 17 is kept.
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

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' Follows the same null-to-0 rule as Fk_Aluno. Use Fk_TurmaHasValue to detect a
				' null column.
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

		<XmlAttribute("Fk_Situacao")> _
		Public Property Fk_Situacao() As Integer
			Get
				' A null FK_Situacao also reads as 0. Fk_SituacaoHasValue reports whether the
				' column holds a value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Situacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Situacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SituacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Situacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Situacao)
				If Not value Then
					SetColumnValue(Columns.Fk_Situacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Situacao, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is valid only because PK_Matricula is the first column added in GetTableSchema.
		''' If the Add calls are reordered, every index below must change with them.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SituacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The shared strings are the column names passed to GetColumnValue and SetColumnValue. The
		''' instance field x is there because a Visual Basic structure must declare at least one
		''' instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Matricula As String = "PK_Matricula"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Fk_Situacao As String = "FK_Situacao"
		End Structure
#End Region
	End Class
End Namespace
