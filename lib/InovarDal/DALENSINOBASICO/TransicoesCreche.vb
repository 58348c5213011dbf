Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_TransicoesCreches table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TransicoesCreche
		Inherits ActiveRecord(Of TransicoesCreche)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The four-column schema is registered first, then defaults are
		''' applied, then MarkNew flags the instance so that a later save inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, neither default routine runs, so every column starts without defaults. Only
		''' True calls ForceDefaults.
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
		''' Loads by the PK_TransicoesCreche value in keyID. Unlike the parameterless constructor,
		''' it does not mark the record new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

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
		''' Builds the schema lazily while BaseSchema is still Nothing. This lets CreateQuery and
		''' the typed column accessors work without any instance having been constructed.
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
			' Only the first call builds and registers the table; later calls from each
			' constructor fall straight through.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_TransicoesCreches", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_TransicoesCreche As New TableSchema.TableColumn(schema)
				colvarPk_TransicoesCreche.ColumnName = "PK_TransicoesCreche"
				colvarPk_TransicoesCreche.DataType = DbType.Int32
				colvarPk_TransicoesCreche.MaxLength = 0
				colvarPk_TransicoesCreche.AutoIncrement = True
				colvarPk_TransicoesCreche.IsNullable = False
				colvarPk_TransicoesCreche.IsPrimaryKey = True
				colvarPk_TransicoesCreche.IsForeignKey = False
				colvarPk_TransicoesCreche.IsReadOnly = False
				schema.Columns.Add(colvarPk_TransicoesCreche)

				Dim colvarDataTransicao As New TableSchema.TableColumn(schema)
				colvarDataTransicao.ColumnName = "DataTransicao"
				colvarDataTransicao.DataType = DbType.DateTime
				colvarDataTransicao.MaxLength = 0
				colvarDataTransicao.AutoIncrement = False
				colvarDataTransicao.IsNullable = True
				colvarDataTransicao.IsPrimaryKey = False
				colvarDataTransicao.IsForeignKey = False
				colvarDataTransicao.IsReadOnly = False
				schema.Columns.Add(colvarDataTransicao)

				' Declared nullable, so Fk_Aluno below pairs a zero-fallback getter with
				' Fk_AlunoHasValue to tell a stored 0 from NULL.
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

				Dim colvarFk_DominioIdade As New TableSchema.TableColumn(schema)
				colvarFk_DominioIdade.ColumnName = "FK_DominioIdade"
				colvarFk_DominioIdade.DataType = DbType.Int32
				colvarFk_DominioIdade.MaxLength = 0
				colvarFk_DominioIdade.AutoIncrement = False
				colvarFk_DominioIdade.IsNullable = True
				colvarFk_DominioIdade.IsPrimaryKey = False
				colvarFk_DominioIdade.IsForeignKey = False
				colvarFk_DominioIdade.IsReadOnly = False
				schema.Columns.Add(colvarFk_DominioIdade)

				' Assigned only after all four columns are added, because the Schema getter treats
				' a non-Nothing BaseSchema as ready.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_TransicoesCreches", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_TransicoesCreche")> _
		Public Property Pk_TransicoesCreche() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TransicoesCreche)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TransicoesCreche, value)
			End Set
		End Property

		<XmlAttribute("DataTransicao")> _
		Public Property DataTransicao() As DateTime
			Get
				' A NULL DataTransicao reads back as the fixed fallback date built on the next
				' lines. Callers must check DataTransicaoHasValue to tell it apart from a real
				' value.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataTransicao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Always stores a non-null DateTime. The only way to write NULL is to set
				' DataTransicaoHasValue to False.
				SetColumnValue(Columns.DataTransicao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataTransicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataTransicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: on a NULL column, setting True writes the fallback date, after which
				' the getter returns that date and HasValue reads True. Setting True on a column
				' that already holds a date leaves it unchanged. Setting False writes Nothing.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataTransicao)
				If Not value Then
					SetColumnValue(Columns.DataTransicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataTransicao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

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

		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule with 0 as the fill value. True on NULL stores 0, True on a stored 12
				' keeps 12, and False always clears the column to NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_DominioIdade")> _
		Public Property Fk_DominioIdade() As Integer
			Get
				' A NULL FK_DominioIdade reads as 0, so a 0 here does not prove a value is stored;
				' check Fk_DominioIdadeHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DominioIdade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DominioIdade, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DominioIdadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DominioIdade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DominioIdade)
				If Not value Then
					SetColumnValue(Columns.Fk_DominioIdade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DominioIdade, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indices 0 to 3 mirror the Columns.Add order in GetTableSchema; for example, FK_Aluno was
		''' the third column added and sits at 2. Reordering those calls would put these accessors
		''' out of step.
		''' </summary>
		Public Shared ReadOnly Property Pk_TransicoesCrecheColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataTransicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DominioIdadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The string values are the database column names that GetColumnValue and SetColumnValue
		''' key on. They use upper-case PK_ and FK_ prefixes even where the field name uses Pk_ or
		''' Fk_.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_TransicoesCreche As String = "PK_TransicoesCreche"
			Public Shared DataTransicao As String = "DataTransicao"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_DominioIdade As String = "FK_DominioIdade"
		End Structure
#End Region
	End Class
End Namespace
