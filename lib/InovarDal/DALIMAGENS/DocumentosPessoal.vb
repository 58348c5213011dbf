Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the DocumentosPessoal table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DocumentosPessoal
		Inherits ActiveRecord(Of DocumentosPessoal)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved row. The schema is set up first because SetDefaults and MarkNew work
		''' from the column list; MarkNew makes a later Save perform an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this overload never calls SetDefaults. Passing
		''' False leaves every column unset, and passing True applies ForceDefaults instead.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the constructors that apply defaults, so all of them reach SetDefaults the
		''' same way.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads by primary key, meaning the PK_DocumentosPessoal value, not PK_DocumentoPessoal.
		''' The row is not marked new here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one named column. Use a Columns field so the name matches the schema exactly,
		''' including upper-case prefixes such as FK_Pessoal.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called before any column access by every constructor and by Schema. It forwards to
		''' GetTableSchema, which does nothing once the schema exists.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor: builds the schema when BaseSchema is Nothing, so shared members can be
		''' used with no instance created.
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
		''' Defines eleven columns once per type; the IsSchemaInitialized check skips all of this on
		''' later calls. The completed table becomes BaseSchema and is added to the
		''' SubSonicProviderImagens provider under the name DocumentosPessoal. The typed column
		''' properties depend on the exact order of the Add calls.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("DocumentosPessoal", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Position 0 and the only column marked IsPrimaryKey. It is auto-increment and not
				' nullable, so its value is assigned by the database.
				Dim colvarPk_DocumentosPessoal As New TableSchema.TableColumn(schema)
				colvarPk_DocumentosPessoal.ColumnName = "PK_DocumentosPessoal"
				colvarPk_DocumentosPessoal.DataType = DbType.Int32
				colvarPk_DocumentosPessoal.MaxLength = 0
				colvarPk_DocumentosPessoal.AutoIncrement = True
				colvarPk_DocumentosPessoal.IsNullable = False
				colvarPk_DocumentosPessoal.IsPrimaryKey = True
				colvarPk_DocumentosPessoal.IsForeignKey = False
				colvarPk_DocumentosPessoal.IsReadOnly = False
				schema.Columns.Add(colvarPk_DocumentosPessoal)

				' Nullable date at position 1. The DataDocumento property turns NULL into
				' 1900-01-01.
				Dim colvarDataDocumento As New TableSchema.TableColumn(schema)
				colvarDataDocumento.ColumnName = "DataDocumento"
				colvarDataDocumento.DataType = DbType.DateTime
				colvarDataDocumento.MaxLength = 0
				colvarDataDocumento.AutoIncrement = False
				colvarDataDocumento.IsNullable = True
				colvarDataDocumento.IsPrimaryKey = False
				colvarDataDocumento.IsForeignKey = False
				colvarDataDocumento.IsReadOnly = False
				schema.Columns.Add(colvarDataDocumento)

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

				' Free-text string at position 4, nullable like every column except the key.
				Dim colvarEntidade As New TableSchema.TableColumn(schema)
				colvarEntidade.ColumnName = "Entidade"
				colvarEntidade.DataType = DbType.String
				colvarEntidade.MaxLength = 0
				colvarEntidade.AutoIncrement = False
				colvarEntidade.IsNullable = True
				colvarEntidade.IsPrimaryKey = False
				colvarEntidade.IsForeignKey = False
				colvarEntidade.IsReadOnly = False
				schema.Columns.Add(colvarEntidade)

				' Nullable foreign key whose parent is I_Pessoal. When NULL, the Fk_Pessoal
				' property returns 0.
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

				' Second nullable foreign key, pointing at I_TipoCategoriaDocumento. Either
				' foreign key may be absent independently of the other.
				Dim colvarFk_TipoCategoriaDocumento As New TableSchema.TableColumn(schema)
				colvarFk_TipoCategoriaDocumento.ColumnName = "FK_TipoCategoriaDocumento"
				colvarFk_TipoCategoriaDocumento.DataType = DbType.Int32
				colvarFk_TipoCategoriaDocumento.MaxLength = 0
				colvarFk_TipoCategoriaDocumento.AutoIncrement = False
				colvarFk_TipoCategoriaDocumento.IsNullable = True
				colvarFk_TipoCategoriaDocumento.IsPrimaryKey = False
				colvarFk_TipoCategoriaDocumento.IsForeignKey = True
				colvarFk_TipoCategoriaDocumento.IsReadOnly = False
				colvarFk_TipoCategoriaDocumento.ForeignKeyTableName = "I_TipoCategoriaDocumento"
				schema.Columns.Add(colvarFk_TipoCategoriaDocumento)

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

				Dim colvarNumeroDocumento As New TableSchema.TableColumn(schema)
				colvarNumeroDocumento.ColumnName = "NumeroDocumento"
				colvarNumeroDocumento.DataType = DbType.String
				colvarNumeroDocumento.MaxLength = 0
				colvarNumeroDocumento.AutoIncrement = False
				colvarNumeroDocumento.IsNullable = True
				colvarNumeroDocumento.IsPrimaryKey = False
				colvarNumeroDocumento.IsForeignKey = False
				colvarNumeroDocumento.IsReadOnly = False
				schema.Columns.Add(colvarNumeroDocumento)

				' Despite its PK_ prefix, this is an ordinary nullable Int32 with IsPrimaryKey
				' False and no auto-increment. The table's key is PK_DocumentosPessoal above,
				' whose name differs by one letter.
				Dim colvarPk_DocumentoPessoal As New TableSchema.TableColumn(schema)
				colvarPk_DocumentoPessoal.ColumnName = "PK_DocumentoPessoal"
				colvarPk_DocumentoPessoal.DataType = DbType.Int32
				colvarPk_DocumentoPessoal.MaxLength = 0
				colvarPk_DocumentoPessoal.AutoIncrement = False
				colvarPk_DocumentoPessoal.IsNullable = True
				colvarPk_DocumentoPessoal.IsPrimaryKey = False
				colvarPk_DocumentoPessoal.IsForeignKey = False
				colvarPk_DocumentoPessoal.IsReadOnly = False
				schema.Columns.Add(colvarPk_DocumentoPessoal)

				' Nullable Boolean at position 10, so the database can hold true, false or NULL.
				' The property below folds NULL into False.
				Dim colvarSinalizacaoRGPD As New TableSchema.TableColumn(schema)
				colvarSinalizacaoRGPD.ColumnName = "SinalizacaoRGPD"
				colvarSinalizacaoRGPD.DataType = DbType.Boolean
				colvarSinalizacaoRGPD.MaxLength = 0
				colvarSinalizacaoRGPD.AutoIncrement = False
				colvarSinalizacaoRGPD.IsNullable = True
				colvarSinalizacaoRGPD.IsPrimaryKey = False
				colvarSinalizacaoRGPD.IsForeignKey = False
				colvarSinalizacaoRGPD.IsReadOnly = False
				schema.Columns.Add(colvarSinalizacaoRGPD)

				' Set only after all eleven columns are in place, so Schema and the positional
				' lookups always see the full list.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("DocumentosPessoal", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a query over this table's schema. Using Schema instead of BaseSchema ensures the
		''' columns exist before the query is created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DocumentosPessoal")> _
		Public Property Pk_DocumentosPessoal() As Integer
			Get
				' Read straight as Integer because the key column is not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_DocumentosPessoal)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DocumentosPessoal, value)
			End Set
		End Property

		<XmlAttribute("DataDocumento")> _
		Public Property DataDocumento() As DateTime
			Get
				' NULL reads as 1900-01-01. For example, a row with no DataDocumento returns that
				' date and DataDocumentoHasValue = False.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDocumento)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataDocumento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataDocumentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDocumento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 1900-01-01 only if the column is NULL, so an
				' existing date is never overwritten by this setter.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDocumento)
				If Not value Then
					SetColumnValue(Columns.DataDocumento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataDocumento, New DateTime(1900, 1, 1))
				End If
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

		<XmlAttribute("Entidade")> _
		Public Property Entidade() As String
			Get
				Return GetColumnValue(Of String)(Columns.Entidade)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Entidade, value)
			End Set
		End Property

		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				' NULL reads as 0, so check Fk_PessoalHasValue before using the result as a
				' reference into I_Pessoal.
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

		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' On a NULL column, setting True stores 0 as the foreign key. Setting True again
				' afterwards changes nothing, since the value is no longer NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoCategoriaDocumento")> _
		Public Property Fk_TipoCategoriaDocumento() As Integer
			Get
				' Same NULL-to-0 mapping as Fk_Pessoal. A result of 0 with
				' Fk_TipoCategoriaDocumentoHasValue False means no value is stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoCategoriaDocumento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoCategoriaDocumento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoCategoriaDocumentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoCategoriaDocumento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL, and True supplies 0 only when it is empty,
				' keeping any existing key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoCategoriaDocumento)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoCategoriaDocumento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoCategoriaDocumento, 0)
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

		<XmlAttribute("NumeroDocumento")> _
		Public Property NumeroDocumento() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumeroDocumento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumeroDocumento, value)
			End Set
		End Property

		<XmlAttribute("Pk_DocumentoPessoal")> _
		Public Property Pk_DocumentoPessoal() As Integer
			Get
				' This reads the non-key PK_DocumentoPessoal column, with NULL mapped to 0. It is
				' separate from the record's real key, Pk_DocumentosPessoal.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_DocumentoPessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DocumentoPessoal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Pk_DocumentoPessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_DocumentoPessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same HasValue pattern as the foreign keys: False writes NULL, and True writes 0
				' only over NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_DocumentoPessoal)
				If Not value Then
					SetColumnValue(Columns.Pk_DocumentoPessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_DocumentoPessoal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("SinalizacaoRGPD")> _
		Public Property SinalizacaoRGPD() As Boolean
			Get
				' NULL reads as False, so False here may mean either a stored false or no value.
				' For example, a NULL row gives SinalizacaoRGPD = False and
				' SinalizacaoRGPDHasValue = False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SinalizacaoRGPD)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SinalizacaoRGPD, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SinalizacaoRGPDHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SinalizacaoRGPD) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' On a NULL column, setting True stores False. HasValue then reads True while
				' SinalizacaoRGPD still reads False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SinalizacaoRGPD)
				If Not value Then
					SetColumnValue(Columns.SinalizacaoRGPD, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SinalizacaoRGPD, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_DocumentosPessoalColumn() As TableSchema.TableColumn
			Get
				' Index 0 corresponds to the first Add in GetTableSchema. Every index in this
				' region must follow that order, so adding or moving a column there requires
				' renumbering here.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataDocumentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DocumentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property EntidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoCategoriaDocumentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroDocumentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_DocumentoPessoalColumn() As TableSchema.TableColumn
			Get
				' Index 9 is the non-key PK_DocumentoPessoal column, not the primary key returned
				' by Pk_DocumentosPessoalColumn.
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property SinalizacaoRGPDColumn() As TableSchema.TableColumn
			Get
				' Index 10 is the last of the eleven columns, SinalizacaoRGPD.
				Return Schema.Columns(10)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Exact column names passed to GetColumnValue, SetColumnValue and LoadByParam. The strings
		''' keep the database's PK_ and FK_ casing, while the matching property names use Pk_ and
		''' Fk_.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' The only instance member, present because a Visual Basic structure needs at least
			''' one. All column names are Shared fields.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_DocumentosPessoal As String = "PK_DocumentosPessoal"
			Public Shared DataDocumento As String = "DataDocumento"
			Public Shared Descricao As String = "Descricao"
			Public Shared Documento As String = "Documento"
			Public Shared Entidade As String = "Entidade"
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared Fk_TipoCategoriaDocumento As String = "FK_TipoCategoriaDocumento"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
			Public Shared NumeroDocumento As String = "NumeroDocumento"
			Public Shared Pk_DocumentoPessoal As String = "PK_DocumentoPessoal"
			Public Shared SinalizacaoRGPD As String = "SinalizacaoRGPD"
		End Structure
#End Region
	End Class
End Namespace
