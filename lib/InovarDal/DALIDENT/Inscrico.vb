Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Inscricoes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Inscrico
		Inherits ActiveRecord(Of Inscrico)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates the shared schema before SetDefaults touches any column, then marks the instance
		''' new so saving it inserts a row into D_Inscricoes.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. Passing False leaves every column without defaults, while True
		''' applies ForceDefaults; either way the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The single place where the parameterless, key and column constructors apply the base
		''' defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the D_Inscricoes row whose PK_Inscricoes equals keyID, after the schema and
		''' defaults are set up. MarkNew is not called.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must match a database column name; the strings in the Columns structure, such
		''' as Columns.NDocIndentificacao, meet that requirement.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared so the static Schema property can call it too. GetTableSchema does the work only
		''' once, because of its IsSchemaInitialized guard.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand when BaseSchema is Nothing, so shared members work without
		''' first creating an instance.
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
		''' Builds the description of D_Inscricoes, then stores it in BaseSchema and registers it
		''' with the provider, all inside the IsSchemaInitialized guard.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name here and in the AddSchema call below must stay identical.
				Dim schema As New TableSchema.Table("D_Inscricoes", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Add order sets the typed-column indexes: PK_Inscricoes 0, DataInscricao 1,
				' EstaEmProcessoRVCC 2, HorasFormacao 3, NDocIndentificacao 4, Nome 5, Processo 6
				' and Telefone 7.
				Dim colvarPk_Inscricoes As New TableSchema.TableColumn(schema)
				colvarPk_Inscricoes.ColumnName = "PK_Inscricoes"
				colvarPk_Inscricoes.DataType = DbType.Int32
				colvarPk_Inscricoes.MaxLength = 0
				' Auto-increment and non-nullable, so the database supplies the key value on
				' insert.
				colvarPk_Inscricoes.AutoIncrement = True
				colvarPk_Inscricoes.IsNullable = False
				colvarPk_Inscricoes.IsPrimaryKey = True
				colvarPk_Inscricoes.IsForeignKey = False
				colvarPk_Inscricoes.IsReadOnly = False
				schema.Columns.Add(colvarPk_Inscricoes)

				Dim colvarDataInscricao As New TableSchema.TableColumn(schema)
				colvarDataInscricao.ColumnName = "DataInscricao"
				colvarDataInscricao.DataType = DbType.DateTime
				colvarDataInscricao.MaxLength = 0
				colvarDataInscricao.AutoIncrement = False
				colvarDataInscricao.IsNullable = True
				colvarDataInscricao.IsPrimaryKey = False
				colvarDataInscricao.IsForeignKey = False
				colvarDataInscricao.IsReadOnly = False
				schema.Columns.Add(colvarDataInscricao)

				' Declared as a string column, so the property below exposes it as String and does
				' no conversion.
				Dim colvarEstaEmProcessoRVCC As New TableSchema.TableColumn(schema)
				colvarEstaEmProcessoRVCC.ColumnName = "EstaEmProcessoRVCC"
				colvarEstaEmProcessoRVCC.DataType = DbType.String
				colvarEstaEmProcessoRVCC.MaxLength = 0
				colvarEstaEmProcessoRVCC.AutoIncrement = False
				colvarEstaEmProcessoRVCC.IsNullable = True
				colvarEstaEmProcessoRVCC.IsPrimaryKey = False
				colvarEstaEmProcessoRVCC.IsForeignKey = False
				colvarEstaEmProcessoRVCC.IsReadOnly = False
				schema.Columns.Add(colvarEstaEmProcessoRVCC)

				' Also a string column, and handled as text with no numeric parsing in this class.
				Dim colvarHorasFormacao As New TableSchema.TableColumn(schema)
				colvarHorasFormacao.ColumnName = "HorasFormacao"
				colvarHorasFormacao.DataType = DbType.String
				colvarHorasFormacao.MaxLength = 0
				colvarHorasFormacao.AutoIncrement = False
				colvarHorasFormacao.IsNullable = True
				colvarHorasFormacao.IsPrimaryKey = False
				colvarHorasFormacao.IsForeignKey = False
				colvarHorasFormacao.IsReadOnly = False
				schema.Columns.Add(colvarHorasFormacao)

				Dim colvarNDocIndentificacao As New TableSchema.TableColumn(schema)
				colvarNDocIndentificacao.ColumnName = "NDocIndentificacao"
				colvarNDocIndentificacao.DataType = DbType.String
				colvarNDocIndentificacao.MaxLength = 0
				colvarNDocIndentificacao.AutoIncrement = False
				colvarNDocIndentificacao.IsNullable = True
				colvarNDocIndentificacao.IsPrimaryKey = False
				colvarNDocIndentificacao.IsForeignKey = False
				colvarNDocIndentificacao.IsReadOnly = False
				schema.Columns.Add(colvarNDocIndentificacao)

				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 0
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				Dim colvarProcesso As New TableSchema.TableColumn(schema)
				colvarProcesso.ColumnName = "Processo"
				colvarProcesso.DataType = DbType.String
				colvarProcesso.MaxLength = 0
				colvarProcesso.AutoIncrement = False
				colvarProcesso.IsNullable = True
				colvarProcesso.IsPrimaryKey = False
				colvarProcesso.IsForeignKey = False
				colvarProcesso.IsReadOnly = False
				schema.Columns.Add(colvarProcesso)

				Dim colvarTelefone As New TableSchema.TableColumn(schema)
				colvarTelefone.ColumnName = "Telefone"
				colvarTelefone.DataType = DbType.String
				colvarTelefone.MaxLength = 0
				colvarTelefone.AutoIncrement = False
				colvarTelefone.IsNullable = True
				colvarTelefone.IsPrimaryKey = False
				colvarTelefone.IsForeignKey = False
				colvarTelefone.IsReadOnly = False
				schema.Columns.Add(colvarTelefone)

				' Set before the provider registration, so later Schema reads return this object
				' instead of rebuilding it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_Inscricoes", schema)
			End If
		End Sub

		''' <summary>
		''' Uses the Schema property, so the schema is built first if nothing has built it yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a non-nullable Integer, matching the column's IsNullable = False.
		''' </summary>
		<XmlAttribute("Pk_Inscricoes")> _
		Public Property Pk_Inscricoes() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Inscricoes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Inscricoes, value)
			End Set
		End Property

		''' <summary>
		''' A null DataInscricao reads as 1 Jan 1900, the same as a stored 1900-01-01. Use
		''' DataInscricaoHasValue to distinguish them. XML serialization writes the placeholder for
		''' a null date.
		''' </summary>
		<XmlAttribute("DataInscricao")> _
		Public Property DataInscricao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInscricao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataInscricao, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized. Setting False clears DataInscricao to Nothing. Setting True fills in 1
		''' Jan 1900 only if the column is null, so an existing date such as 2020-09-15 stays as it
		''' is.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataInscricaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInscricao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInscricao)
				If Not value Then
					SetColumnValue(Columns.DataInscricao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataInscricao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' String properties pass values through unchanged, so a null column reads as Nothing and
		''' Nothing is stored as given.
		''' </summary>
		<XmlAttribute("EstaEmProcessoRVCC")> _
		Public Property EstaEmProcessoRVCC() As String
			Get
				Return GetColumnValue(Of String)(Columns.EstaEmProcessoRVCC)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EstaEmProcessoRVCC, value)
			End Set
		End Property

		<XmlAttribute("HorasFormacao")> _
		Public Property HorasFormacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.HorasFormacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HorasFormacao, value)
			End Set
		End Property

		''' <summary>
		''' The property and column both use the spelling NDocIndentificacao, and that exact string
		''' is what the column lookup needs.
		''' </summary>
		<XmlAttribute("NDocIndentificacao")> _
		Public Property NDocIndentificacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NDocIndentificacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NDocIndentificacao, value)
			End Set
		End Property

		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property

		<XmlAttribute("Processo")> _
		Public Property Processo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Processo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Processo, value)
			End Set
		End Property

		''' <summary>
		''' The last string column. All eight properties read and write through the names in the
		''' Columns structure.
		''' </summary>
		<XmlAttribute("Telefone")> _
		Public Property Telefone() As String
			Get
				Return GetColumnValue(Of String)(Columns.Telefone)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Telefone, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Returns columns by index position, which must match the Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_InscricoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataInscricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EstaEmProcessoRVCCColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property HorasFormacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NDocIndentificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ProcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 is the eighth and last column added, Telefone.
		''' </summary>
		Public Shared ReadOnly Property TelefoneColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names for this table, used by the properties and by callers of LoadByParam.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Satisfies the language rule that a structure declares at least one instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Inscricoes As String = "PK_Inscricoes"
			Public Shared DataInscricao As String = "DataInscricao"
			Public Shared EstaEmProcessoRVCC As String = "EstaEmProcessoRVCC"
			Public Shared HorasFormacao As String = "HorasFormacao"
			Public Shared NDocIndentificacao As String = "NDocIndentificacao"
			Public Shared Nome As String = "Nome"
			Public Shared Processo As String = "Processo"
			Public Shared Telefone As String = "Telefone"
		End Structure
#End Region
	End Class
End Namespace
