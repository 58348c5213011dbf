Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_AlunosDisciplinaProfessor table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AlunosDisciplinaProfessor
		Inherits ActiveRecord(Of AlunosDisciplinaProfessor)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved row. The schema is built before SetDefaults runs, and MarkNew comes
		''' last so a save performs an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor skips SetDefaults. True applies the database-side defaults; False
		''' leaves every column unset. Either way the row is marked new.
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
		''' Fetches the row whose primary key matches keyID. The row is not marked new, so it stays
		''' tied to the loaded record.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. Pass a name from the Columns structure, such as
		''' Columns.Fk_Professor, so that it matches the schema's ColumnName.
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
		''' Builds the schema on first use when no instance has been created yet. Every shared
		''' member that reads columns goes through here.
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
		''' Runs its body only while IsSchemaInitialized is false, so the five columns are described
		''' and registered once. Their Add order defines the indexes used below: 0 for the key, 1
		''' for Alunos, 2 for AnoLetivo, 3 for FK_Disciplina and 4 for FK_Professor.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_AlunosDisciplinaProfessor", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_AlunosDisciplinaProfessor As New TableSchema.TableColumn(schema)
				colvarPk_AlunosDisciplinaProfessor.ColumnName = "PK_AlunosDisciplinaProfessor"
				colvarPk_AlunosDisciplinaProfessor.DataType = DbType.Int32
				colvarPk_AlunosDisciplinaProfessor.MaxLength = 0
				colvarPk_AlunosDisciplinaProfessor.AutoIncrement = True
				colvarPk_AlunosDisciplinaProfessor.IsNullable = False
				colvarPk_AlunosDisciplinaProfessor.IsPrimaryKey = True
				colvarPk_AlunosDisciplinaProfessor.IsForeignKey = False
				colvarPk_AlunosDisciplinaProfessor.IsReadOnly = False
				schema.Columns.Add(colvarPk_AlunosDisciplinaProfessor)

				' Alunos is the only string column in this table; the other four are Int32.
				Dim colvarAlunos As New TableSchema.TableColumn(schema)
				colvarAlunos.ColumnName = "Alunos"
				colvarAlunos.DataType = DbType.String
				colvarAlunos.MaxLength = 0
				colvarAlunos.AutoIncrement = False
				colvarAlunos.IsNullable = True
				colvarAlunos.IsPrimaryKey = False
				colvarAlunos.IsForeignKey = False
				colvarAlunos.IsReadOnly = False
				schema.Columns.Add(colvarAlunos)

				Dim colvarAnoLetivo As New TableSchema.TableColumn(schema)
				colvarAnoLetivo.ColumnName = "AnoLetivo"
				colvarAnoLetivo.DataType = DbType.Int32
				colvarAnoLetivo.MaxLength = 0
				colvarAnoLetivo.AutoIncrement = False
				colvarAnoLetivo.IsNullable = True
				colvarAnoLetivo.IsPrimaryKey = False
				colvarAnoLetivo.IsForeignKey = False
				colvarAnoLetivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLetivo)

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

				' Stores the finished description as the shared base schema and registers it with
				' the provider under the M_AlunosDisciplinaProfessor name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_AlunosDisciplinaProfessor", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema, so a query can be created before any record object exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_AlunosDisciplinaProfessor")> _
		Public Property Pk_AlunosDisciplinaProfessor() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_AlunosDisciplinaProfessor)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AlunosDisciplinaProfessor, value)
			End Set
		End Property

		''' <summary>
		''' Unlike the integer properties, there is no substitution here for a null column. The
		''' getter hands back whatever GetColumnValue returns for a string.
		''' </summary>
		<XmlAttribute("Alunos")> _
		Public Property Alunos() As String
			Get
				Return GetColumnValue(Of String)(Columns.Alunos)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Alunos, value)
			End Set
		End Property

		<XmlAttribute("AnoLetivo")> _
		Public Property AnoLetivo() As Integer
			Get
				' A null AnoLetivo reads as 0, the same as a stored 0. Use AnoLetivoHasValue when
				' the difference matters, for example to tell a row with no school year from one
				' holding 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLetivo, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. False sets the column to null. True replaces null with 0 but
		''' keeps an existing value, so 2023 stays 2023.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLetivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If Not value Then
					SetColumnValue(Columns.AnoLetivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLetivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' Null maps to 0 here, so Fk_Disciplina = 0 also covers rows with no discipline
				' set. Fk_DisciplinaHasValue separates the two cases.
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
		''' Only the False branch and the null-to-0 branch write anything. Setting True on a row
		''' already holding a value is a no-op.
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

		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				' Null maps to 0 here, and the XML attribute is written from this result, so a
				' null professor is serialized as 0.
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
		''' False clears the column to null. True seeds a null column with 0 and otherwise leaves
		''' the value unchanged.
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
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each accessor here returns Schema.Columns by fixed index, so the indexes must follow the
		''' Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_AlunosDisciplinaProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AlunosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The instance field x exists because a VB structure needs at least one instance member.
		''' The shared strings must match the ColumnName values in GetTableSchema, including the
		''' PK_/FK_ casing.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_AlunosDisciplinaProfessor As String = "PK_AlunosDisciplinaProfessor"
			Public Shared Alunos As String = "Alunos"
			Public Shared AnoLetivo As String = "AnoLetivo"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_Professor As String = "FK_Professor"
		End Structure
#End Region
	End Class
End Namespace
