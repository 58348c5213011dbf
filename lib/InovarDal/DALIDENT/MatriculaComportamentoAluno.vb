Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaComportamentoAluno table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaComportamentoAluno
		Inherits ActiveRecord(Of MatriculaComportamentoAluno)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Parameterless constructor for a fresh record. It makes sure the shared schema exists
		''' before any column is touched, then applies the class's default values, then marks the
		''' instance as new so that saving it inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, neither SetDefaults nor ForceDefaults runs, so every
		''' column starts unset. Only True pulls in defaults, through ForceDefaults. The record is
		''' marked new in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Thin wrapper so that the parameterless constructor and both loading constructors apply
		''' defaults in the same way.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row whose primary key equals keyID. Defaults are applied first and the
		''' loaded values land on top of them. MarkNew is not called here, so the new or existing
		''' state is whatever LoadByKey leaves.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column against columnValue. Pass a name from the Columns
		''' structure, for example Columns.Fk_Aluno, which holds "FK_Aluno", so the spelling matches
		''' the schema built below.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point used by every constructor and by the Schema property. It only
		''' delegates to GetTableSchema, whose guard makes repeat calls do nothing once the schema
		''' is initialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily provides the table description. The first read, while BaseSchema is Nothing,
		''' triggers the build. Later reads return the stored object directly. CreateQuery and the
		''' typed column properties go through here, so they work even before any instance has been
		''' constructed.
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
		''' Builds the column list for M_MatriculaComportamentoAluno only while IsSchemaInitialized
		''' is false, then stores it in BaseSchema and registers it with the provider. The order of
		''' the Columns.Add calls fixes each column's index, and the typed column properties below
		''' read columns by those indexes.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name here must match the one used in AddSchema at the end, and the
				' table name must match the AddSchema key. The table is then described and
				' registered against the same provider, so these strings must be changed together.
				Dim schema As New TableSchema.Table("M_MatriculaComportamentoAluno", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The only primary key: a non-nullable, auto-incremented Int32. The database
				' supplies its value when a new record is inserted.
				Dim colvarPk_MatriculaComportamentoAluno As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaComportamentoAluno.ColumnName = "PK_MatriculaComportamentoAluno"
				colvarPk_MatriculaComportamentoAluno.DataType = DbType.Int32
				colvarPk_MatriculaComportamentoAluno.MaxLength = 0
				colvarPk_MatriculaComportamentoAluno.AutoIncrement = True
				colvarPk_MatriculaComportamentoAluno.IsNullable = False
				colvarPk_MatriculaComportamentoAluno.IsPrimaryKey = True
				colvarPk_MatriculaComportamentoAluno.IsForeignKey = False
				colvarPk_MatriculaComportamentoAluno.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaComportamentoAluno)

				Dim colvarAplicacaoOrigem As New TableSchema.TableColumn(schema)
				colvarAplicacaoOrigem.ColumnName = "AplicacaoOrigem"
				colvarAplicacaoOrigem.DataType = DbType.Int32
				colvarAplicacaoOrigem.MaxLength = 0
				colvarAplicacaoOrigem.AutoIncrement = False
				colvarAplicacaoOrigem.IsNullable = True
				colvarAplicacaoOrigem.IsPrimaryKey = False
				colvarAplicacaoOrigem.IsForeignKey = False
				colvarAplicacaoOrigem.IsReadOnly = False
				schema.Columns.Add(colvarAplicacaoOrigem)

				Dim colvarComportamento As New TableSchema.TableColumn(schema)
				colvarComportamento.ColumnName = "Comportamento"
				colvarComportamento.DataType = DbType.String
				colvarComportamento.MaxLength = 0
				colvarComportamento.AutoIncrement = False
				colvarComportamento.IsNullable = True
				colvarComportamento.IsPrimaryKey = False
				colvarComportamento.IsForeignKey = False
				colvarComportamento.IsReadOnly = False
				schema.Columns.Add(colvarComportamento)

				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

				' Each FK_ column is a nullable Int32 flagged as a foreign key, with its
				' referenced table named. Because these columns are nullable, each of their
				' properties comes with a HasValue companion.
				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = True
				colvarFk_Aluno.IsReadOnly = False
				colvarFk_Aluno.ForeignKeyTableName = "D_Aluno"
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = True
				colvarFk_Disciplina.IsReadOnly = False
				colvarFk_Disciplina.ForeignKeyTableName = "D_Disciplina"
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				colvarFk_Matricula.IsForeignKey = True
				colvarFk_Matricula.IsReadOnly = False
				colvarFk_Matricula.ForeignKeyTableName = "D_Matricula"
				schema.Columns.Add(colvarFk_Matricula)

				Dim colvarFk_RegistoDirectorTurma As New TableSchema.TableColumn(schema)
				colvarFk_RegistoDirectorTurma.ColumnName = "FK_RegistoDirectorTurma"
				colvarFk_RegistoDirectorTurma.DataType = DbType.Int32
				colvarFk_RegistoDirectorTurma.MaxLength = 0
				colvarFk_RegistoDirectorTurma.AutoIncrement = False
				colvarFk_RegistoDirectorTurma.IsNullable = True
				colvarFk_RegistoDirectorTurma.IsPrimaryKey = False
				colvarFk_RegistoDirectorTurma.IsForeignKey = True
				colvarFk_RegistoDirectorTurma.IsReadOnly = False
				colvarFk_RegistoDirectorTurma.ForeignKeyTableName = "D_RegistoDirectorTurma"
				schema.Columns.Add(colvarFk_RegistoDirectorTurma)

				Dim colvarFk_RegistoDisciplinar As New TableSchema.TableColumn(schema)
				colvarFk_RegistoDisciplinar.ColumnName = "FK_RegistoDisciplinar"
				colvarFk_RegistoDisciplinar.DataType = DbType.Int32
				colvarFk_RegistoDisciplinar.MaxLength = 0
				colvarFk_RegistoDisciplinar.AutoIncrement = False
				colvarFk_RegistoDisciplinar.IsNullable = True
				colvarFk_RegistoDisciplinar.IsPrimaryKey = False
				colvarFk_RegistoDisciplinar.IsForeignKey = True
				colvarFk_RegistoDisciplinar.IsReadOnly = False
				colvarFk_RegistoDisciplinar.ForeignKeyTableName = "M_RegistoDisciplinar"
				schema.Columns.Add(colvarFk_RegistoDisciplinar)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = True
				colvarFk_Turma.IsReadOnly = False
				colvarFk_Turma.ForeignKeyTableName = "D_Turma"
				schema.Columns.Add(colvarFk_Turma)

				' Grau is a nullable Int32 without a foreign key flag. It is the last column
				' added, which places it at index 10.
				Dim colvarGrau As New TableSchema.TableColumn(schema)
				colvarGrau.ColumnName = "Grau"
				colvarGrau.DataType = DbType.Int32
				colvarGrau.MaxLength = 0
				colvarGrau.AutoIncrement = False
				colvarGrau.IsNullable = True
				colvarGrau.IsPrimaryKey = False
				colvarGrau.IsForeignKey = False
				colvarGrau.IsReadOnly = False
				schema.Columns.Add(colvarGrau)

				' BaseSchema is assigned only after all eleven columns are added. From then on,
				' Schema returns this object directly.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("M_MatriculaComportamentoAluno", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table. Reading Schema guarantees the table description is
		''' built even when no instance exists yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The primary key is read as a plain Integer with no null handling, because its column is
		''' declared non-nullable.
		''' </summary>
		<XmlAttribute("Pk_MatriculaComportamentoAluno")> _
		Public Property Pk_MatriculaComportamentoAluno() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaComportamentoAluno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaComportamentoAluno, value)
			End Set
		End Property

		''' <summary>
		''' The getter turns a database null into 0, so a stored 0 and a missing value look the same
		''' here. AplicacaoOrigemHasValue is what tells them apart.
		''' </summary>
		<XmlAttribute("AplicacaoOrigem")> _
		Public Property AplicacaoOrigem() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AplicacaoOrigem, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of serialized XML. Reading it reports whether the column
		''' holds a non-null value. Writing False clears the column to null. Writing True sets 0
		''' only when the column is null and leaves an existing value untouched. For example, if the
		''' column is null and this is set to True, the stored value becomes 0, AplicacaoOrigem
		''' returns 0, and this property returns True.
		''' </summary>
		<XmlIgnore()> _
		Public Property AplicacaoOrigemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If Not value Then
					SetColumnValue(Columns.AplicacaoOrigem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AplicacaoOrigem, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String column with no substitute value: a database null comes back as Nothing, and there
		''' is no HasValue companion.
		''' </summary>
		<XmlAttribute("Comportamento")> _
		Public Property Comportamento() As String
			Get
				Return GetColumnValue(Of String)(Columns.Comportamento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Comportamento, value)
			End Set
		End Property

		''' <summary>
		''' A null Data is returned as 1 January 1900 rather than Nothing. Check DataHasValue before
		''' treating that date as a real value.
		''' </summary>
		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same clear-and-fill rules as the integer HasValue properties. The one
		''' difference is that filling a null column writes 1 January 1900, the same value the Data
		''' getter reports for null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Returns 0 when FK_Aluno is null. Setting Fk_AlunoHasValue to True on an empty column
		''' also stores 0, so a 0 here does not show on its own whether the column is empty.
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
		''' Setting True on a null FK_Aluno stores 0. Setting False writes null whatever key was
		''' there before.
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

		''' <summary>
		''' Same null-to-0 mapping as the other foreign key properties. Assigning any Integer,
		''' including 0, makes Fk_MatriculaHasValue report True.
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
		''' Reading is a pure check with no side effect. Only the setter changes FK_Matricula, and
		''' only to null or to 0.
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

		<XmlAttribute("Fk_RegistoDirectorTurma")> _
		Public Property Fk_RegistoDirectorTurma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RegistoDirectorTurma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_RegistoDirectorTurma, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_RegistoDirectorTurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RegistoDirectorTurma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RegistoDirectorTurma)
				If Not value Then
					SetColumnValue(Columns.Fk_RegistoDirectorTurma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_RegistoDirectorTurma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' FK_RegistoDisciplinar is declared as referencing M_RegistoDisciplinar. When the column
		''' is null, this getter returns 0.
		''' </summary>
		<XmlAttribute("Fk_RegistoDisciplinar")> _
		Public Property Fk_RegistoDisciplinar() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RegistoDisciplinar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_RegistoDisciplinar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_RegistoDisciplinarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RegistoDisciplinar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RegistoDisciplinar)
				If Not value Then
					SetColumnValue(Columns.Fk_RegistoDisciplinar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_RegistoDisciplinar, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' For example, after Fk_TurmaHasValue is set to False, this getter returns 0 until a value
		''' is assigned again.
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
		''' A null Grau reads as 0. Use GrauHasValue to tell an unset grade from a stored 0.
		''' </summary>
		<XmlAttribute("Grau")> _
		Public Property Grau() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Grau)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Grau, value)
			End Set
		End Property

		''' <summary>
		''' If Grau already holds a value such as 3, setting this to True keeps the 3. Only a null
		''' column is filled with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property GrauHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Grau) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Grau)
				If Not value Then
					SetColumnValue(Columns.Grau, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Grau, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column accessors read Schema.Columns by position. Index 0 is valid only while
		''' the primary key stays the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaComportamentoAlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AplicacaoOrigemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ComportamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 follows the add order: Pk_MatriculaComportamentoAluno 0, AplicacaoOrigem 1,
		''' Comportamento 2, Data 3, Fk_Aluno 4, Fk_Disciplina 5.
		''' </summary>
		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RegistoDirectorTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RegistoDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Grau is the eleventh and last column added, hence index 10. Inserting a new column
		''' before it in GetTableSchema would shift this index and every later one.
		''' </summary>
		Public Shared ReadOnly Property GrauColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names as shared strings. Every GetColumnValue and
		''' SetColumnValue call above uses them as keys. The values keep the table's casing, for
		''' example Fk_Aluno holds "FK_Aluno", and they must match the names given in
		''' GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member. All the name
			''' fields are shared, so this field satisfies that rule.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_MatriculaComportamentoAluno As String = "PK_MatriculaComportamentoAluno"
			Public Shared AplicacaoOrigem As String = "AplicacaoOrigem"
			Public Shared Comportamento As String = "Comportamento"
			Public Shared Data As String = "Data"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_RegistoDirectorTurma As String = "FK_RegistoDirectorTurma"
			Public Shared Fk_RegistoDisciplinar As String = "FK_RegistoDisciplinar"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Grau As String = "Grau"
		End Structure
#End Region
	End Class
End Namespace
