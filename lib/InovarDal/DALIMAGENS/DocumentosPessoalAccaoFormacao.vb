Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the DocumentosPessoalAccaoFormacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DocumentosPessoalAccaoFormacao
		Inherits ActiveRecord(Of DocumentosPessoalAccaoFormacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record meant for insertion. The shared schema is ensured first, because
		''' SetDefaults and the column accessors look columns up in it. MarkNew then flags the
		''' record as new, so a later save inserts it rather than updating it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, no defaults are applied at all, since SetDefaults is
		''' skipped here. When it is True, ForceDefaults is called instead. In both cases the record
		''' ends up marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared default-setting step used by the parameterless, key and column/value
		''' constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value (PK_DocumentosPessoalAccaoFormacao).
		''' Defaults are applied before LoadByKey runs.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching any single column. columnName is expected to be one of the Columns
		''' strings, for example Columns.Fk_Pessoal with an Integer value.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, because the property accessors and load methods read
		''' column metadata from the shared schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access. This lets shared members such as CreateQuery
		''' and the typed column properties work before any instance has been constructed.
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
		''' Builds the column list only when IsSchemaInitialized reports it is not yet set up, so
		''' repeated calls from constructors do no extra work. The table is bound to the provider
		''' named SubSonicProviderImagens.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("DocumentosPessoalAccaoFormacao", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and the typed column properties read them by
				' position. This one must stay at index 0: it is the non-nullable, auto-increment
				' primary key.
				Dim colvarPk_DocumentosPessoalAccaoFormacao As New TableSchema.TableColumn(schema)
				colvarPk_DocumentosPessoalAccaoFormacao.ColumnName = "PK_DocumentosPessoalAccaoFormacao"
				colvarPk_DocumentosPessoalAccaoFormacao.DataType = DbType.Int32
				colvarPk_DocumentosPessoalAccaoFormacao.MaxLength = 0
				colvarPk_DocumentosPessoalAccaoFormacao.AutoIncrement = True
				colvarPk_DocumentosPessoalAccaoFormacao.IsNullable = False
				colvarPk_DocumentosPessoalAccaoFormacao.IsPrimaryKey = True
				colvarPk_DocumentosPessoalAccaoFormacao.IsForeignKey = False
				colvarPk_DocumentosPessoalAccaoFormacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_DocumentosPessoalAccaoFormacao)

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				' Binary column holding the document content. It is nullable, so a row can exist
				' with no bytes stored.
				Dim colvarDocumento As New TableSchema.TableColumn(schema)
				colvarDocumento.ColumnName = "Documento"
				colvarDocumento.DataType = DbType.Binary
				colvarDocumento.MaxLength = 0
				colvarDocumento.AutoIncrement = False
				colvarDocumento.IsNullable = True
				colvarDocumento.IsPrimaryKey = False
				colvarDocumento.IsForeignKey = False
				colvarDocumento.IsReadOnly = False
				schema.Columns.Add(colvarDocumento)

				' Nullable integer flagged as a foreign key. ForeignKeyTableName only records
				' I_Pessoal as metadata; nothing in this class checks that the referenced row
				' exists.
				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				colvarFk_Pessoal.IsForeignKey = True
				colvarFk_Pessoal.IsReadOnly = False
				colvarFk_Pessoal.ForeignKeyTableName = "I_Pessoal"
				schema.Columns.Add(colvarFk_Pessoal)

				Dim colvarFk_PessoalAccaoFormacao As New TableSchema.TableColumn(schema)
				colvarFk_PessoalAccaoFormacao.ColumnName = "FK_PessoalAccaoFormacao"
				colvarFk_PessoalAccaoFormacao.DataType = DbType.Int32
				colvarFk_PessoalAccaoFormacao.MaxLength = 0
				colvarFk_PessoalAccaoFormacao.AutoIncrement = False
				colvarFk_PessoalAccaoFormacao.IsNullable = True
				colvarFk_PessoalAccaoFormacao.IsPrimaryKey = False
				colvarFk_PessoalAccaoFormacao.IsForeignKey = True
				colvarFk_PessoalAccaoFormacao.IsReadOnly = False
				colvarFk_PessoalAccaoFormacao.ForeignKeyTableName = "I_PessoalAccaoFormacao"
				schema.Columns.Add(colvarFk_PessoalAccaoFormacao)

				Dim colvarNomeFicheiro As New TableSchema.TableColumn(schema)
				colvarNomeFicheiro.ColumnName = "NomeFicheiro"
				colvarNomeFicheiro.DataType = DbType.String
				colvarNomeFicheiro.MaxLength = 0
				colvarNomeFicheiro.AutoIncrement = False
				colvarNomeFicheiro.IsNullable = True
				colvarNomeFicheiro.IsPrimaryKey = False
				colvarNomeFicheiro.IsForeignKey = False
				colvarNomeFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarNomeFicheiro)

				' A nullable, non-key, non-identity integer at index 6, separate from the real
				' primary key at index 0.
				Dim colvarPk_DocumentoPessoalAccaoFormacao As New TableSchema.TableColumn(schema)
				colvarPk_DocumentoPessoalAccaoFormacao.ColumnName = "PK_DocumentoPessoalAccaoFormacao"
				colvarPk_DocumentoPessoalAccaoFormacao.DataType = DbType.Int32
				colvarPk_DocumentoPessoalAccaoFormacao.MaxLength = 0
				colvarPk_DocumentoPessoalAccaoFormacao.AutoIncrement = False
				colvarPk_DocumentoPessoalAccaoFormacao.IsNullable = True
				colvarPk_DocumentoPessoalAccaoFormacao.IsPrimaryKey = False
				colvarPk_DocumentoPessoalAccaoFormacao.IsForeignKey = False
				colvarPk_DocumentoPessoalAccaoFormacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_DocumentoPessoalAccaoFormacao)

				' BaseSchema is shared by every instance of this type, so this single build serves
				' them all.
				BaseSchema = schema
				' Registers the table under its name with the same provider, so that provider can
				' resolve DocumentosPessoalAccaoFormacao when it generates SQL.
				DataService.Providers("SubSonicProviderImagens").AddSchema("DocumentosPessoalAccaoFormacao", schema)
			End If
		End Sub

		''' <summary>
		''' Going through Schema guarantees the table metadata exists before the query is created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer with no null handling, because the schema marks this column as
		''' non-nullable.
		''' </summary>
		<XmlAttribute("Pk_DocumentosPessoalAccaoFormacao")> _
		Public Property Pk_DocumentosPessoalAccaoFormacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_DocumentosPessoalAccaoFormacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DocumentosPessoalAccaoFormacao, value)
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("Documento")> _
		Public Property Documento() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.Documento)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.Documento, value)
			End Set
		End Property

		''' <summary>
		''' A NULL column is reported as 0, so an unset link and a link to 0 look the same. Check
		''' Fk_PessoalHasValue when that difference matters. The setter always stores a non-null
		''' value.
		''' </summary>
		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		''' <summary>
		''' The getter is True only when FK_Pessoal is not NULL. Setting False writes NULL. Setting
		''' True on a NULL column writes 0, while an existing value is left alone, so a stored 15
		''' stays 15. XmlIgnore keeps this derived flag out of XML output.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same NULL-to-0 mapping as Fk_Pessoal. Pair it with
		''' Fk_PessoalAccaoFormacaoHasValue to tell NULL apart from 0.
		''' </summary>
		<XmlAttribute("Fk_PessoalAccaoFormacao")> _
		Public Property Fk_PessoalAccaoFormacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalAccaoFormacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_PessoalAccaoFormacao, value)
			End Set
		End Property

		''' <summary>
		''' False clears the link to NULL. True only fills a NULL with 0 and never overwrites a
		''' value that is already set.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalAccaoFormacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalAccaoFormacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalAccaoFormacao)
				If Not value Then
					SetColumnValue(Columns.Fk_PessoalAccaoFormacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_PessoalAccaoFormacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeFicheiro")> _
		Public Property NomeFicheiro() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeFicheiro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeFicheiro, value)
			End Set
		End Property

		''' <summary>
		''' Returns 0 for NULL, since this column, unlike the index-0 key, allows nulls.
		''' </summary>
		<XmlAttribute("Pk_DocumentoPessoalAccaoFormacao")> _
		Public Property Pk_DocumentoPessoalAccaoFormacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_DocumentoPessoalAccaoFormacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DocumentoPessoalAccaoFormacao, value)
			End Set
		End Property

		''' <summary>
		''' Same rule as the other flags: False gives NULL, True on NULL gives 0, and True on an
		''' existing value changes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property Pk_DocumentoPessoalAccaoFormacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_DocumentoPessoalAccaoFormacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_DocumentoPessoalAccaoFormacao)
				If Not value Then
					SetColumnValue(Columns.Pk_DocumentoPessoalAccaoFormacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_DocumentoPessoalAccaoFormacao, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookup in the order GetTableSchema adds columns. Inserting or reordering a
		''' column there shifts every index used below.
		''' </summary>
		Public Shared ReadOnly Property Pk_DocumentosPessoalAccaoFormacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DocumentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				' Index 3 is FK_Pessoal because it is the fourth column added.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalAccaoFormacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_DocumentoPessoalAccaoFormacaoColumn() As TableSchema.TableColumn
			Get
				' Index 6 is the seventh and last column added.
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name strings that every property passes to GetColumnValue and
		''' SetColumnValue. Each string must equal the ColumnName set in GetTableSchema for the
		''' lookup to reach that column.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member; this
			''' field meets that rule and carries no data.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_DocumentosPessoalAccaoFormacao As String = "PK_DocumentosPessoalAccaoFormacao"
			Public Shared Descricao As String = "Descricao"
			Public Shared Documento As String = "Documento"
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared Fk_PessoalAccaoFormacao As String = "FK_PessoalAccaoFormacao"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
			Public Shared Pk_DocumentoPessoalAccaoFormacao As String = "PK_DocumentoPessoalAccaoFormacao"
		End Structure
#End Region
	End Class
End Namespace
