Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_SintesesDisciplinaFinal table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SintesesDisciplinaFinal
		Inherits ActiveRecord(Of SintesesDisciplinaFinal)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record meant for insertion. The schema is ensured first because
		''' SetDefaults and any later column access read column definitions from it. MarkNew then
		''' flags the instance as new, so a save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Alternative blank-record constructor. When useDatabaseDefaults is True, the library's
		''' ForceDefaults fills the columns. When it is False, no defaults are applied at all,
		''' because InitSetDefaults is not called on this path. Either way, MarkNew flags the record
		''' as new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the constructors so that each defaulting path makes the same single
		''' SetDefaults call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value through LoadByKey, after the schema and
		''' defaults are in place. MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads through LoadByParam by matching one column to a value. columnName should be one of
		''' the Columns strings below, for example Columns.Fk_Aluno, so that it names a column
		''' defined in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point used by every constructor and by the Schema property. All the work is
		''' in GetTableSchema, which builds the definition at most once.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily when BaseSchema is still Nothing. This lets the shared
		''' typed-column properties and CreateQuery work before any instance has been constructed.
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
		''' Builds the column metadata for M_SintesesDisciplinaFinal in schema dbo, on the provider
		''' named SubSonicProviderEnsinoBasico. The IsSchemaInitialized guard turns repeat calls
		''' into no-ops, so constructing many records neither rebuilds nor re-registers the
		''' definition.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_SintesesDisciplinaFinal", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key: it is AutoIncrement and not nullable, so the database supplies its
				' value on insert. It is added first, and the typed column accessors below depend
				' on that position.
				Dim colvarPk_StinteseDisciplinaFinal As New TableSchema.TableColumn(schema)
				colvarPk_StinteseDisciplinaFinal.ColumnName = "PK_StinteseDisciplinaFinal"
				colvarPk_StinteseDisciplinaFinal.DataType = DbType.Int32
				colvarPk_StinteseDisciplinaFinal.MaxLength = 0
				colvarPk_StinteseDisciplinaFinal.AutoIncrement = True
				colvarPk_StinteseDisciplinaFinal.IsNullable = False
				colvarPk_StinteseDisciplinaFinal.IsPrimaryKey = True
				colvarPk_StinteseDisciplinaFinal.IsForeignKey = False
				colvarPk_StinteseDisciplinaFinal.IsReadOnly = False
				schema.Columns.Add(colvarPk_StinteseDisciplinaFinal)

				' The four integer columns starting here are nullable. Their properties below turn
				' a database null into 0 and pair each value with a HasValue flag to tell null
				' from zero.
				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				' FK_Aluno is declared with IsForeignKey False, so this schema records no relation
				' to another table for it.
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

				' The three text columns record MaxLength 0, so this schema declares no length
				' limit for them.
				Dim colvarSinteseDisciplinaFinalPeriodo1 As New TableSchema.TableColumn(schema)
				colvarSinteseDisciplinaFinalPeriodo1.ColumnName = "SinteseDisciplinaFinalPeriodo1"
				colvarSinteseDisciplinaFinalPeriodo1.DataType = DbType.String
				colvarSinteseDisciplinaFinalPeriodo1.MaxLength = 0
				colvarSinteseDisciplinaFinalPeriodo1.AutoIncrement = False
				colvarSinteseDisciplinaFinalPeriodo1.IsNullable = True
				colvarSinteseDisciplinaFinalPeriodo1.IsPrimaryKey = False
				colvarSinteseDisciplinaFinalPeriodo1.IsForeignKey = False
				colvarSinteseDisciplinaFinalPeriodo1.IsReadOnly = False
				schema.Columns.Add(colvarSinteseDisciplinaFinalPeriodo1)

				Dim colvarSinteseDisciplinaFinalPeriodo2 As New TableSchema.TableColumn(schema)
				colvarSinteseDisciplinaFinalPeriodo2.ColumnName = "SinteseDisciplinaFinalPeriodo2"
				colvarSinteseDisciplinaFinalPeriodo2.DataType = DbType.String
				colvarSinteseDisciplinaFinalPeriodo2.MaxLength = 0
				colvarSinteseDisciplinaFinalPeriodo2.AutoIncrement = False
				colvarSinteseDisciplinaFinalPeriodo2.IsNullable = True
				colvarSinteseDisciplinaFinalPeriodo2.IsPrimaryKey = False
				colvarSinteseDisciplinaFinalPeriodo2.IsForeignKey = False
				colvarSinteseDisciplinaFinalPeriodo2.IsReadOnly = False
				schema.Columns.Add(colvarSinteseDisciplinaFinalPeriodo2)

				Dim colvarSinteseDisciplinaFinalPeriodo3 As New TableSchema.TableColumn(schema)
				colvarSinteseDisciplinaFinalPeriodo3.ColumnName = "SinteseDisciplinaFinalPeriodo3"
				colvarSinteseDisciplinaFinalPeriodo3.DataType = DbType.String
				colvarSinteseDisciplinaFinalPeriodo3.MaxLength = 0
				colvarSinteseDisciplinaFinalPeriodo3.AutoIncrement = False
				colvarSinteseDisciplinaFinalPeriodo3.IsNullable = True
				colvarSinteseDisciplinaFinalPeriodo3.IsPrimaryKey = False
				colvarSinteseDisciplinaFinalPeriodo3.IsForeignKey = False
				colvarSinteseDisciplinaFinalPeriodo3.IsReadOnly = False
				schema.Columns.Add(colvarSinteseDisciplinaFinalPeriodo3)

				' BaseSchema is set before registration so that Schema and IsSchemaInitialized see
				' the finished definition. AddSchema then registers the same object with the
				' provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_SintesesDisciplinaFinal", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a query on this table. Going through Schema guarantees the definition exists
		''' first, even when no instance has been created yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer, not a Nullable, because the key column is declared not
		''' nullable.
		''' </summary>
		<XmlAttribute("Pk_StinteseDisciplinaFinal")> _
		Public Property Pk_StinteseDisciplinaFinal() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_StinteseDisciplinaFinal)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_StinteseDisciplinaFinal, value)
			End Set
		End Property

		''' <summary>
		''' A null AnoLectivo reads as 0, which cannot be told apart from a stored 0; check
		''' AnoLectivoHasValue when the difference matters. Assigning any Integer, including 0,
		''' stores a non-null value.
		''' </summary>
		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML serialization. Reading returns True only when the column holds a
		''' value. Setting False writes Nothing, which clears the column to null. Setting True
		''' writes 0 only when the column is null and otherwise keeps the stored value: 7 stays 7,
		''' while null becomes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Follows the same null-to-0 read rule as AnoLectivo: a null FK_Aluno comes back as 0.
		''' </summary>
		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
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
		''' Null-versus-zero flag for FK_Aluno. False clears the column to null; True turns a null
		''' into 0 and leaves an existing value untouched.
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

		''' <summary>
		''' A null FK_Disciplina reads as 0; use Fk_DisciplinaHasValue to detect the null.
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

		''' <summary>
		''' False clears FK_Disciplina to null. True sets 0 only when the column is currently null.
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

		''' <summary>
		''' A null FK_Matricula reads as 0. Any assigned Integer is stored as non-null.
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
		''' Same contract as the other flags: False writes null, and True fills a null with 0
		''' without overwriting an existing value.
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
		''' Plain string passthrough. A null column reads as Nothing, and assigning Nothing stores
		''' null, so the string columns need no HasValue companion.
		''' </summary>
		<XmlAttribute("SinteseDisciplinaFinalPeriodo1")> _
		Public Property SinteseDisciplinaFinalPeriodo1() As String
			Get
				Return GetColumnValue(Of String)(Columns.SinteseDisciplinaFinalPeriodo1)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SinteseDisciplinaFinalPeriodo1, value)
			End Set
		End Property

		''' <summary>
		''' Same passthrough behaviour for the second text column.
		''' </summary>
		<XmlAttribute("SinteseDisciplinaFinalPeriodo2")> _
		Public Property SinteseDisciplinaFinalPeriodo2() As String
			Get
				Return GetColumnValue(Of String)(Columns.SinteseDisciplinaFinalPeriodo2)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SinteseDisciplinaFinalPeriodo2, value)
			End Set
		End Property

		''' <summary>
		''' Same passthrough behaviour for the third text column.
		''' </summary>
		<XmlAttribute("SinteseDisciplinaFinalPeriodo3")> _
		Public Property SinteseDisciplinaFinalPeriodo3() As String
			Get
				Return GetColumnValue(Of String)(Columns.SinteseDisciplinaFinalPeriodo3)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SinteseDisciplinaFinalPeriodo3, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column accessors look up columns by position, so they depend on the Add order
		''' in GetTableSchema: index 0 is the key and index 7 is the last text column. Reordering
		''' those Add calls would make these accessors return the wrong column.
		''' </summary>
		Public Shared ReadOnly Property Pk_StinteseDisciplinaFinalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 matches AnoLectivo because it is the second column added.
		''' </summary>
		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 matches FK_Aluno, the third column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 matches FK_Disciplina.
		''' </summary>
		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 matches FK_Matricula, the last integer column.
		''' </summary>
		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 matches the first text column.
		''' </summary>
		Public Shared ReadOnly Property SinteseDisciplinaFinalPeriodo1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 matches the second text column.
		''' </summary>
		Public Shared ReadOnly Property SinteseDisciplinaFinalPeriodo2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 matches the final column added before BaseSchema is set.
		''' </summary>
		Public Shared ReadOnly Property SinteseDisciplinaFinalPeriodo3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings used by every property accessor. Each one must equal a ColumnName
		''' set in GetTableSchema, because value lookups go by name, not by position.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member, so this
			''' field only lets the type compile; the shared fields carry the data.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Uses the upper-case PK_ prefix exactly as in the schema, even though the property is
			''' spelled Pk_.
			''' </summary>
			Public Shared Pk_StinteseDisciplinaFinal As String = "PK_StinteseDisciplinaFinal"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared SinteseDisciplinaFinalPeriodo1 As String = "SinteseDisciplinaFinalPeriodo1"
			Public Shared SinteseDisciplinaFinalPeriodo2 As String = "SinteseDisciplinaFinalPeriodo2"
			Public Shared SinteseDisciplinaFinalPeriodo3 As String = "SinteseDisciplinaFinalPeriodo3"
		End Structure
#End Region
	End Class
End Namespace
