Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_EncarregadoEducacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EncarregadoEducacao
		Inherits ActiveRecord(Of EncarregadoEducacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Ensures the schema, applies SetDefaults, then calls MarkNew so the first save inserts a
		''' D_EncarregadoEducacao row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With True, ForceDefaults stands in for SetDefaults. With False, the new record gets no
		''' defaults before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Single private route to the base SetDefaults, used by three of the constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_EncarregadoEducacao equals keyID, with defaults applied before
		''' the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. columnName should come from the Columns structure; for example,
		''' Columns.Nif holds "NIF".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' First call of every constructor, so the schema exists before any column access.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand when BaseSchema is Nothing. This lets shared members such as
		''' CreateQuery and the typed column accessors run before any instance is created.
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
		''' Builds the fourteen-column schema once, guarded by IsSchemaInitialized. The Add order
		''' sets each index: 0 is the key, 1 DocIdent, 2 Email, 3 to 9 the seven foreign keys, 10
		''' NIF, 11 Nome, 12 Tipo and 13 Telemovel. The typed column accessors depend on those
		''' indices, so inserting or moving a column here shifts what they return.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_EncarregadoEducacao", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-incremented, non-nullable identity key, filled by the database on insert.
				Dim colvarPk_EncarregadoEducacao As New TableSchema.TableColumn(schema)
				colvarPk_EncarregadoEducacao.ColumnName = "PK_EncarregadoEducacao"
				colvarPk_EncarregadoEducacao.DataType = DbType.Int32
				colvarPk_EncarregadoEducacao.MaxLength = 0
				colvarPk_EncarregadoEducacao.AutoIncrement = True
				colvarPk_EncarregadoEducacao.IsNullable = False
				colvarPk_EncarregadoEducacao.IsPrimaryKey = True
				colvarPk_EncarregadoEducacao.IsForeignKey = False
				colvarPk_EncarregadoEducacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_EncarregadoEducacao)

				' DocIdent and Email are nullable strings with MaxLength 0, read and written
				' without any NULL substitution.
				Dim colvarDocIdent As New TableSchema.TableColumn(schema)
				colvarDocIdent.ColumnName = "DocIdent"
				colvarDocIdent.DataType = DbType.String
				colvarDocIdent.MaxLength = 0
				colvarDocIdent.AutoIncrement = False
				colvarDocIdent.IsNullable = True
				colvarDocIdent.IsPrimaryKey = False
				colvarDocIdent.IsForeignKey = False
				colvarDocIdent.IsReadOnly = False
				schema.Columns.Add(colvarDocIdent)

				Dim colvarEmail As New TableSchema.TableColumn(schema)
				colvarEmail.ColumnName = "Email"
				colvarEmail.DataType = DbType.String
				colvarEmail.MaxLength = 0
				colvarEmail.AutoIncrement = False
				colvarEmail.IsNullable = True
				colvarEmail.IsPrimaryKey = False
				colvarEmail.IsForeignKey = False
				colvarEmail.IsReadOnly = False
				schema.Columns.Add(colvarEmail)

				' First of seven nullable integer foreign keys. Each names its referenced table
				' through ForeignKeyTableName; this one names M_Concelho.
				Dim colvarFk_Concelho As New TableSchema.TableColumn(schema)
				colvarFk_Concelho.ColumnName = "FK_Concelho"
				colvarFk_Concelho.DataType = DbType.Int32
				colvarFk_Concelho.MaxLength = 0
				colvarFk_Concelho.AutoIncrement = False
				colvarFk_Concelho.IsNullable = True
				colvarFk_Concelho.IsPrimaryKey = False
				colvarFk_Concelho.IsForeignKey = True
				colvarFk_Concelho.IsReadOnly = False
				colvarFk_Concelho.ForeignKeyTableName = "M_Concelho"
				schema.Columns.Add(colvarFk_Concelho)

				' References M_Distrito. It is nullable like the other foreign keys, so its
				' property pair below maps NULL the same way.
				Dim colvarFk_Distrito As New TableSchema.TableColumn(schema)
				colvarFk_Distrito.ColumnName = "FK_Distrito"
				colvarFk_Distrito.DataType = DbType.Int32
				colvarFk_Distrito.MaxLength = 0
				colvarFk_Distrito.AutoIncrement = False
				colvarFk_Distrito.IsNullable = True
				colvarFk_Distrito.IsPrimaryKey = False
				colvarFk_Distrito.IsForeignKey = True
				colvarFk_Distrito.IsReadOnly = False
				colvarFk_Distrito.ForeignKeyTableName = "M_Distrito"
				schema.Columns.Add(colvarFk_Distrito)

				' References M_FormacaoProfissional, at index 5.
				Dim colvarFk_FormacaoProfissional As New TableSchema.TableColumn(schema)
				colvarFk_FormacaoProfissional.ColumnName = "FK_FormacaoProfissional"
				colvarFk_FormacaoProfissional.DataType = DbType.Int32
				colvarFk_FormacaoProfissional.MaxLength = 0
				colvarFk_FormacaoProfissional.AutoIncrement = False
				colvarFk_FormacaoProfissional.IsNullable = True
				colvarFk_FormacaoProfissional.IsPrimaryKey = False
				colvarFk_FormacaoProfissional.IsForeignKey = True
				colvarFk_FormacaoProfissional.IsReadOnly = False
				colvarFk_FormacaoProfissional.ForeignKeyTableName = "M_FormacaoProfissional"
				schema.Columns.Add(colvarFk_FormacaoProfissional)

				' References M_Nacionalidade, at index 6.
				Dim colvarFk_Nacionalidade As New TableSchema.TableColumn(schema)
				colvarFk_Nacionalidade.ColumnName = "FK_Nacionalidade"
				colvarFk_Nacionalidade.DataType = DbType.Int32
				colvarFk_Nacionalidade.MaxLength = 0
				colvarFk_Nacionalidade.AutoIncrement = False
				colvarFk_Nacionalidade.IsNullable = True
				colvarFk_Nacionalidade.IsPrimaryKey = False
				colvarFk_Nacionalidade.IsForeignKey = True
				colvarFk_Nacionalidade.IsReadOnly = False
				colvarFk_Nacionalidade.ForeignKeyTableName = "M_Nacionalidade"
				schema.Columns.Add(colvarFk_Nacionalidade)

				' References M_Naturalidade, at index 7.
				Dim colvarFk_Naturalidade As New TableSchema.TableColumn(schema)
				colvarFk_Naturalidade.ColumnName = "FK_Naturalidade"
				colvarFk_Naturalidade.DataType = DbType.Int32
				colvarFk_Naturalidade.MaxLength = 0
				colvarFk_Naturalidade.AutoIncrement = False
				colvarFk_Naturalidade.IsNullable = True
				colvarFk_Naturalidade.IsPrimaryKey = False
				colvarFk_Naturalidade.IsForeignKey = True
				colvarFk_Naturalidade.IsReadOnly = False
				colvarFk_Naturalidade.ForeignKeyTableName = "M_Naturalidade"
				schema.Columns.Add(colvarFk_Naturalidade)

				' References M_Profissao, at index 8.
				Dim colvarFk_Profissao As New TableSchema.TableColumn(schema)
				colvarFk_Profissao.ColumnName = "FK_Profissao"
				colvarFk_Profissao.DataType = DbType.Int32
				colvarFk_Profissao.MaxLength = 0
				colvarFk_Profissao.AutoIncrement = False
				colvarFk_Profissao.IsNullable = True
				colvarFk_Profissao.IsPrimaryKey = False
				colvarFk_Profissao.IsForeignKey = True
				colvarFk_Profissao.IsReadOnly = False
				colvarFk_Profissao.ForeignKeyTableName = "M_Profissao"
				schema.Columns.Add(colvarFk_Profissao)

				' References M_SituacaoEmprego, the last foreign key, at index 9.
				Dim colvarFk_SituacaoEmprego As New TableSchema.TableColumn(schema)
				colvarFk_SituacaoEmprego.ColumnName = "FK_SituacaoEmprego"
				colvarFk_SituacaoEmprego.DataType = DbType.Int32
				colvarFk_SituacaoEmprego.MaxLength = 0
				colvarFk_SituacaoEmprego.AutoIncrement = False
				colvarFk_SituacaoEmprego.IsNullable = True
				colvarFk_SituacaoEmprego.IsPrimaryKey = False
				colvarFk_SituacaoEmprego.IsForeignKey = True
				colvarFk_SituacaoEmprego.IsReadOnly = False
				colvarFk_SituacaoEmprego.ForeignKeyTableName = "M_SituacaoEmprego"
				schema.Columns.Add(colvarFk_SituacaoEmprego)

				' NIF is stored as a nullable Int32, not as text, so the Nif property reports NULL
				' as 0 just like the foreign keys.
				Dim colvarNif As New TableSchema.TableColumn(schema)
				colvarNif.ColumnName = "NIF"
				colvarNif.DataType = DbType.Int32
				colvarNif.MaxLength = 0
				colvarNif.AutoIncrement = False
				colvarNif.IsNullable = True
				colvarNif.IsPrimaryKey = False
				colvarNif.IsForeignKey = False
				colvarNif.IsReadOnly = False
				schema.Columns.Add(colvarNif)

				' Nome is a nullable string at index 11.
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

				' Tipo is a nullable Int32 with IsForeignKey False, so the schema ties it to no
				' referenced table.
				Dim colvarTipo As New TableSchema.TableColumn(schema)
				colvarTipo.ColumnName = "Tipo"
				colvarTipo.DataType = DbType.Int32
				colvarTipo.MaxLength = 0
				colvarTipo.AutoIncrement = False
				colvarTipo.IsNullable = True
				colvarTipo.IsPrimaryKey = False
				colvarTipo.IsForeignKey = False
				colvarTipo.IsReadOnly = False
				schema.Columns.Add(colvarTipo)

				' Telemovel is the last column added, at index 13, and is held as a string.
				Dim colvarTelemovel As New TableSchema.TableColumn(schema)
				colvarTelemovel.ColumnName = "Telemovel"
				colvarTelemovel.DataType = DbType.String
				colvarTelemovel.MaxLength = 0
				colvarTelemovel.AutoIncrement = False
				colvarTelemovel.IsNullable = True
				colvarTelemovel.IsPrimaryKey = False
				colvarTelemovel.IsForeignKey = False
				colvarTelemovel.IsReadOnly = False
				schema.Columns.Add(colvarTelemovel)

				' Saves the schema on the class and registers it with the named provider under
				' "D_EncarregadoEducacao".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("D_EncarregadoEducacao", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a Query over D_EncarregadoEducacao, building the schema first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Key column read as a plain Integer; being non-nullable, it has no HasValue companion.
		''' </summary>
		<XmlAttribute("Pk_EncarregadoEducacao")> _
		Public Property Pk_EncarregadoEducacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EncarregadoEducacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EncarregadoEducacao, value)
			End Set
		End Property

		''' <summary>
		''' Text properties pass values straight to and from the column, with no 0-for-NULL mapping.
		''' </summary>
		<XmlAttribute("DocIdent")> _
		Public Property DocIdent() As String
			Get
				Return GetColumnValue(Of String)(Columns.DocIdent)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DocIdent, value)
			End Set
		End Property

		<XmlAttribute("Email")> _
		Public Property Email() As String
			Get
				Return GetColumnValue(Of String)(Columns.Email)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Email, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, so a missing FK_Concelho and a stored 0 look alike; Fk_ConcelhoHasValue
		''' separates them. Writing any Integer makes the column non-null.
		''' </summary>
		<XmlAttribute("Fk_Concelho")> _
		Public Property Fk_Concelho() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Concelho)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Concelho, value)
			End Set
		End Property

		''' <summary>
		''' False sets FK_Concelho to NULL, and True sets it to 0 only when it is NULL. For example,
		''' NULL then True gives 0; 5 then True keeps 5; 5 then False gives NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ConcelhoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Concelho) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Concelho)
				If Not value Then
					SetColumnValue(Columns.Fk_Concelho, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Concelho, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 mapping for FK_Distrito. Together with Fk_DistritoHasValue, this covers
		''' the three states: NULL, 0 and any other key.
		''' </summary>
		<XmlAttribute("Fk_Distrito")> _
		Public Property Fk_Distrito() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Distrito)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Distrito, value)
			End Set
		End Property

		''' <summary>
		''' Turning this on never overwrites a present value; only a NULL becomes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DistritoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Distrito) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Distrito)
				If Not value Then
					SetColumnValue(Columns.Fk_Distrito, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Distrito, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns 0 when FK_FormacaoProfissional is NULL, otherwise the stored key.
		''' </summary>
		<XmlAttribute("Fk_FormacaoProfissional")> _
		Public Property Fk_FormacaoProfissional() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FormacaoProfissional)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FormacaoProfissional, value)
			End Set
		End Property

		''' <summary>
		''' False clears FK_FormacaoProfissional to NULL; True puts 0 only into a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FormacaoProfissionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FormacaoProfissional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FormacaoProfissional)
				If Not value Then
					SetColumnValue(Columns.Fk_FormacaoProfissional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FormacaoProfissional, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reports a NULL FK_Nacionalidade as 0; check Fk_NacionalidadeHasValue before trusting a
		''' 0.
		''' </summary>
		<XmlAttribute("Fk_Nacionalidade")> _
		Public Property Fk_Nacionalidade() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Nacionalidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Nacionalidade, value)
			End Set
		End Property

		''' <summary>
		''' True leaves an existing FK_Nacionalidade unchanged and fills 0 only into a NULL; False
		''' stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_NacionalidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Nacionalidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Nacionalidade)
				If Not value Then
					SetColumnValue(Columns.Fk_Nacionalidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Nacionalidade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns 0 for a NULL FK_Naturalidade, so 0 here may mean no reference.
		''' </summary>
		<XmlAttribute("Fk_Naturalidade")> _
		Public Property Fk_Naturalidade() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Naturalidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Naturalidade, value)
			End Set
		End Property

		''' <summary>
		''' Clearing writes NULL; enabling writes 0 only if FK_Naturalidade was NULL, keeping any
		''' present key.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_NaturalidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Naturalidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Naturalidade)
				If Not value Then
					SetColumnValue(Columns.Fk_Naturalidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Naturalidade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL FK_Profissao reads as 0; the setter stores the given Integer as is.
		''' </summary>
		<XmlAttribute("Fk_Profissao")> _
		Public Property Fk_Profissao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Profissao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Profissao, value)
			End Set
		End Property

		''' <summary>
		''' False nulls FK_Profissao; True fills 0 only when the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfissaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Profissao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Profissao)
				If Not value Then
					SetColumnValue(Columns.Fk_Profissao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Profissao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns 0 for a NULL FK_SituacaoEmprego, otherwise the stored key.
		''' </summary>
		<XmlAttribute("Fk_SituacaoEmprego")> _
		Public Property Fk_SituacaoEmprego() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoEmprego)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_SituacaoEmprego, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL to FK_SituacaoEmprego; True writes 0 only over a NULL, so an existing
		''' key such as 3 stays 3.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SituacaoEmpregoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoEmprego) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoEmprego)
				If Not value Then
					SetColumnValue(Columns.Fk_SituacaoEmprego, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_SituacaoEmprego, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NIF uses the same nullable mapping: NULL reads as 0, so check NifHasValue before
		''' treating 0 as a stored number.
		''' </summary>
		<XmlAttribute("Nif")> _
		Public Property Nif() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Nif)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Nif, value)
			End Set
		End Property

		''' <summary>
		''' With NIF NULL, setting True stores 0. With NIF set, True changes nothing and False
		''' stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property NifHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Nif) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Nif)
				If Not value Then
					SetColumnValue(Columns.Nif, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nif, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Nome is text and passes through unchanged in both directions.
		''' </summary>
		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property

		''' <summary>
		''' Tipo reads 0 when NULL; TipoHasValue distinguishes that from a stored 0.
		''' </summary>
		<XmlAttribute("Tipo")> _
		Public Property Tipo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Tipo, value)
			End Set
		End Property

		''' <summary>
		''' False stores NULL in Tipo; True stores 0 only when Tipo is NULL, leaving any other value
		''' in place.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo)
				If Not value Then
					SetColumnValue(Columns.Tipo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Tipo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Telemovel is a string column, read and written as is.
		''' </summary>
		<XmlAttribute("Telemovel")> _
		Public Property Telemovel() As String
			Get
				Return GetColumnValue(Of String)(Columns.Telemovel)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Telemovel, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Reads Schema.Columns at position 0. Each accessor below uses the index fixed by the Add
		''' order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_EncarregadoEducacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DocIdentColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3, the first of the foreign-key columns.
		''' </summary>
		Public Shared ReadOnly Property Fk_ConcelhoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DistritoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FormacaoProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NacionalidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NaturalidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfissaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9, the last of the foreign keys.
		''' </summary>
		Public Shared ReadOnly Property Fk_SituacaoEmpregoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10 holds NIF.
		''' </summary>
		Public Shared ReadOnly Property NifColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13, the final column added.
		''' </summary>
		Public Shared ReadOnly Property TelemovelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Name strings used by GetColumnValue, SetColumnValue and LoadByParam. Each must equal a
		''' ColumnName in GetTableSchema, including casing such as "NIF" and the "FK_" prefixes,
		''' even though the member names use "Nif" and "Fk_".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_EncarregadoEducacao As String = "PK_EncarregadoEducacao"
			Public Shared DocIdent As String = "DocIdent"
			Public Shared Email As String = "Email"
			Public Shared Fk_Concelho As String = "FK_Concelho"
			Public Shared Fk_Distrito As String = "FK_Distrito"
			Public Shared Fk_FormacaoProfissional As String = "FK_FormacaoProfissional"
			Public Shared Fk_Nacionalidade As String = "FK_Nacionalidade"
			Public Shared Fk_Naturalidade As String = "FK_Naturalidade"
			Public Shared Fk_Profissao As String = "FK_Profissao"
			Public Shared Fk_SituacaoEmprego As String = "FK_SituacaoEmprego"
			Public Shared Nif As String = "NIF"
			Public Shared Nome As String = "Nome"
			Public Shared Tipo As String = "Tipo"
			Public Shared Telemovel As String = "Telemovel"
		End Structure
#End Region
	End Class
End Namespace
