Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MonitorizacaoMeta table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MonitorizacaoMeta
		Inherits ActiveRecord(Of MonitorizacaoMeta)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Starts a new M_MonitorizacaoMeta row: builds the schema, applies SetDefaults, then
		''' MarkNew, so a save inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, no defaults of any kind are applied before MarkNew. With True, ForceDefaults
		''' is used and SetDefaults is not.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Single place where SetDefaults is called for the three constructors that do not take the
		''' useDatabaseDefaults flag.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches a stored row by its PK_MonitorizacaoMetas value. No MarkNew call follows, so the
		''' loaded state comes from LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column, for example Columns.Fk_Aluno with a student key value. The
		''' name passed must be the database name "FK_Aluno", as held in Columns.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' The single entry point to the schema build, shared by every constructor and by the
		''' Schema getter.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily, so that CreateQuery and the typed column properties can be
		''' used from shared code before any object exists.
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
			' Skips rebuilding and re-registering once the schema is initialized.
			If Not IsSchemaInitialized Then
				' Bound to the "SubSonicProviderEnsinoBasico" provider. The AddSchema call at the
				' end must use the same name to register this table with it.
				Dim schema As New TableSchema.Table("M_MonitorizacaoMeta", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Six columns are added in the order PK_MonitorizacaoMetas, Dia, FK_Aluno,
				' FK_AvaliacaoMetas, FK_DescritorMetas, Observacoes. The typed column properties
				' take them by index 0 to 5, so any change in order or count here must be mirrored
				' there.
				Dim colvarPk_MonitorizacaoMetas As New TableSchema.TableColumn(schema)
				colvarPk_MonitorizacaoMetas.ColumnName = "PK_MonitorizacaoMetas"
				colvarPk_MonitorizacaoMetas.DataType = DbType.Int32
				colvarPk_MonitorizacaoMetas.MaxLength = 0
				' This is an auto-increment, non-nullable primary key, so the database supplies it
				' when the row is inserted.
				colvarPk_MonitorizacaoMetas.AutoIncrement = True
				colvarPk_MonitorizacaoMetas.IsNullable = False
				colvarPk_MonitorizacaoMetas.IsPrimaryKey = True
				colvarPk_MonitorizacaoMetas.IsForeignKey = False
				colvarPk_MonitorizacaoMetas.IsReadOnly = False
				schema.Columns.Add(colvarPk_MonitorizacaoMetas)

				' Dia is the only date column. It is nullable, and its accessor below substitutes
				' 1900-01-01 when it is null.
				Dim colvarDia As New TableSchema.TableColumn(schema)
				colvarDia.ColumnName = "Dia"
				colvarDia.DataType = DbType.DateTime
				colvarDia.MaxLength = 0
				colvarDia.AutoIncrement = False
				colvarDia.IsNullable = True
				colvarDia.IsPrimaryKey = False
				colvarDia.IsForeignKey = False
				colvarDia.IsReadOnly = False
				schema.Columns.Add(colvarDia)

				' The three FK_ columns are nullable Int32 with IsForeignKey False, so the schema
				' records no relation for any of them.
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

				Dim colvarFk_AvaliacaoMetas As New TableSchema.TableColumn(schema)
				colvarFk_AvaliacaoMetas.ColumnName = "FK_AvaliacaoMetas"
				colvarFk_AvaliacaoMetas.DataType = DbType.Int32
				colvarFk_AvaliacaoMetas.MaxLength = 0
				colvarFk_AvaliacaoMetas.AutoIncrement = False
				colvarFk_AvaliacaoMetas.IsNullable = True
				colvarFk_AvaliacaoMetas.IsPrimaryKey = False
				colvarFk_AvaliacaoMetas.IsForeignKey = False
				colvarFk_AvaliacaoMetas.IsReadOnly = False
				schema.Columns.Add(colvarFk_AvaliacaoMetas)

				Dim colvarFk_DescritorMetas As New TableSchema.TableColumn(schema)
				colvarFk_DescritorMetas.ColumnName = "FK_DescritorMetas"
				colvarFk_DescritorMetas.DataType = DbType.Int32
				colvarFk_DescritorMetas.MaxLength = 0
				colvarFk_DescritorMetas.AutoIncrement = False
				colvarFk_DescritorMetas.IsNullable = True
				colvarFk_DescritorMetas.IsPrimaryKey = False
				colvarFk_DescritorMetas.IsForeignKey = False
				colvarFk_DescritorMetas.IsReadOnly = False
				schema.Columns.Add(colvarFk_DescritorMetas)

				Dim colvarObservacoes As New TableSchema.TableColumn(schema)
				colvarObservacoes.ColumnName = "Observacoes"
				colvarObservacoes.DataType = DbType.String
				' MaxLength 0: no length limit is recorded for Observacoes.
				colvarObservacoes.MaxLength = 0
				colvarObservacoes.AutoIncrement = False
				colvarObservacoes.IsNullable = True
				colvarObservacoes.IsPrimaryKey = False
				colvarObservacoes.IsForeignKey = False
				colvarObservacoes.IsReadOnly = False
				schema.Columns.Add(colvarObservacoes)

				' After this assignment the Schema getter returns the built table instead of
				' calling SetSQLProps.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MonitorizacaoMeta", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a Query over M_MonitorizacaoMeta. Schema is read here, so the first call also
		''' builds it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MonitorizacaoMetas")> _
		Public Property Pk_MonitorizacaoMetas() As Integer
			Get
				' Read as a plain Integer, with no substitution for Nothing.
				Return GetColumnValue(Of Integer)(Columns.Pk_MonitorizacaoMetas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MonitorizacaoMetas, value)
			End Set
		End Property

		<XmlAttribute("Dia")> _
		Public Property Dia() As DateTime
			Get
				' A null Dia reads as 1 January 1900. A stored 1900-01-01 looks identical through
				' this property, so DiaHasValue is the way to detect null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Every assignment stores a real date. Only DiaHasValue = False puts Nothing back.
				SetColumnValue(Columns.Dia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiaHasValue() As Boolean
			Get
				' True exactly when Dia holds a non-null date.
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes Nothing. True on a null column writes 1900-01-01, and True on a set
				' date does nothing. So null followed by DiaHasValue = True makes Dia read
				' 1900-01-01 and stay non-null on save.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia)
				If Not value Then
					SetColumnValue(Columns.Dia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dia, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' A null FK_Aluno reads as 0. Fk_AlunoHasValue is the only way to tell that apart
				' from a stored 0.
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
				' False nulls FK_Aluno. True writes 0 only when it was null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_AvaliacaoMetas")> _
		Public Property Fk_AvaliacaoMetas() As Integer
			Get
				' A null FK_AvaliacaoMetas is returned as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoMetas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AvaliacaoMetas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AvaliacaoMetasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoMetas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as Fk_AlunoHasValue: False clears, and True turns a null into 0 while
				' keeping an existing value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoMetas)
				If Not value Then
					SetColumnValue(Columns.Fk_AvaliacaoMetas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AvaliacaoMetas, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_DescritorMetas")> _
		Public Property Fk_DescritorMetas() As Integer
			Get
				' A null FK_DescritorMetas is returned as 0, for example on a new record before
				' any descriptor is assigned.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DescritorMetas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DescritorMetas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DescritorMetasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DescritorMetas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False sets Nothing. True only replaces a null with 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DescritorMetas)
				If Not value Then
					SetColumnValue(Columns.Fk_DescritorMetas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DescritorMetas, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				' No default is substituted, so a null Observacoes is returned as Nothing.
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first Add in GetTableSchema. Each property below relies on the same
		''' ordering, up to index 5.
		''' </summary>
		Public Shared ReadOnly Property Pk_MonitorizacaoMetasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AvaliacaoMetasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DescritorMetasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				' Index 5 is the last column, so adding a column anywhere but the end would shift
				' this mapping.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names for this table. Members use "Pk_"/"Fk_" casing while the strings
		''' keep "PK_"/"FK_", and the strings are what get passed to the accessors and to
		''' LoadByParam.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present because a VB Structure needs at least one instance member, and all the name
			''' fields are Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_MonitorizacaoMetas As String = "PK_MonitorizacaoMetas"
			Public Shared Dia As String = "Dia"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_AvaliacaoMetas As String = "FK_AvaliacaoMetas"
			Public Shared Fk_DescritorMetas As String = "FK_DescritorMetas"
			Public Shared Observacoes As String = "Observacoes"
		End Structure
#End Region
	End Class
End Namespace
