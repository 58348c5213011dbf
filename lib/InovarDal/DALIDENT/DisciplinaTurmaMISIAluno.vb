Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_DisciplinaTurmaMISIAlunos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DisciplinaTurmaMISIAluno
		Inherits ActiveRecord(Of DisciplinaTurmaMISIAluno)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Starts an unsaved record with every FK column unset until assigned. Schema setup comes
		''' first because SetDefaults reads the column list. MarkNew turns the next Save into an
		''' insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True pulls column defaults through ForceDefaults. False applies none, since SetDefaults
		''' is not called on this path.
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
		''' Loads by primary key. The record stays unmarked as new, so Save updates the existing
		''' row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column, for example LoadByParam(Columns.Fk_Matricula, 42) for a row whose
		''' FK_Matricula is 42.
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
		''' Creates the table definition on first access, so typed columns and CreateQuery work from
		''' shared code with no instance.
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
			' Runs its body only while the schema is not initialised, so the six columns are
			' defined once per class.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_DisciplinaTurmaMISIAlunos", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_DisciplinaTurmaMISIAlunos As New TableSchema.TableColumn(schema)
				colvarPk_DisciplinaTurmaMISIAlunos.ColumnName = "PK_DisciplinaTurmaMISIAlunos"
				colvarPk_DisciplinaTurmaMISIAlunos.DataType = DbType.Int32
				colvarPk_DisciplinaTurmaMISIAlunos.MaxLength = 0
				' The key is assigned by the database when a row is inserted.
				colvarPk_DisciplinaTurmaMISIAlunos.AutoIncrement = True
				colvarPk_DisciplinaTurmaMISIAlunos.IsNullable = False
				colvarPk_DisciplinaTurmaMISIAlunos.IsPrimaryKey = True
				colvarPk_DisciplinaTurmaMISIAlunos.IsForeignKey = False
				colvarPk_DisciplinaTurmaMISIAlunos.IsReadOnly = False
				schema.Columns.Add(colvarPk_DisciplinaTurmaMISIAlunos)

				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				' The FK columns accept NULL. The integer properties below therefore pair each one
				' with a HasValue flag to tell NULL from a stored value.
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				colvarFk_Matricula.IsForeignKey = True
				colvarFk_Matricula.IsReadOnly = False
				' Links FK_Matricula to D_Matricula in the schema. The other FK columns name their
				' own tables the same way.
				colvarFk_Matricula.ForeignKeyTableName = "D_Matricula"
				schema.Columns.Add(colvarFk_Matricula)

				Dim colvarFk_MatrizCurricular As New TableSchema.TableColumn(schema)
				colvarFk_MatrizCurricular.ColumnName = "FK_MatrizCurricular"
				colvarFk_MatrizCurricular.DataType = DbType.Int32
				colvarFk_MatrizCurricular.MaxLength = 0
				colvarFk_MatrizCurricular.AutoIncrement = False
				colvarFk_MatrizCurricular.IsNullable = True
				colvarFk_MatrizCurricular.IsPrimaryKey = False
				colvarFk_MatrizCurricular.IsForeignKey = True
				colvarFk_MatrizCurricular.IsReadOnly = False
				colvarFk_MatrizCurricular.ForeignKeyTableName = "D_MatrizCurricular"
				schema.Columns.Add(colvarFk_MatrizCurricular)

				Dim colvarFk_OfertaCurricular As New TableSchema.TableColumn(schema)
				colvarFk_OfertaCurricular.ColumnName = "FK_OfertaCurricular"
				colvarFk_OfertaCurricular.DataType = DbType.Int32
				colvarFk_OfertaCurricular.MaxLength = 0
				colvarFk_OfertaCurricular.AutoIncrement = False
				colvarFk_OfertaCurricular.IsNullable = True
				colvarFk_OfertaCurricular.IsPrimaryKey = False
				colvarFk_OfertaCurricular.IsForeignKey = True
				colvarFk_OfertaCurricular.IsReadOnly = False
				colvarFk_OfertaCurricular.ForeignKeyTableName = "D_OfertaCurricular"
				schema.Columns.Add(colvarFk_OfertaCurricular)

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

				Dim colvarParametroDisciplina As New TableSchema.TableColumn(schema)
				colvarParametroDisciplina.ColumnName = "ParametroDisciplina"
				colvarParametroDisciplina.DataType = DbType.String
				' A MaxLength of 0 gives no length limit in the schema for ParametroDisciplina.
				colvarParametroDisciplina.MaxLength = 0
				colvarParametroDisciplina.AutoIncrement = False
				colvarParametroDisciplina.IsNullable = True
				colvarParametroDisciplina.IsPrimaryKey = False
				colvarParametroDisciplina.IsForeignKey = False
				colvarParametroDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarParametroDisciplina)

				' The order of the Columns.Add calls above fixes the indexes 0 to 5 used by the
				' typed column properties. Reordering them shifts those properties to the wrong
				' columns.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_DisciplinaTurmaMISIAlunos", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a query on Schema, which also triggers the lazy build when nothing has touched
		''' the table yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DisciplinaTurmaMISIAlunos")> _
		Public Property Pk_DisciplinaTurmaMISIAlunos() As Integer
			Get
				' The key in Columns matches the upper-case ColumnName
				' "PK_DisciplinaTurmaMISIAlunos" set in the schema.
				Return GetColumnValue(Of Integer)(Columns.Pk_DisciplinaTurmaMISIAlunos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DisciplinaTurmaMISIAlunos, value)
			End Set
		End Property

		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				' The column is read as a nullable integer so that NULL can be turned into 0. A
				' caller sees 0 both for NULL and for a stored 0; Fk_MatriculaHasValue tells the
				' two apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Any integer assigned here is stored as a value. Only Fk_MatriculaHasValue =
				' False writes NULL.
				SetColumnValue(Columns.Fk_Matricula, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so only the Fk_Matricula attribute is serialised.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to NULL. Setting True on a NULL column stores 0.
				' Setting True on a column that already has a value changes nothing: with
				' FK_Matricula = 7, HasValue = True keeps 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					' From here, Fk_Matricula still reads 0 as before, but Fk_MatriculaHasValue
					' now reads True.
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_MatrizCurricular")> _
		Public Property Fk_MatrizCurricular() As Integer
			Get
				' Same NULL-to-0 rule as Fk_Matricula. Check Fk_MatrizCurricularHasValue to
				' distinguish NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatrizCurricular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatrizCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only when the column is NULL, so an existing
				' value is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizCurricular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_OfertaCurricular")> _
		Public Property Fk_OfertaCurricular() As Integer
			Get
				' A NULL FK_OfertaCurricular reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaCurricular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_OfertaCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True fills 0 into a NULL column and leaves any other value
				' alone.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaCurricular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' A NULL FK_Turma comes back as 0. For example, a row with FK_Turma NULL gives
				' Fk_Turma = 0 and Fk_TurmaHasValue = False.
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
				' Clearing sets NULL. Setting True on a NULL column stores 0, and on a filled one
				' keeps it.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ParametroDisciplina")> _
		Public Property ParametroDisciplina() As String
			Get
				' Returned as stored, so a NULL column gives Nothing rather than an empty string.
				Return GetColumnValue(Of String)(Columns.ParametroDisciplina)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ParametroDisciplina, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_DisciplinaTurmaMISIAlunosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Columns(1) is FK_Matricula because it was the second column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ParametroDisciplinaColumn() As TableSchema.TableColumn
			Get
				' Columns(5) is ParametroDisciplina, the last of the six columns added in
				' GetTableSchema.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Present only because a VB structure needs an instance member. The shared strings are
			''' the exact database column names.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_DisciplinaTurmaMISIAlunos As String = "PK_DisciplinaTurmaMISIAlunos"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_MatrizCurricular As String = "FK_MatrizCurricular"
			Public Shared Fk_OfertaCurricular As String = "FK_OfertaCurricular"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared ParametroDisciplina As String = "ParametroDisciplina"
		End Structure
#End Region
	End Class
End Namespace
