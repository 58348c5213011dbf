Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaSecundarioExtra table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaSecundarioExtra
		Inherits ActiveRecord(Of MatriculaSecundarioExtra)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank record for insertion. The schema must exist before defaults are applied and before
		''' MarkNew flags the record to be inserted on save.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True applies database defaults in place of InitSetDefaults. False applies none before
		''' MarkNew.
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
		''' Loads the row whose PK_MatriculaSecundarioExtra equals keyID. Defaults are applied first
		''' and MarkNew is not called.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any registered column name, for example Columns.Fk_Turma.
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
		''' Builds the schema on demand for static callers that run before any instance exists.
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
		''' Guarded by IsSchemaInitialized, so this four-column table is described and registered
		''' with the provider only once per type.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_MatriculaSecundarioExtra", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The Add order defines indexes 0 to 3, which the typed column properties read.
				Dim colvarPk_MatriculaSecundarioExtra As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaSecundarioExtra.ColumnName = "PK_MatriculaSecundarioExtra"
				colvarPk_MatriculaSecundarioExtra.DataType = DbType.Int32
				colvarPk_MatriculaSecundarioExtra.MaxLength = 0
				' Database-assigned key; the only non-nullable column in this table.
				colvarPk_MatriculaSecundarioExtra.AutoIncrement = True
				colvarPk_MatriculaSecundarioExtra.IsNullable = False
				colvarPk_MatriculaSecundarioExtra.IsPrimaryKey = True
				colvarPk_MatriculaSecundarioExtra.IsForeignKey = False
				colvarPk_MatriculaSecundarioExtra.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaSecundarioExtra)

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

				' Unlike the FK_ columns this name has no prefix, but it is read back with the
				' same NULL-to-0 rule.
				Dim colvarNumeracao As New TableSchema.TableColumn(schema)
				colvarNumeracao.ColumnName = "Numeracao"
				colvarNumeracao.DataType = DbType.Int32
				colvarNumeracao.MaxLength = 0
				colvarNumeracao.AutoIncrement = False
				colvarNumeracao.IsNullable = True
				colvarNumeracao.IsPrimaryKey = False
				colvarNumeracao.IsForeignKey = False
				colvarNumeracao.IsReadOnly = False
				schema.Columns.Add(colvarNumeracao)

				' Setting BaseSchema ends the on-demand rebuilds in Schema.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MatriculaSecundarioExtra", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatriculaSecundarioExtra")> _
		Public Property Pk_MatriculaSecundarioExtra() As Integer
			Get
				' The key is read as a plain Integer, with no NULL fallback.
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaSecundarioExtra)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaSecundarioExtra, value)
			End Set
		End Property

		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				' NULL reads as 0. Fk_MatriculaHasValue is the only way to tell it from a stored
				' 0.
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
				' False stores NULL. True stores 0 only when the column is NULL, so a stored 3
				' stays 3.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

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
				' False stores NULL. True on a NULL row stores 0, and True on a row holding 4
				' keeps 4.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Numeracao")> _
		Public Property Numeracao() As Integer
			Get
				' A NULL Numeracao returns 0, so both callers and the XML attribute see 0. Only
				' NumeracaoHasValue reveals the NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numeracao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Numeracao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeracaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Numeracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numeracao)
				If Not value Then
					SetColumnValue(Columns.Numeracao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Numeracao, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_MatriculaSecundarioExtraColumn() As TableSchema.TableColumn
			Get
				' Index 0 is the key. The indexes here follow the Add order in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NumeracaoColumn() As TableSchema.TableColumn
			Get
				' Index 3 is the last of the four columns added.
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Every property looks up its column by these strings, so each must match its ColumnName
		''' in GetTableSchema exactly.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Satisfies the Visual Basic rule that a Structure declares at least one instance
			''' field. All other members are Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_MatriculaSecundarioExtra As String = "PK_MatriculaSecundarioExtra"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Numeracao As String = "Numeracao"
		End Structure
#End Region
	End Class
End Namespace
