Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_AlunosProfessorDisciplinasSalaDeEstudos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AlunosProfessorDisciplinasSalaDeEstudo
		Inherits ActiveRecord(Of AlunosProfessorDisciplinasSalaDeEstudo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved row. The schema is set up before defaults are applied, and
		''' MarkNew comes last so that a save inserts.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. True applies the database defaults in its place; False
		''' leaves the columns unset before the row is marked new.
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
		''' Loads an existing row by key and does not mark it new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by the named column and value. The name should come from the Columns structure so
		''' that it matches the schema.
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
		''' Lazily creates and registers the schema, so shared callers work even before any instance
		''' exists.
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
		''' Guarded by IsSchemaInitialized, so the description is built and registered only once.
		''' The five Add calls fix the positions read by the Typed Columns accessors: 0 is the key,
		''' 1 is FK_ProfessorDisciplinasSalaDeEstudo, 2 is FK_Aluno, 3 is DataInicio and 4 is
		''' DataTermo.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name ends in "Estudos" while the class and key column use "Estudo".
				' This string must match the database table, and the same string is used again
				' when registering the schema.
				Dim schema As New TableSchema.Table("M_AlunosProfessorDisciplinasSalaDeEstudos", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_AlunosProfessorDisciplinasSalaDeEstudo As New TableSchema.TableColumn(schema)
				colvarPk_AlunosProfessorDisciplinasSalaDeEstudo.ColumnName = "PK_AlunosProfessorDisciplinasSalaDeEstudo"
				colvarPk_AlunosProfessorDisciplinasSalaDeEstudo.DataType = DbType.Int32
				colvarPk_AlunosProfessorDisciplinasSalaDeEstudo.MaxLength = 0
				colvarPk_AlunosProfessorDisciplinasSalaDeEstudo.AutoIncrement = True
				colvarPk_AlunosProfessorDisciplinasSalaDeEstudo.IsNullable = False
				colvarPk_AlunosProfessorDisciplinasSalaDeEstudo.IsPrimaryKey = True
				colvarPk_AlunosProfessorDisciplinasSalaDeEstudo.IsForeignKey = False
				colvarPk_AlunosProfessorDisciplinasSalaDeEstudo.IsReadOnly = False
				schema.Columns.Add(colvarPk_AlunosProfessorDisciplinasSalaDeEstudo)

				Dim colvarFk_ProfessorDisciplinasSalaDeEstudo As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorDisciplinasSalaDeEstudo.ColumnName = "FK_ProfessorDisciplinasSalaDeEstudo"
				colvarFk_ProfessorDisciplinasSalaDeEstudo.DataType = DbType.Int32
				colvarFk_ProfessorDisciplinasSalaDeEstudo.MaxLength = 0
				colvarFk_ProfessorDisciplinasSalaDeEstudo.AutoIncrement = False
				colvarFk_ProfessorDisciplinasSalaDeEstudo.IsNullable = True
				colvarFk_ProfessorDisciplinasSalaDeEstudo.IsPrimaryKey = False
				colvarFk_ProfessorDisciplinasSalaDeEstudo.IsForeignKey = False
				colvarFk_ProfessorDisciplinasSalaDeEstudo.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorDisciplinasSalaDeEstudo)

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

				' DataInicio and DataTermo are the only DateTime columns, and both are nullable,
				' so each gets the 1900-01-01 substitution in its property below.
				Dim colvarDataInicio As New TableSchema.TableColumn(schema)
				colvarDataInicio.ColumnName = "DataInicio"
				colvarDataInicio.DataType = DbType.DateTime
				colvarDataInicio.MaxLength = 0
				colvarDataInicio.AutoIncrement = False
				colvarDataInicio.IsNullable = True
				colvarDataInicio.IsPrimaryKey = False
				colvarDataInicio.IsForeignKey = False
				colvarDataInicio.IsReadOnly = False
				schema.Columns.Add(colvarDataInicio)

				Dim colvarDataTermo As New TableSchema.TableColumn(schema)
				colvarDataTermo.ColumnName = "DataTermo"
				colvarDataTermo.DataType = DbType.DateTime
				colvarDataTermo.MaxLength = 0
				colvarDataTermo.AutoIncrement = False
				colvarDataTermo.IsNullable = True
				colvarDataTermo.IsPrimaryKey = False
				colvarDataTermo.IsForeignKey = False
				colvarDataTermo.IsReadOnly = False
				schema.Columns.Add(colvarDataTermo)

				' Saves the description as the shared base schema and registers it with the
				' provider under the same table name used at construction.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_AlunosProfessorDisciplinasSalaDeEstudos", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so the table is built before the query if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_AlunosProfessorDisciplinasSalaDeEstudo")> _
		Public Property Pk_AlunosProfessorDisciplinasSalaDeEstudo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_AlunosProfessorDisciplinasSalaDeEstudo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AlunosProfessorDisciplinasSalaDeEstudo, value)
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorDisciplinasSalaDeEstudo")> _
		Public Property Fk_ProfessorDisciplinasSalaDeEstudo() As Integer
			Get
				' Returns 0 for a null column, so callers cannot tell "no link" from a stored 0
				' without Fk_ProfessorDisciplinasSalaDeEstudoHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDisciplinasSalaDeEstudo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorDisciplinasSalaDeEstudo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorDisciplinasSalaDeEstudoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDisciplinasSalaDeEstudo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes 0 only when the column is currently null, so an
				' existing value such as 15 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDisciplinasSalaDeEstudo)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorDisciplinasSalaDeEstudo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorDisciplinasSalaDeEstudo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' Null reads as 0. The XML attribute gets this result, so a null student is
				' written as 0.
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
				' Same rule as the other flags: False clears to null, and True fills a null with 0
				' and leaves a set value untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataInicio")> _
		Public Property DataInicio() As DateTime
			Get
				' A null start date reads as 1 January 1900 rather than DateTime.MinValue. Any
				' date equal to 1900-01-01 is therefore ambiguous, and DataInicioHasValue is the
				' reliable test.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataInicio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataInicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column stores 1900-01-01, the same value the getter
				' reports for null. A date that is already set, for example 15 September, is kept;
				' setting False clears it to null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio)
				If Not value Then
					SetColumnValue(Columns.DataInicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataInicio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataTermo")> _
		Public Property DataTermo() As DateTime
			Get
				' Mirrors DataInicio: a null end date is reported as 1900-01-01. Any comparison
				' against DataTermo, such as checking whether a period has ended, sees that date
				' for rows with no end set unless DataTermoHasValue is checked first.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataTermo)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataTermo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataTermoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataTermo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the end date to null. True on a null column stores 1900-01-01, and
				' an existing end date is not changed.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataTermo)
				If Not value Then
					SetColumnValue(Columns.DataTermo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataTermo, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position-based lookups, so these must follow the Add order in GetTableSchema.
		''' DataTermoColumn, for example, relies on DataTermo being the fifth column added, at index
		''' 4.
		''' </summary>
		Public Shared ReadOnly Property Pk_AlunosProfessorDisciplinasSalaDeEstudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorDisciplinasSalaDeEstudoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The field x satisfies VB's rule that a structure needs an instance member. The shared
		''' strings are the exact database column names, PK_/FK_ casing included, and are used by
		''' every property getter and setter.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_AlunosProfessorDisciplinasSalaDeEstudo As String = "PK_AlunosProfessorDisciplinasSalaDeEstudo"
			Public Shared Fk_ProfessorDisciplinasSalaDeEstudo As String = "FK_ProfessorDisciplinasSalaDeEstudo"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared DataInicio As String = "DataInicio"
			Public Shared DataTermo As String = "DataTermo"
		End Structure
#End Region
	End Class
End Namespace
