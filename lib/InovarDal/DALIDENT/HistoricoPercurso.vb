Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_HistoricoPercurso table.
	''' </summary>
	<Serializable()> _
	Public Partial Class HistoricoPercurso
		Inherits ActiveRecord(Of HistoricoPercurso)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record for insertion. The schema is registered first so that SetDefaults
		''' and later column access can resolve column names. MarkNew then flags the record so that
		''' a save inserts rather than updates.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults set to False, the record starts with no defaults at all,
		''' because this overload never calls SetDefaults. Only when the flag is True does
		''' ForceDefaults fill the columns before MarkNew.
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
		''' Loads an existing row by primary key. MarkNew is not called here, so whether the record
		''' counts as new after the load is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. columnName should be one of the Columns strings, such as
		''' Columns.Escola ("Escola"), so that it matches the schema's ColumnName.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor runs this first. It only delegates to GetTableSchema, whose
		''' IsSchemaInitialized guard stops the build after the first call.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Shared callers such as CreateQuery and the typed column accessors can run before any
		''' instance exists. The first access here builds and registers the schema instead of
		''' returning Nothing.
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
			' Builds the table description once and registers it with the
			' "SubSonicProviderIdentificacao" provider under "D_HistoricoPercurso".
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_HistoricoPercurso", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Column order matters. The Add calls below fix positions 0 to 4, and the typed
				' column accessors read Schema.Columns by those indexes. Inserting or reordering a
				' column here shifts every accessor after it.
				Dim colvarPk_HistoricoPercurso As New TableSchema.TableColumn(schema)
				colvarPk_HistoricoPercurso.ColumnName = "PK_HistoricoPercurso"
				colvarPk_HistoricoPercurso.DataType = DbType.Int32
				colvarPk_HistoricoPercurso.MaxLength = 0
				colvarPk_HistoricoPercurso.AutoIncrement = True
				colvarPk_HistoricoPercurso.IsNullable = False
				colvarPk_HistoricoPercurso.IsPrimaryKey = True
				colvarPk_HistoricoPercurso.IsForeignKey = False
				colvarPk_HistoricoPercurso.IsReadOnly = False
				schema.Columns.Add(colvarPk_HistoricoPercurso)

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

				Dim colvarEscola As New TableSchema.TableColumn(schema)
				colvarEscola.ColumnName = "Escola"
				colvarEscola.DataType = DbType.String
				colvarEscola.MaxLength = 0
				colvarEscola.AutoIncrement = False
				colvarEscola.IsNullable = True
				colvarEscola.IsPrimaryKey = False
				colvarEscola.IsForeignKey = False
				colvarEscola.IsReadOnly = False
				schema.Columns.Add(colvarEscola)

				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = True
				colvarFk_Aluno.IsReadOnly = False
				' Only the referenced table name is recorded. Because FK_Aluno is nullable, a row
				' can exist without a student link.
				colvarFk_Aluno.ForeignKeyTableName = "D_Aluno"
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarSituacao As New TableSchema.TableColumn(schema)
				colvarSituacao.ColumnName = "Situacao"
				colvarSituacao.DataType = DbType.String
				colvarSituacao.MaxLength = 0
				colvarSituacao.AutoIncrement = False
				colvarSituacao.IsNullable = True
				colvarSituacao.IsPrimaryKey = False
				colvarSituacao.IsForeignKey = False
				colvarSituacao.IsReadOnly = False
				schema.Columns.Add(colvarSituacao)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_HistoricoPercurso", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table's schema. Going through Schema ensures the schema
		''' exists even if no record has been constructed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_HistoricoPercurso")> _
		Public Property Pk_HistoricoPercurso() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_HistoricoPercurso)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_HistoricoPercurso, value)
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' A NULL Data reads as 1 January 1900, so this getter cannot tell NULL apart from
				' a stored 1900-01-01. Check DataHasValue to distinguish them.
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
		''' XmlIgnore keeps this flag out of serialized output, so in XML a NULL Data appears only
		''' as the 1900-01-01 sentinel that the Data getter returns.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				' Setting False writes NULL. Setting True only fills in the 1900-01-01 sentinel
				' when the column is currently NULL. Example: after Data = 2010-09-15, setting
				' DataHasValue = True leaves 2010-09-15 unchanged, while DataHasValue = False
				' clears it.
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Escola")> _
		Public Property Escola() As String
			Get
				Return GetColumnValue(Of String)(Columns.Escola)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Escola, value)
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' NULL maps to 0, which looks the same as a stored FK_Aluno of 0. Fk_AlunoHasValue
				' is the only way to tell them apart.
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
				' Follows the same rule as DataHasValue. True on a NULL column stores 0, True on a
				' set column keeps its value, and False stores NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Situacao")> _
		Public Property Situacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Situacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Situacao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first Add in GetTableSchema. These accessors look up columns by
		''' position, not by name.
		''' </summary>
		Public Shared ReadOnly Property Pk_HistoricoPercursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property SituacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, so this field
			''' exists to make the structure compile. All the useful members are the shared name
			''' strings.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These strings are the database column names, with "PK_" and "FK_" in upper case,
			''' that are passed to GetColumnValue and SetColumnValue. They must match the ColumnName
			''' values set in GetTableSchema.
			''' </summary>
			Public Shared Pk_HistoricoPercurso As String = "PK_HistoricoPercurso"
			Public Shared Data As String = "Data"
			Public Shared Escola As String = "Escola"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Situacao As String = "Situacao"
		End Structure
#End Region
	End Class
End Namespace
