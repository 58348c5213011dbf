Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_RestricoesProfessorBlocos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RestricoesProfessorBloco
		Inherits ActiveRecord(Of RestricoesProfessorBloco)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a record for insertion. The schema is set up before column access, defaults are
		''' applied, and MarkNew makes a save perform an insert rather than an update.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. True asks ForceDefaults to fill the columns, and False leaves them
		''' unset before the record is marked new.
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
		''' Loads the row whose PK_RestricoesProfessorBloco equals keyID. SetSQLProps runs first
		''' because the load needs the schema.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column against a value. Names from the Columns structure, for
		''' example Columns.Fk_ProfessorAplicacao, keep columnName consistent with the schema.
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
		''' Builds the schema on demand, so CreateQuery and the typed column properties work even
		''' when no instance has been made.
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
		''' The IsSchemaInitialized check stops repeat builds and repeat registration. The three
		''' Columns.Add calls run in the order that gives the typed column properties their indexes,
		''' so that order must be kept.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_RestricoesProfessorBlocos", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_RestricoesProfessorBloco As New TableSchema.TableColumn(schema)
				colvarPk_RestricoesProfessorBloco.ColumnName = "PK_RestricoesProfessorBloco"
				colvarPk_RestricoesProfessorBloco.DataType = DbType.Int32
				colvarPk_RestricoesProfessorBloco.MaxLength = 0
				colvarPk_RestricoesProfessorBloco.AutoIncrement = True
				colvarPk_RestricoesProfessorBloco.IsNullable = False
				colvarPk_RestricoesProfessorBloco.IsPrimaryKey = True
				colvarPk_RestricoesProfessorBloco.IsForeignKey = False
				colvarPk_RestricoesProfessorBloco.IsReadOnly = False
				schema.Columns.Add(colvarPk_RestricoesProfessorBloco)

				Dim colvarFk_Bloco As New TableSchema.TableColumn(schema)
				colvarFk_Bloco.ColumnName = "FK_Bloco"
				colvarFk_Bloco.DataType = DbType.Int32
				colvarFk_Bloco.MaxLength = 0
				colvarFk_Bloco.AutoIncrement = False
				colvarFk_Bloco.IsNullable = True
				colvarFk_Bloco.IsPrimaryKey = False
				colvarFk_Bloco.IsForeignKey = False
				colvarFk_Bloco.IsReadOnly = False
				schema.Columns.Add(colvarFk_Bloco)

				Dim colvarFk_ProfessorAplicacao As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorAplicacao.ColumnName = "FK_ProfessorAplicacao"
				colvarFk_ProfessorAplicacao.DataType = DbType.Int32
				colvarFk_ProfessorAplicacao.MaxLength = 0
				colvarFk_ProfessorAplicacao.AutoIncrement = False
				colvarFk_ProfessorAplicacao.IsNullable = True
				colvarFk_ProfessorAplicacao.IsPrimaryKey = False
				colvarFk_ProfessorAplicacao.IsForeignKey = False
				colvarFk_ProfessorAplicacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorAplicacao)

				' The table becomes BaseSchema and is registered with the provider it was built
				' against, under the same table name as in its constructor. The two names have to
				' match.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_RestricoesProfessorBlocos", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_RestricoesProfessorBloco")> _
		Public Property Pk_RestricoesProfessorBloco() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_RestricoesProfessorBloco)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RestricoesProfessorBloco, value)
			End Set
		End Property

		<XmlAttribute("Fk_Bloco")> _
		Public Property Fk_Bloco() As Integer
			Get
				' A NULL FK_Bloco reads as 0, indistinguishable from a stored 0. Fk_BlocoHasValue
				' reports which case applies.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Bloco)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Bloco, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_BlocoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Bloco) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False sets NULL. True on a NULL column sets 0. True when a value such as 4 is
				' already there leaves the 4 unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Bloco)
				If Not value Then
					SetColumnValue(Columns.Fk_Bloco, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Bloco, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorAplicacao")> _
		Public Property Fk_ProfessorAplicacao() As Integer
			Get
				' Same mapping as Fk_Bloco: a NULL column yields 0, and
				' Fk_ProfessorAplicacaoHasValue tells a real 0 from a missing value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorAplicacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorAplicacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorAplicacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorAplicacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True fills a NULL with 0 but never overwrites
				' an existing value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorAplicacao)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorAplicacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorAplicacao, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes mirror the Add order in GetTableSchema: 0 is the key, 1 is FK_Bloco and 2 is
		''' FK_ProfessorAplicacao.
		''' </summary>
		Public Shared ReadOnly Property Pk_RestricoesProfessorBlocoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_BlocoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorAplicacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Visual Basic will not compile a Structure without an instance member, hence this
			''' field. The shared strings are the database column names used throughout the
			''' accessors.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_RestricoesProfessorBloco As String = "PK_RestricoesProfessorBloco"
			Public Shared Fk_Bloco As String = "FK_Bloco"
			Public Shared Fk_ProfessorAplicacao As String = "FK_ProfessorAplicacao"
		End Structure
#End Region
	End Class
End Namespace
