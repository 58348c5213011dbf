Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_OfertaAlunoCreches table.
	''' </summary>
	<Serializable()> _
	Public Partial Class OfertaAlunoCreche
		Inherits ActiveRecord(Of OfertaAlunoCreche)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built first, then SetDefaults runs, then
		''' MarkNew flags the record so a later save inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. Database defaults are applied only when useDatabaseDefaults is True,
		''' and the record is marked new either way.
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
		''' Loads by primary key after defaults are applied. The record is not marked new on this
		''' path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by column name and value. Use a name from the Columns structure so that it matches
		''' a column in the schema.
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
		''' Lazily builds the schema, so CreateQuery and the typed column properties work before any
		''' instance exists.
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
		''' Built only while IsSchemaInitialized is false. The Add order fixes the column indices:
		''' PK_OfertaAlunoCreche 0, FK_Matricula 1, FK_MatrizCurricular 2. The typed column
		''' properties depend on these positions.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table and provider names here must match those in the AddSchema call below,
				' so that the same table is registered under the same provider.
				Dim schema As New TableSchema.Table("M_OfertaAlunoCreches", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_OfertaAlunoCreche As New TableSchema.TableColumn(schema)
				colvarPk_OfertaAlunoCreche.ColumnName = "PK_OfertaAlunoCreche"
				colvarPk_OfertaAlunoCreche.DataType = DbType.Int32
				colvarPk_OfertaAlunoCreche.MaxLength = 0
				' The key is auto-increment and not nullable, so the database assigns it on
				' insert.
				colvarPk_OfertaAlunoCreche.AutoIncrement = True
				colvarPk_OfertaAlunoCreche.IsNullable = False
				colvarPk_OfertaAlunoCreche.IsPrimaryKey = True
				colvarPk_OfertaAlunoCreche.IsForeignKey = False
				colvarPk_OfertaAlunoCreche.IsReadOnly = False
				schema.Columns.Add(colvarPk_OfertaAlunoCreche)

				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				' Neither FK_ column is flagged as a foreign key, so the metadata treats both as
				' plain nullable integers.
				colvarFk_Matricula.IsForeignKey = False
				colvarFk_Matricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_Matricula)

				Dim colvarFk_MatrizCurricular As New TableSchema.TableColumn(schema)
				colvarFk_MatrizCurricular.ColumnName = "FK_MatrizCurricular"
				colvarFk_MatrizCurricular.DataType = DbType.Int32
				colvarFk_MatrizCurricular.MaxLength = 0
				colvarFk_MatrizCurricular.AutoIncrement = False
				colvarFk_MatrizCurricular.IsNullable = True
				colvarFk_MatrizCurricular.IsPrimaryKey = False
				colvarFk_MatrizCurricular.IsForeignKey = False
				colvarFk_MatrizCurricular.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatrizCurricular)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_OfertaAlunoCreches", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_OfertaAlunoCreche")> _
		Public Property Pk_OfertaAlunoCreche() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_OfertaAlunoCreche)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_OfertaAlunoCreche, value)
			End Set
		End Property

		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				' A NULL FK_Matricula reads as 0. Use Fk_MatriculaHasValue to tell a missing
				' reference from a stored zero.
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
				' Setting False writes NULL. Setting True writes 0 only when the column is NULL.
				' Example: with Fk_Matricula at 15, setting True keeps 15.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_MatrizCurricular")> _
		Public Property Fk_MatrizCurricular() As Integer
			Get
				' FK_MatrizCurricular uses the same NULL-to-0 mapping as Fk_Matricula.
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

		''' <summary>
		''' Excluded from XML, so serialization carries only the integer. NULL appears there as 0
		''' and deserializes as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatrizCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizCurricular, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indices 0 to 2 follow the Add order in GetTableSchema and shift if that order changes.
		''' </summary>
		Public Shared ReadOnly Property Pk_OfertaAlunoCrecheColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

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

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name strings used by the property accessors. The instance field x
		''' exists only because a Visual Basic Structure needs at least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_OfertaAlunoCreche As String = "PK_OfertaAlunoCreche"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_MatrizCurricular As String = "FK_MatrizCurricular"
		End Structure
#End Region
	End Class
End Namespace
