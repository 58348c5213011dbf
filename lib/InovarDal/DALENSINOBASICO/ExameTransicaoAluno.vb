Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ExameTransicaoAluno table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ExameTransicaoAluno
		Inherits ActiveRecord(Of ExameTransicaoAluno)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema must exist before defaults are applied. MarkNew makes the first save an
		''' insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' InitSetDefaults is skipped here; only ForceDefaults runs, and only when the flag is
		''' True, so False leaves every column unset.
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
		''' Loads one row by primary key without calling MarkNew, so the loaded state comes from
		''' LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column; pass a name from the Columns structure such as
		''' Columns.Fk_Aluno.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared helper called first by every constructor so that column lookups have a schema to
		''' resolve against.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds and registers the schema on first use, so the shared column accessors and
		''' CreateQuery work without any record.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The guard keeps the schema from being built and registered more than once for this
			' type.
			If Not IsSchemaInitialized Then
				' The same provider name is used again for AddSchema below; the two calls must
				' agree.
				Dim schema As New TableSchema.Table("M_ExameTransicaoAluno", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ExameTransicaoAlunos As New TableSchema.TableColumn(schema)
				' The key column name is plural, PK_ExameTransicaoAlunos, while the table name is
				' singular; the property and the Columns entry repeat that spelling exactly.
				colvarPk_ExameTransicaoAlunos.ColumnName = "PK_ExameTransicaoAlunos"
				colvarPk_ExameTransicaoAlunos.DataType = DbType.Int32
				colvarPk_ExameTransicaoAlunos.MaxLength = 0
				colvarPk_ExameTransicaoAlunos.AutoIncrement = True
				colvarPk_ExameTransicaoAlunos.IsNullable = False
				colvarPk_ExameTransicaoAlunos.IsPrimaryKey = True
				colvarPk_ExameTransicaoAlunos.IsForeignKey = False
				colvarPk_ExameTransicaoAlunos.IsReadOnly = False
				' Column order sets the indexes: key 0, FK_Aluno 1, FK_ExameTransicao 2,
				' FK_LinhaMatricula 3, FK_Matricula 4, NLancada 5, Nota 6. The typed column
				' properties rely on these numbers.
				schema.Columns.Add(colvarPk_ExameTransicaoAlunos)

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

				Dim colvarFk_ExameTransicao As New TableSchema.TableColumn(schema)
				colvarFk_ExameTransicao.ColumnName = "FK_ExameTransicao"
				colvarFk_ExameTransicao.DataType = DbType.Int32
				colvarFk_ExameTransicao.MaxLength = 0
				colvarFk_ExameTransicao.AutoIncrement = False
				colvarFk_ExameTransicao.IsNullable = True
				colvarFk_ExameTransicao.IsPrimaryKey = False
				' Like the other FK_ columns here, this is a nullable Int32 with IsForeignKey
				' False, so the schema itself links it to no other table.
				colvarFk_ExameTransicao.IsForeignKey = False
				colvarFk_ExameTransicao.IsReadOnly = False
				schema.Columns.Add(colvarFk_ExameTransicao)

				Dim colvarFk_LinhaMatricula As New TableSchema.TableColumn(schema)
				colvarFk_LinhaMatricula.ColumnName = "FK_LinhaMatricula"
				colvarFk_LinhaMatricula.DataType = DbType.Int32
				colvarFk_LinhaMatricula.MaxLength = 0
				colvarFk_LinhaMatricula.AutoIncrement = False
				colvarFk_LinhaMatricula.IsNullable = True
				colvarFk_LinhaMatricula.IsPrimaryKey = False
				colvarFk_LinhaMatricula.IsForeignKey = False
				colvarFk_LinhaMatricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_LinhaMatricula)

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

				Dim colvarNLancada As New TableSchema.TableColumn(schema)
				colvarNLancada.ColumnName = "NLancada"
				' NLancada is the only Boolean column in this table; NULL is allowed alongside
				' True and False.
				colvarNLancada.DataType = DbType.Boolean
				colvarNLancada.MaxLength = 0
				colvarNLancada.AutoIncrement = False
				colvarNLancada.IsNullable = True
				colvarNLancada.IsPrimaryKey = False
				colvarNLancada.IsForeignKey = False
				colvarNLancada.IsReadOnly = False
				schema.Columns.Add(colvarNLancada)

				Dim colvarNota As New TableSchema.TableColumn(schema)
				colvarNota.ColumnName = "Nota"
				' Nota is stored as a String rather than a number, and MaxLength 0 records no
				' length limit.
				colvarNota.DataType = DbType.String
				colvarNota.MaxLength = 0
				colvarNota.AutoIncrement = False
				colvarNota.IsNullable = True
				colvarNota.IsPrimaryKey = False
				colvarNota.IsForeignKey = False
				colvarNota.IsReadOnly = False
				schema.Columns.Add(colvarNota)

				' BaseSchema is assigned only once the full column list is present, and the schema
				' is then registered with the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ExameTransicaoAluno", schema)
			End If
		End Sub

		''' <summary>
		''' The query is bound to this table's schema, which is built here if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ExameTransicaoAlunos")> _
		Public Property Pk_ExameTransicaoAlunos() As Integer
			Get
				' The key is read as a plain Integer, without the NULL handling the other integer
				' columns use.
				Return GetColumnValue(Of Integer)(Columns.Pk_ExameTransicaoAlunos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ExameTransicaoAlunos, value)
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' A NULL student reads as 0, the same as a stored 0; Fk_AlunoHasValue is the way
				' to tell them apart.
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
		''' XmlIgnore keeps the flag out of XML, so a NULL Fk_Aluno is written there as 0.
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

		<XmlAttribute("Fk_ExameTransicao")> _
		Public Property Fk_ExameTransicao() As Integer
			Get
				' A NULL exam reference reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ExameTransicao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ExameTransicao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ExameTransicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ExameTransicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ExameTransicao)
				If Not value Then
					SetColumnValue(Columns.Fk_ExameTransicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ExameTransicao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_LinhaMatricula")> _
		Public Property Fk_LinhaMatricula() As Integer
			Get
				' A NULL enrolment line reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LinhaMatricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				' A NULL enrolment reads as 0.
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

		<XmlAttribute("NLancada")> _
		Public Property NLancada() As Boolean
			Get
				' A NULL NLancada reads as False, so an unset flag and an explicit False cannot be
				' told apart here; NLancadaHasValue can.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NLancada)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NLancada, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NLancadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NLancada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NLancada)
				If Not value Then
					SetColumnValue(Columns.NLancada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NLancada, False)
				End If
			End Set
		End Property

		<XmlAttribute("Nota")> _
		Public Property Nota() As String
			Get
				' Nota is returned without a substitute, unlike the integer and Boolean columns.
				Return GetColumnValue(Of String)(Columns.Nota)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 refers to the key added first in GetTableSchema; every accessor here assumes
		''' that add order.
		''' </summary>
		Public Shared ReadOnly Property Pk_ExameTransicaoAlunosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ExameTransicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NLancadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NotaColumn() As TableSchema.TableColumn
			Get
				' Index 6 is the last column, Nota; adding a column earlier in GetTableSchema
				' would shift this index.
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used as keys for reads, writes and LoadByParam. Note the
		''' plural key name and the FK_ spelling that the properties render as Fk_.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ExameTransicaoAlunos As String = "PK_ExameTransicaoAlunos"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_ExameTransicao As String = "FK_ExameTransicao"
			Public Shared Fk_LinhaMatricula As String = "FK_LinhaMatricula"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared NLancada As String = "NLancada"
			Public Shared Nota As String = "Nota"
		End Structure
#End Region
	End Class
End Namespace
