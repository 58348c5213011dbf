Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaAlunoCEFECT table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaAlunoCEFECT
		Inherits ActiveRecord(Of MatriculaAlunoCEFECT)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved row. SetSQLProps runs first so the shared table schema exists before
		''' SetDefaults and the later save read its column list. MarkNew then flags the object so
		''' that saving it inserts a row rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Variant of the new-row constructor that skips SetDefaults. Database defaults are applied
		''' through ForceDefaults only when useDatabaseDefaults is True; with False no defaults are
		''' applied at all. MarkNew still runs in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the constructors one shared call site for SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value, here PK_MatriculaAlunoCEFECT. There is
		''' no MarkNew call, because the object stands for a row already stored.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose column named columnName equals columnValue. The name must match a
		''' column in the schema, such as Columns.Fk_Curso.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property go through here. The table definition is
		''' therefore built lazily on first use and then shared by all instances.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand while BaseSchema is still Nothing. This lets shared members
		''' such as CreateQuery and the typed column accessors work before any instance has been
		''' created.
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
		''' Describes the M_MatriculaAlunoCEFECT table in the dbo schema for the
		''' SubSonicProviderEnsinoBasico provider. It stores the result in BaseSchema and registers
		''' it with that provider under the table name. The guard skips the rebuild once the base
		''' class reports the schema as initialized.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_MatriculaAlunoCEFECT", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and the typed column accessors read them
				' back by position. PK_MatriculaAlunoCEFECT is 0, FK_Aluno 1, FK_Curso 2,
				' FK_Empresa 3, FK_Monitor 4 and FK_ProfessorOrientador 5. Reordering or inserting
				' an Add shifts every index after it.
				Dim colvarPk_MatriculaAlunoCEFECT As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaAlunoCEFECT.ColumnName = "PK_MatriculaAlunoCEFECT"
				colvarPk_MatriculaAlunoCEFECT.DataType = DbType.Int32
				colvarPk_MatriculaAlunoCEFECT.MaxLength = 0
				' AutoIncrement marks the key as generated by the database. IsNullable False means
				' a stored row always carries a key.
				colvarPk_MatriculaAlunoCEFECT.AutoIncrement = True
				colvarPk_MatriculaAlunoCEFECT.IsNullable = False
				colvarPk_MatriculaAlunoCEFECT.IsPrimaryKey = True
				colvarPk_MatriculaAlunoCEFECT.IsForeignKey = False
				colvarPk_MatriculaAlunoCEFECT.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaAlunoCEFECT)

				' This and the four FK_ columns after it are nullable Int32. That is why each one
				' gets an Integer property plus a HasValue companion below.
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

				Dim colvarFk_Curso As New TableSchema.TableColumn(schema)
				colvarFk_Curso.ColumnName = "FK_Curso"
				colvarFk_Curso.DataType = DbType.Int32
				colvarFk_Curso.MaxLength = 0
				colvarFk_Curso.AutoIncrement = False
				colvarFk_Curso.IsNullable = True
				colvarFk_Curso.IsPrimaryKey = False
				colvarFk_Curso.IsForeignKey = False
				colvarFk_Curso.IsReadOnly = False
				schema.Columns.Add(colvarFk_Curso)

				Dim colvarFk_Empresa As New TableSchema.TableColumn(schema)
				colvarFk_Empresa.ColumnName = "FK_Empresa"
				colvarFk_Empresa.DataType = DbType.Int32
				colvarFk_Empresa.MaxLength = 0
				colvarFk_Empresa.AutoIncrement = False
				colvarFk_Empresa.IsNullable = True
				colvarFk_Empresa.IsPrimaryKey = False
				colvarFk_Empresa.IsForeignKey = False
				colvarFk_Empresa.IsReadOnly = False
				schema.Columns.Add(colvarFk_Empresa)

				Dim colvarFk_Monitor As New TableSchema.TableColumn(schema)
				colvarFk_Monitor.ColumnName = "FK_Monitor"
				colvarFk_Monitor.DataType = DbType.Int32
				colvarFk_Monitor.MaxLength = 0
				colvarFk_Monitor.AutoIncrement = False
				colvarFk_Monitor.IsNullable = True
				colvarFk_Monitor.IsPrimaryKey = False
				colvarFk_Monitor.IsForeignKey = False
				colvarFk_Monitor.IsReadOnly = False
				schema.Columns.Add(colvarFk_Monitor)

				Dim colvarFk_ProfessorOrientador As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorOrientador.ColumnName = "FK_ProfessorOrientador"
				colvarFk_ProfessorOrientador.DataType = DbType.Int32
				colvarFk_ProfessorOrientador.MaxLength = 0
				colvarFk_ProfessorOrientador.AutoIncrement = False
				colvarFk_ProfessorOrientador.IsNullable = True
				colvarFk_ProfessorOrientador.IsPrimaryKey = False
				colvarFk_ProfessorOrientador.IsForeignKey = False
				colvarFk_ProfessorOrientador.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorOrientador)

				' BaseSchema is assigned only after all six columns are added, so the Schema
				' property never returns a partly built table.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MatriculaAlunoCEFECT", schema)
			End If
		End Sub

		''' <summary>
		''' Uses the Schema property rather than BaseSchema, so the query is always given a built
		''' table definition.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatriculaAlunoCEFECT")> _
		Public Property Pk_MatriculaAlunoCEFECT() As Integer
			Get
				' The key column is declared non-nullable, so it is read straight as Integer and
				' has no HasValue companion.
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaAlunoCEFECT)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaAlunoCEFECT, value)
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' Reads the column as Nullable(Of Integer) so a database NULL can be detected, and
				' returns it as 0. A NULL and a stored 0 therefore look the same here;
				' Fk_AlunoHasValue tells them apart. XML serialization also goes through this
				' getter, so a NULL is written out as 0.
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
		''' XmlIgnore keeps this helper out of serialized output, where only the Fk_Aluno attribute
		''' appears.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True writes 0 only if the column is currently
				' NULL, and otherwise leaves the value alone. For example, with FK_Aluno = 7,
				' HasValue = True keeps 7; with NULL it becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Curso")> _
		Public Property Fk_Curso() As Integer
			Get
				' Same NULL-to-0 mapping as Fk_Aluno; check Fk_CursoHasValue to tell NULL from a
				' stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Curso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_CursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears FK_Curso to NULL; True fills a NULL with 0 and never overwrites an
				' existing number.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				If Not value Then
					SetColumnValue(Columns.Fk_Curso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Curso, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Empresa")> _
		Public Property Fk_Empresa() As Integer
			Get
				' A NULL FK_Empresa reads as 0; Fk_EmpresaHasValue separates that from a real 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Empresa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Empresa, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EmpresaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Empresa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as the other HasValue setters: False clears to NULL, True only turns
				' NULL into 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Empresa)
				If Not value Then
					SetColumnValue(Columns.Fk_Empresa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Empresa, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Monitor")> _
		Public Property Fk_Monitor() As Integer
			Get
				' A NULL FK_Monitor reads as 0; consult Fk_MonitorHasValue before treating 0 as a
				' stored value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Monitor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Monitor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MonitorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Monitor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL; True changes FK_Monitor only when it is NULL, setting it to
				' 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Monitor)
				If Not value Then
					SetColumnValue(Columns.Fk_Monitor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Monitor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorOrientador")> _
		Public Property Fk_ProfessorOrientador() As Integer
			Get
				' A NULL FK_ProfessorOrientador reads as 0, the same as the other nullable keys in
				' this class.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorOrientador)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorOrientador, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorOrientadorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorOrientador) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears FK_ProfessorOrientador to NULL; True turns a NULL into 0 and keeps
				' any existing value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorOrientador)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorOrientador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorOrientador, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the primary key because it is added first in GetTableSchema. Going through
		''' Schema builds the table definition if it does not exist yet.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaAlunoCEFECTColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 is FK_Aluno, the second column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EmpresaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MonitorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 is FK_ProfessorOrientador, the last of the six columns added.
		''' </summary>
		Public Shared ReadOnly Property Fk_ProfessorOrientadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the string name of each column, as used by the properties with GetColumnValue and
		''' SetColumnValue and accepted by the columnName constructor. A Visual Basic Structure must
		''' declare at least one instance member, and x supplies it; the names themselves are shared
		''' fields.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_MatriculaAlunoCEFECT As String = "PK_MatriculaAlunoCEFECT"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Curso As String = "FK_Curso"
			Public Shared Fk_Empresa As String = "FK_Empresa"
			Public Shared Fk_Monitor As String = "FK_Monitor"
			Public Shared Fk_ProfessorOrientador As String = "FK_ProfessorOrientador"
		End Structure
#End Region
	End Class
End Namespace
