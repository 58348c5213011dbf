Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_LinhaCompCurricular table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LinhaCompCurricular
		Inherits ActiveRecord(Of LinhaCompCurricular)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The order is schema, then SetDefaults, then MarkNew. Reordering would run the defaulting
		''' before the M_LinhaCompCurricular columns are known.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. Only when useDatabaseDefaults is True does ForceDefaults run
		''' before the record is marked new.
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
		''' Applies defaults, then looks up the row by PK_LinhaCompCurricular. MarkNew is not called
		''' on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is taken as a database column name, such as Columns.Fk_Turma, which holds
		''' "FK_Turma".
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
		''' Triggers the one-time schema build while BaseSchema is still Nothing, so static callers
		''' never receive an empty schema.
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
		''' Three columns are added in the order key, FK_LinhaMatricula, FK_Turma. They become
		''' indexes 0, 1 and 2 for the typed column accessors, and the guard stops a second build.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_LinhaCompCurricular", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_LinhaCompCurricular As New TableSchema.TableColumn(schema)
				colvarPk_LinhaCompCurricular.ColumnName = "PK_LinhaCompCurricular"
				colvarPk_LinhaCompCurricular.DataType = DbType.Int32
				colvarPk_LinhaCompCurricular.MaxLength = 0
				colvarPk_LinhaCompCurricular.AutoIncrement = True
				colvarPk_LinhaCompCurricular.IsNullable = False
				colvarPk_LinhaCompCurricular.IsPrimaryKey = True
				colvarPk_LinhaCompCurricular.IsForeignKey = False
				colvarPk_LinhaCompCurricular.IsReadOnly = False
				schema.Columns.Add(colvarPk_LinhaCompCurricular)

				' Both integer link columns are nullable, which is why each has a HasValue
				' property below.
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

				' Once BaseSchema is assigned, Schema returns it directly. AddSchema registers the
				' definition with the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_LinhaCompCurricular", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_LinhaCompCurricular")> _
		Public Property Pk_LinhaCompCurricular() As Integer
			Get
				' The key is declared not nullable, so it is read straight as an Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_LinhaCompCurricular)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LinhaCompCurricular, value)
			End Set
		End Property

		<XmlAttribute("Fk_LinhaMatricula")> _
		Public Property Fk_LinhaMatricula() As Integer
			Get
				' A NULL maps to 0 on read. Fk_LinhaMatriculaHasValue distinguishes NULL from a
				' stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Always writes a concrete number. Use Fk_LinhaMatriculaHasValue = False to store
				' NULL.
				SetColumnValue(Columns.Fk_LinhaMatricula, value)
			End Set
		End Property

		''' <summary>
		''' Hidden from XML serialization, so the NULL state is not written. Only the integer
		''' attribute, 0 for NULL, is serialized.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True fills a NULL with 0 and leaves a present value, for
				' example 40, untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' Same mapping for FK_Turma: a NULL comes back as 0.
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
		''' Excluded from XML, so after an XML round trip a NULL FK_Turma becomes a stored 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True only repairs a NULL by writing 0; it never overwrites an existing class
				' link.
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
		''' A positional lookup tied to the Add order in GetTableSchema. FK_Turma sits at index 2
		''' because it is the third column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_LinhaCompCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x only satisfies the Visual Basic rule that a structure needs an instance member. The
		''' shared fields carry the database column names with their capitalised prefixes.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_LinhaCompCurricular As String = "PK_LinhaCompCurricular"
			Public Shared Fk_LinhaMatricula As String = "FK_LinhaMatricula"
			Public Shared Fk_Turma As String = "FK_Turma"
		End Structure
#End Region
	End Class
End Namespace
