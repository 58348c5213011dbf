Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_SintesesDisciplinaIntercalares table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SintesesDisciplinaIntercalare
		Inherits ActiveRecord(Of SintesesDisciplinaIntercalare)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built first because SetDefaults reads column
		''' definitions from it. MarkNew comes last, so a later save inserts a row rather than
		''' updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is True, ForceDefaults fills the columns. When it is False,
		''' this path applies no defaults, since InitSetDefaults is skipped. The record is marked
		''' new in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the constructors a single place for the SetDefaults call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches an existing row by primary key through LoadByKey, once the schema and defaults
		''' are ready. MarkNew is not called here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads through LoadByParam using one column name and value. Pass a name from the Columns
		''' structure, such as Columns.Fk_Matricula, so that it matches a column in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property call this. It defers to GetTableSchema, which
		''' builds the definition at most once.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use when BaseSchema is still Nothing. This is what makes
		''' CreateQuery and the typed-column properties usable without an instance.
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
		''' Describes the M_SintesesDisciplinaIntercalares table in schema dbo, on the
		''' SubSonicProviderEnsinoBasico provider. The class name lacks the table's final s, so
		''' search by table name when matching the two. Once IsSchemaInitialized is True, later
		''' calls do nothing.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_SintesesDisciplinaIntercalares", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-increment, non-nullable primary key filled by the database on insert. It
				' must stay the first column added, because the typed accessors expect it at index
				' 0.
				Dim colvarPk_StinteseDisciplinaIntercalar As New TableSchema.TableColumn(schema)
				colvarPk_StinteseDisciplinaIntercalar.ColumnName = "PK_StinteseDisciplinaIntercalar"
				colvarPk_StinteseDisciplinaIntercalar.DataType = DbType.Int32
				colvarPk_StinteseDisciplinaIntercalar.MaxLength = 0
				colvarPk_StinteseDisciplinaIntercalar.AutoIncrement = True
				colvarPk_StinteseDisciplinaIntercalar.IsNullable = False
				colvarPk_StinteseDisciplinaIntercalar.IsPrimaryKey = True
				colvarPk_StinteseDisciplinaIntercalar.IsForeignKey = False
				colvarPk_StinteseDisciplinaIntercalar.IsReadOnly = False
				schema.Columns.Add(colvarPk_StinteseDisciplinaIntercalar)

				' From here on, the four integer columns are nullable. The properties below report
				' null as 0 and offer HasValue flags to distinguish it.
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

				' FK_Aluno is declared with IsForeignKey False, so no relation is declared in this
				' schema.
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

				' The three text columns record MaxLength 0, so this schema imposes no length
				' limit on them.
				Dim colvarSinteseDisciplinaIntercalarPeriodo1 As New TableSchema.TableColumn(schema)
				colvarSinteseDisciplinaIntercalarPeriodo1.ColumnName = "SinteseDisciplinaIntercalarPeriodo1"
				colvarSinteseDisciplinaIntercalarPeriodo1.DataType = DbType.String
				colvarSinteseDisciplinaIntercalarPeriodo1.MaxLength = 0
				colvarSinteseDisciplinaIntercalarPeriodo1.AutoIncrement = False
				colvarSinteseDisciplinaIntercalarPeriodo1.IsNullable = True
				colvarSinteseDisciplinaIntercalarPeriodo1.IsPrimaryKey = False
				colvarSinteseDisciplinaIntercalarPeriodo1.IsForeignKey = False
				colvarSinteseDisciplinaIntercalarPeriodo1.IsReadOnly = False
				schema.Columns.Add(colvarSinteseDisciplinaIntercalarPeriodo1)

				Dim colvarSinteseDisciplinaIntercalarPeriodo2 As New TableSchema.TableColumn(schema)
				colvarSinteseDisciplinaIntercalarPeriodo2.ColumnName = "SinteseDisciplinaIntercalarPeriodo2"
				colvarSinteseDisciplinaIntercalarPeriodo2.DataType = DbType.String
				colvarSinteseDisciplinaIntercalarPeriodo2.MaxLength = 0
				colvarSinteseDisciplinaIntercalarPeriodo2.AutoIncrement = False
				colvarSinteseDisciplinaIntercalarPeriodo2.IsNullable = True
				colvarSinteseDisciplinaIntercalarPeriodo2.IsPrimaryKey = False
				colvarSinteseDisciplinaIntercalarPeriodo2.IsForeignKey = False
				colvarSinteseDisciplinaIntercalarPeriodo2.IsReadOnly = False
				schema.Columns.Add(colvarSinteseDisciplinaIntercalarPeriodo2)

				Dim colvarSinteseDisciplinaIntercalarPeriodo3 As New TableSchema.TableColumn(schema)
				colvarSinteseDisciplinaIntercalarPeriodo3.ColumnName = "SinteseDisciplinaIntercalarPeriodo3"
				colvarSinteseDisciplinaIntercalarPeriodo3.DataType = DbType.String
				colvarSinteseDisciplinaIntercalarPeriodo3.MaxLength = 0
				colvarSinteseDisciplinaIntercalarPeriodo3.AutoIncrement = False
				colvarSinteseDisciplinaIntercalarPeriodo3.IsNullable = True
				colvarSinteseDisciplinaIntercalarPeriodo3.IsPrimaryKey = False
				colvarSinteseDisciplinaIntercalarPeriodo3.IsForeignKey = False
				colvarSinteseDisciplinaIntercalarPeriodo3.IsReadOnly = False
				schema.Columns.Add(colvarSinteseDisciplinaIntercalarPeriodo3)

				' The finished definition is stored in BaseSchema before the provider's AddSchema
				' registers the same object under the table name, so the Schema property returns
				' it from then on.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_SintesesDisciplinaIntercalares", schema)
			End If
		End Sub

		''' <summary>
		''' Creates a query for this table. It reads Schema, so the definition is built first if
		''' needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read directly as Integer, since the key column is declared not nullable.
		''' </summary>
		<XmlAttribute("Pk_StinteseDisciplinaIntercalar")> _
		Public Property Pk_StinteseDisciplinaIntercalar() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_StinteseDisciplinaIntercalar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_StinteseDisciplinaIntercalar, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, so a stored 0 and a missing value look the same here;
		''' AnoLectivoHasValue separates them. Assigning an Integer always stores a non-null value.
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
		''' Left out of XML output. The getter is True only for a non-null column. The setter writes
		''' null for False. For True it writes 0 only when the column is null, so a stored 12 stays
		''' 12 while a null becomes 0.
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
		''' Same rule as AnoLectivo: a null FK_Aluno comes back as 0.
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
		''' False clears FK_Aluno to null. True replaces a null with 0 and never overwrites an
		''' existing value.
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
		''' A null FK_Disciplina reads as 0; Fk_DisciplinaHasValue tells the two cases apart.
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
		''' False nulls FK_Disciplina. True sets 0 only if the column is null.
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
		''' A null FK_Matricula reads as 0. Writing any Integer makes the column non-null.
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
		''' Same flag contract: False writes null, and True fills a null with 0 and keeps any stored
		''' number.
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
		''' Strings need no HasValue flag: a null column reads as Nothing, and assigning Nothing
		''' stores null.
		''' </summary>
		<XmlAttribute("SinteseDisciplinaIntercalarPeriodo1")> _
		Public Property SinteseDisciplinaIntercalarPeriodo1() As String
			Get
				Return GetColumnValue(Of String)(Columns.SinteseDisciplinaIntercalarPeriodo1)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SinteseDisciplinaIntercalarPeriodo1, value)
			End Set
		End Property

		''' <summary>
		''' Same null-preserving passthrough for the second text column.
		''' </summary>
		<XmlAttribute("SinteseDisciplinaIntercalarPeriodo2")> _
		Public Property SinteseDisciplinaIntercalarPeriodo2() As String
			Get
				Return GetColumnValue(Of String)(Columns.SinteseDisciplinaIntercalarPeriodo2)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SinteseDisciplinaIntercalarPeriodo2, value)
			End Set
		End Property

		''' <summary>
		''' Same null-preserving passthrough for the third text column.
		''' </summary>
		<XmlAttribute("SinteseDisciplinaIntercalarPeriodo3")> _
		Public Property SinteseDisciplinaIntercalarPeriodo3() As String
			Get
				Return GetColumnValue(Of String)(Columns.SinteseDisciplinaIntercalarPeriodo3)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SinteseDisciplinaIntercalarPeriodo3, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These accessors fetch columns by index, so they rely on the Add sequence in
		''' GetTableSchema. Index 0 is the key and index 7 is the third text column; inserting or
		''' moving an Add call shifts every index after it.
		''' </summary>
		Public Shared ReadOnly Property Pk_StinteseDisciplinaIntercalarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 is AnoLectivo, the second column added.
		''' </summary>
		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 is FK_Aluno.
		''' </summary>
		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is FK_Disciplina.
		''' </summary>
		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is FK_Matricula, the last integer column.
		''' </summary>
		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 is the first text column.
		''' </summary>
		Public Shared ReadOnly Property SinteseDisciplinaIntercalarPeriodo1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 is the second text column.
		''' </summary>
		Public Shared ReadOnly Property SinteseDisciplinaIntercalarPeriodo2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 is the final column added.
		''' </summary>
		Public Shared ReadOnly Property SinteseDisciplinaIntercalarPeriodo3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Name strings through which the properties read and write values. Each must match a
		''' ColumnName in GetTableSchema exactly, because lookups are by name.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present only because a Visual Basic Structure must declare at least one instance
			''' member; the shared fields hold the names.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Keeps the schema's PK_ prefix in upper case, unlike the Pk_ spelling of the
			''' property.
			''' </summary>
			Public Shared Pk_StinteseDisciplinaIntercalar As String = "PK_StinteseDisciplinaIntercalar"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared SinteseDisciplinaIntercalarPeriodo1 As String = "SinteseDisciplinaIntercalarPeriodo1"
			Public Shared SinteseDisciplinaIntercalarPeriodo2 As String = "SinteseDisciplinaIntercalarPeriodo2"
			Public Shared SinteseDisciplinaIntercalarPeriodo3 As String = "SinteseDisciplinaIntercalarPeriodo3"
		End Structure
#End Region
	End Class
End Namespace
