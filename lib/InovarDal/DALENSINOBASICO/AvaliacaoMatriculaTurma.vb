Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_AvaliacaoMatriculaTurma table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AvaliacaoMatriculaTurma
		Inherits ActiveRecord(Of AvaliacaoMatriculaTurma)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new unsaved row. The schema is built before defaults so the column list
		''' exists, and MarkNew makes a later save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Only this overload can skip SetDefaults: False leaves the columns unset, while True
		''' applies ForceDefaults.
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
		''' Loads by PK_AvaliacaoMatriculaTurma. Because MarkNew is not called, the row's new or
		''' loaded state is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be a database name from Columns, such as "FK_Matricula". These names
		''' differ in casing from the property names.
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
		''' Builds the schema on demand whenever BaseSchema is Nothing, so static members work
		''' before any instance exists.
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
		''' Builds the four-column description when IsSchemaInitialized is false and registers it
		''' with the SubSonicProviderEnsinoBasico provider. The add order sets the accessor indexes:
		''' the key is 0, FK_AvaliacaoMatricula 1, FK_Matricula 2 and FK_Turma 3.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_AvaliacaoMatriculaTurma", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Only the key is non-nullable and auto-incremented; the three FK_ columns below
				' all allow NULL.
				Dim colvarPk_AvaliacaoMatriculaTurma As New TableSchema.TableColumn(schema)
				colvarPk_AvaliacaoMatriculaTurma.ColumnName = "PK_AvaliacaoMatriculaTurma"
				colvarPk_AvaliacaoMatriculaTurma.DataType = DbType.Int32
				colvarPk_AvaliacaoMatriculaTurma.MaxLength = 0
				colvarPk_AvaliacaoMatriculaTurma.AutoIncrement = True
				colvarPk_AvaliacaoMatriculaTurma.IsNullable = False
				colvarPk_AvaliacaoMatriculaTurma.IsPrimaryKey = True
				colvarPk_AvaliacaoMatriculaTurma.IsForeignKey = False
				colvarPk_AvaliacaoMatriculaTurma.IsReadOnly = False
				schema.Columns.Add(colvarPk_AvaliacaoMatriculaTurma)

				Dim colvarFk_AvaliacaoMatricula As New TableSchema.TableColumn(schema)
				colvarFk_AvaliacaoMatricula.ColumnName = "FK_AvaliacaoMatricula"
				colvarFk_AvaliacaoMatricula.DataType = DbType.Int32
				colvarFk_AvaliacaoMatricula.MaxLength = 0
				colvarFk_AvaliacaoMatricula.AutoIncrement = False
				colvarFk_AvaliacaoMatricula.IsNullable = True
				colvarFk_AvaliacaoMatricula.IsPrimaryKey = False
				colvarFk_AvaliacaoMatricula.IsForeignKey = False
				colvarFk_AvaliacaoMatricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_AvaliacaoMatricula)

				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				colvarFk_Matricula.IsForeignKey = False
				colvarFk_Matricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_Matricula)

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

				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_AvaliacaoMatriculaTurma", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer, matching the non-nullable key column.
		''' </summary>
		<XmlAttribute("Pk_AvaliacaoMatriculaTurma")> _
		Public Property Pk_AvaliacaoMatriculaTurma() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_AvaliacaoMatriculaTurma)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AvaliacaoMatriculaTurma, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, which cannot be told apart from a stored 0 except through
		''' Fk_AvaliacaoMatriculaHasValue.
		''' </summary>
		<XmlAttribute("Fk_AvaliacaoMatricula")> _
		Public Property Fk_AvaliacaoMatricula() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoMatricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AvaliacaoMatricula, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL. True writes 0 only if the column is NULL, so an existing value such
		''' as 15 is kept. The property is XmlIgnore, so XML output shows only the value, where a
		''' NULL appears as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AvaliacaoMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoMatricula)
				If Not value Then
					SetColumnValue(Columns.Fk_AvaliacaoMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AvaliacaoMatricula, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same NULL-to-0 mapping as Fk_AvaliacaoMatricula, applied to FK_Matricula.
		''' </summary>
		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula, value)
			End Set
		End Property

		''' <summary>
		''' Example: with FK_Matricula NULL, setting this True stores 0 and the getter then returns
		''' True; setting it False returns the column to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0; use Fk_TurmaHasValue to tell it apart from a stored 0.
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
		''' Follows the same rule as the other HasValue setters: False clears the column, and True
		''' fills in 0 only when the column is empty.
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
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These indexes must follow the add order in GetTableSchema. Each read goes through Schema
		''' and can trigger the lazy build.
		''' </summary>
		Public Shared ReadOnly Property Pk_AvaliacaoMatriculaTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AvaliacaoMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3, the last of the four columns added.
		''' </summary>
		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used as keys for GetColumnValue and SetColumnValue. The
		''' x field satisfies the Visual Basic rule that a structure have at least one instance
		''' member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_AvaliacaoMatriculaTurma As String = "PK_AvaliacaoMatriculaTurma"
			Public Shared Fk_AvaliacaoMatricula As String = "FK_AvaliacaoMatricula"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_Turma As String = "FK_Turma"
		End Structure
#End Region
	End Class
End Namespace
