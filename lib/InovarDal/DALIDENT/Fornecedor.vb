Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Fornecedor table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Fornecedor
		Inherits ActiveRecord(Of Fornecedor)

#Region ".ctors and Default Settings"
		''' <summary>
		''' New supplier record. The schema is built first, then SetDefaults runs, then the record
		''' is flagged new with MarkNew.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Only the True branch applies defaults, through ForceDefaults. With False, every column
		''' starts without a default.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the parameterless and loading constructors, so all three apply the same
		''' SetDefaults step.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads by primary key, usually the integer PK_Fornecedor. Defaults are set first, and the
		''' load then fills the record.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column named in Columns, e.g. Columns.Nif with a string value. Both
		''' arguments are passed through unchanged.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' First step of every constructor. The schema is built only on the first call, because
		''' GetTableSchema checks IsSchemaInitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the definition on demand when BaseSchema is Nothing, which lets shared callers
		''' use it before any Fornecedor is constructed.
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
		''' Defines 22 columns, indices 0 to 21, in the order the typed column properties below rely
		''' on. Only PK_Fornecedor is the key, auto-incremented and non-nullable. Every column is
		''' given MaxLength 0.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_Fornecedor", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key column is the only one marked auto-increment and non-nullable.
				Dim colvarPk_Fornecedor As New TableSchema.TableColumn(schema)
				colvarPk_Fornecedor.ColumnName = "PK_Fornecedor"
				colvarPk_Fornecedor.DataType = DbType.Int32
				colvarPk_Fornecedor.MaxLength = 0
				colvarPk_Fornecedor.AutoIncrement = True
				colvarPk_Fornecedor.IsNullable = False
				colvarPk_Fornecedor.IsPrimaryKey = True
				colvarPk_Fornecedor.IsForeignKey = False
				colvarPk_Fornecedor.IsReadOnly = False
				schema.Columns.Add(colvarPk_Fornecedor)

				' Activo is a nullable Boolean, so the column can hold true, false or null. The
				' property maps null to False.
				Dim colvarActivo As New TableSchema.TableColumn(schema)
				colvarActivo.ColumnName = "Activo"
				colvarActivo.DataType = DbType.Boolean
				colvarActivo.MaxLength = 0
				colvarActivo.AutoIncrement = False
				colvarActivo.IsNullable = True
				colvarActivo.IsPrimaryKey = False
				colvarActivo.IsForeignKey = False
				colvarActivo.IsReadOnly = False
				schema.Columns.Add(colvarActivo)

				' CodigoFornecedor is an ordinary nullable string, not marked as a key or foreign
				' key.
				Dim colvarCodigoFornecedor As New TableSchema.TableColumn(schema)
				colvarCodigoFornecedor.ColumnName = "CodigoFornecedor"
				colvarCodigoFornecedor.DataType = DbType.String
				colvarCodigoFornecedor.MaxLength = 0
				colvarCodigoFornecedor.AutoIncrement = False
				colvarCodigoFornecedor.IsNullable = True
				colvarCodigoFornecedor.IsPrimaryKey = False
				colvarCodigoFornecedor.IsForeignKey = False
				colvarCodigoFornecedor.IsReadOnly = False
				schema.Columns.Add(colvarCodigoFornecedor)

				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 0
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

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

				Dim colvarFax As New TableSchema.TableColumn(schema)
				colvarFax.ColumnName = "Fax"
				colvarFax.DataType = DbType.String
				colvarFax.MaxLength = 0
				colvarFax.AutoIncrement = False
				colvarFax.IsNullable = True
				colvarFax.IsPrimaryKey = False
				colvarFax.IsForeignKey = False
				colvarFax.IsReadOnly = False
				schema.Columns.Add(colvarFax)

				' Three Int32 foreign keys follow, to D_Aluno, D_CodigoPostal and D_Escola. All
				' are nullable, so a supplier need not be linked to any of them.
				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = True
				colvarFk_Aluno.IsReadOnly = False
				colvarFk_Aluno.ForeignKeyTableName = "D_Aluno"
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarFk_CodigoPostal As New TableSchema.TableColumn(schema)
				colvarFk_CodigoPostal.ColumnName = "FK_CodigoPostal"
				colvarFk_CodigoPostal.DataType = DbType.Int32
				colvarFk_CodigoPostal.MaxLength = 0
				colvarFk_CodigoPostal.AutoIncrement = False
				colvarFk_CodigoPostal.IsNullable = True
				colvarFk_CodigoPostal.IsPrimaryKey = False
				colvarFk_CodigoPostal.IsForeignKey = True
				colvarFk_CodigoPostal.IsReadOnly = False
				colvarFk_CodigoPostal.ForeignKeyTableName = "D_CodigoPostal"
				schema.Columns.Add(colvarFk_CodigoPostal)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarIban As New TableSchema.TableColumn(schema)
				colvarIban.ColumnName = "Iban"
				colvarIban.DataType = DbType.String
				colvarIban.MaxLength = 0
				colvarIban.AutoIncrement = False
				colvarIban.IsNullable = True
				colvarIban.IsPrimaryKey = False
				colvarIban.IsForeignKey = False
				colvarIban.IsReadOnly = False
				schema.Columns.Add(colvarIban)

				Dim colvarMorada As New TableSchema.TableColumn(schema)
				colvarMorada.ColumnName = "Morada"
				colvarMorada.DataType = DbType.String
				colvarMorada.MaxLength = 0
				colvarMorada.AutoIncrement = False
				colvarMorada.IsNullable = True
				colvarMorada.IsPrimaryKey = False
				colvarMorada.IsForeignKey = False
				colvarMorada.IsReadOnly = False
				schema.Columns.Add(colvarMorada)

				Dim colvarNib As New TableSchema.TableColumn(schema)
				colvarNib.ColumnName = "Nib"
				colvarNib.DataType = DbType.String
				colvarNib.MaxLength = 0
				colvarNib.AutoIncrement = False
				colvarNib.IsNullable = True
				colvarNib.IsPrimaryKey = False
				colvarNib.IsForeignKey = False
				colvarNib.IsReadOnly = False
				schema.Columns.Add(colvarNib)

				Dim colvarNif As New TableSchema.TableColumn(schema)
				colvarNif.ColumnName = "Nif"
				colvarNif.DataType = DbType.String
				colvarNif.MaxLength = 0
				colvarNif.AutoIncrement = False
				colvarNif.IsNullable = True
				colvarNif.IsPrimaryKey = False
				colvarNif.IsForeignKey = False
				colvarNif.IsReadOnly = False
				schema.Columns.Add(colvarNif)

				Dim colvarNiss As New TableSchema.TableColumn(schema)
				colvarNiss.ColumnName = "Niss"
				colvarNiss.DataType = DbType.String
				colvarNiss.MaxLength = 0
				colvarNiss.AutoIncrement = False
				colvarNiss.IsNullable = True
				colvarNiss.IsPrimaryKey = False
				colvarNiss.IsForeignKey = False
				colvarNiss.IsReadOnly = False
				schema.Columns.Add(colvarNiss)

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

				Dim colvarObservacoes As New TableSchema.TableColumn(schema)
				colvarObservacoes.ColumnName = "Observacoes"
				colvarObservacoes.DataType = DbType.String
				colvarObservacoes.MaxLength = 0
				colvarObservacoes.AutoIncrement = False
				colvarObservacoes.IsNullable = True
				colvarObservacoes.IsPrimaryKey = False
				colvarObservacoes.IsForeignKey = False
				colvarObservacoes.IsReadOnly = False
				schema.Columns.Add(colvarObservacoes)

				Dim colvarSwift_Bic As New TableSchema.TableColumn(schema)
				colvarSwift_Bic.ColumnName = "Swift_Bic"
				colvarSwift_Bic.DataType = DbType.String
				colvarSwift_Bic.MaxLength = 0
				colvarSwift_Bic.AutoIncrement = False
				colvarSwift_Bic.IsNullable = True
				colvarSwift_Bic.IsPrimaryKey = False
				colvarSwift_Bic.IsForeignKey = False
				colvarSwift_Bic.IsReadOnly = False
				schema.Columns.Add(colvarSwift_Bic)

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

				Dim colvarTipoFornecedor As New TableSchema.TableColumn(schema)
				colvarTipoFornecedor.ColumnName = "TipoFornecedor"
				colvarTipoFornecedor.DataType = DbType.String
				colvarTipoFornecedor.MaxLength = 0
				colvarTipoFornecedor.AutoIncrement = False
				colvarTipoFornecedor.IsNullable = True
				colvarTipoFornecedor.IsPrimaryKey = False
				colvarTipoFornecedor.IsForeignKey = False
				colvarTipoFornecedor.IsReadOnly = False
				schema.Columns.Add(colvarTipoFornecedor)

				' The two date columns are nullable DateTime. Their properties substitute 1
				' January 1900 for null.
				Dim colvarValidadeFinancas As New TableSchema.TableColumn(schema)
				colvarValidadeFinancas.ColumnName = "ValidadeFinancas"
				colvarValidadeFinancas.DataType = DbType.DateTime
				colvarValidadeFinancas.MaxLength = 0
				colvarValidadeFinancas.AutoIncrement = False
				colvarValidadeFinancas.IsNullable = True
				colvarValidadeFinancas.IsPrimaryKey = False
				colvarValidadeFinancas.IsForeignKey = False
				colvarValidadeFinancas.IsReadOnly = False
				schema.Columns.Add(colvarValidadeFinancas)

				Dim colvarValidadeSS As New TableSchema.TableColumn(schema)
				colvarValidadeSS.ColumnName = "ValidadeSS"
				colvarValidadeSS.DataType = DbType.DateTime
				colvarValidadeSS.MaxLength = 0
				colvarValidadeSS.AutoIncrement = False
				colvarValidadeSS.IsNullable = True
				colvarValidadeSS.IsPrimaryKey = False
				colvarValidadeSS.IsForeignKey = False
				colvarValidadeSS.IsReadOnly = False
				schema.Columns.Add(colvarValidadeSS)

				' Registration runs only after all 22 columns are added, and only when the schema
				' was not yet initialized. The table is registered under the name D_Fornecedor
				' with the SubSonicProviderIdentificacao provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_Fornecedor", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table through Schema, so it works even if no instance has
		''' been created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer with no null handling, since the key column is declared
		''' non-nullable.
		''' </summary>
		<XmlAttribute("Pk_Fornecedor")> _
		Public Property Pk_Fornecedor() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Fornecedor)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Fornecedor, value)
			End Set
		End Property

		<XmlAttribute("Activo")> _
		Public Property Activo() As Boolean
			Get
				' Null reads as False, so a supplier with no stored flag looks the same as an
				' inactive one. ActivoHasValue distinguishes the two.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Activo, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes null. Setting True writes False only if the column is null, so a
		''' stored True stays True.
		''' </summary>
		<XmlIgnore()> _
		Public Property ActivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If Not value Then
					SetColumnValue(Columns.Activo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String properties such as this one pass values straight through, with no default
		''' substitution and no HasValue companion.
		''' </summary>
		<XmlAttribute("CodigoFornecedor")> _
		Public Property CodigoFornecedor() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoFornecedor)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoFornecedor, value)
			End Set
		End Property

		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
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

		<XmlAttribute("Fax")> _
		Public Property Fax() As String
			Get
				Return GetColumnValue(Of String)(Columns.Fax)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Fax, value)
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' Null reads as 0, the same as a link to key 0. Check Fk_AlunoHasValue when the
				' difference matters.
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

		''' <summary>
		''' False detaches the supplier from D_Aluno by writing null. True writes 0 only over a
		''' null, leaving a key such as 42 as it is.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_CodigoPostal")> _
		Public Property Fk_CodigoPostal() As Integer
			Get
				' Uses the same null-to-0 mapping as Fk_Aluno, here for the D_CodigoPostal link.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CodigoPostal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_CodigoPostal, value)
			End Set
		End Property

		''' <summary>
		''' Clearing writes null. Setting True on a null column stores 0, which then reads back as 0
		''' with HasValue True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_CodigoPostalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CodigoPostal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CodigoPostal)
				If Not value Then
					SetColumnValue(Columns.Fk_CodigoPostal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_CodigoPostal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A null link to D_Escola reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		''' <summary>
		''' True on an existing value such as 7 keeps 7, while True on null stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Iban, Nib and Swift_Bic are separate nullable string columns. These properties check no
		''' format.
		''' </summary>
		<XmlAttribute("Iban")> _
		Public Property Iban() As String
			Get
				Return GetColumnValue(Of String)(Columns.Iban)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Iban, value)
			End Set
		End Property

		<XmlAttribute("Morada")> _
		Public Property Morada() As String
			Get
				Return GetColumnValue(Of String)(Columns.Morada)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Morada, value)
			End Set
		End Property

		<XmlAttribute("Nib")> _
		Public Property Nib() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nib)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nib, value)
			End Set
		End Property

		''' <summary>
		''' Nif and Niss are plain strings here. Whatever is assigned, including Nothing, goes to
		''' SetColumnValue unchanged.
		''' </summary>
		<XmlAttribute("Nif")> _
		Public Property Nif() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nif)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nif, value)
			End Set
		End Property

		<XmlAttribute("Niss")> _
		Public Property Niss() As String
			Get
				Return GetColumnValue(Of String)(Columns.Niss)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Niss, value)
			End Set
		End Property

		''' <summary>
		''' Nome is nullable in the schema, like every column except the key, and this class places
		''' no requirement on it being set.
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

		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property

		<XmlAttribute("Swift_Bic")> _
		Public Property Swift_Bic() As String
			Get
				Return GetColumnValue(Of String)(Columns.Swift_Bic)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Swift_Bic, value)
			End Set
		End Property

		''' <summary>
		''' Telefone, Telemovel and Fax are independent string columns with no link between them.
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

		<XmlAttribute("Telemovel")> _
		Public Property Telemovel() As String
			Get
				Return GetColumnValue(Of String)(Columns.Telemovel)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Telemovel, value)
			End Set
		End Property

		''' <summary>
		''' TipoFornecedor is stored as free text rather than as a foreign key.
		''' </summary>
		<XmlAttribute("TipoFornecedor")> _
		Public Property TipoFornecedor() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoFornecedor)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoFornecedor, value)
			End Set
		End Property

		<XmlAttribute("ValidadeFinancas")> _
		Public Property ValidadeFinancas() As DateTime
			Get
				' A null date reads as 1 January 1900, so a missing ValidadeFinancas compares as
				' earlier than any later real date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ValidadeFinancas)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ValidadeFinancas, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column writes 1 January 1900, and on a date already set it does
		''' nothing. Setting False writes null.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValidadeFinancasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ValidadeFinancas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ValidadeFinancas)
				If Not value Then
					SetColumnValue(Columns.ValidadeFinancas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValidadeFinancas, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("ValidadeSS")> _
		Public Property ValidadeSS() As DateTime
			Get
				' Applies the same 1 January 1900 substitution as ValidadeFinancas.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ValidadeSS)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ValidadeSS, value)
			End Set
		End Property

		''' <summary>
		''' Clearing and filling follow the ValidadeFinancasHasValue rule, applied to ValidadeSS.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValidadeSSHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ValidadeSS) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ValidadeSS)
				If Not value Then
					SetColumnValue(Columns.ValidadeSS, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValidadeSS, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each accessor reads Schema.Columns by position, so index 0 here must stay the first
		''' column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_FornecedorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 is Activo, and the indices continue in Add order up to ValidadeSS at 21.
		''' </summary>
		Public Shared ReadOnly Property ActivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoFornecedorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property FaxColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Indices 6 to 8 are the three foreign keys, in the order D_Aluno, D_CodigoPostal,
		''' D_Escola.
		''' </summary>
		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CodigoPostalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property IbanColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property MoradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property NibColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property NifColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property NissColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property Swift_BicColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property TelefoneColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property TelemovelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property TipoFornecedorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		''' <summary>
		''' Indices 20 and 21 are the two date columns, the last ones added.
		''' </summary>
		Public Shared ReadOnly Property ValidadeFinancasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property ValidadeSSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that every property uses as lookup keys. Most match the
		''' property name exactly, but the key and foreign keys use upper-case PK and FK, e.g.
		''' Fk_Aluno maps to FK_Aluno.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Fornecedor As String = "PK_Fornecedor"
			Public Shared Activo As String = "Activo"
			Public Shared CodigoFornecedor As String = "CodigoFornecedor"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared Email As String = "Email"
			Public Shared Fax As String = "Fax"
			''' <summary>
			''' These three strings use upper-case FK to match the ColumnName values set in
			''' GetTableSchema. If they differed, the properties would look up a column name the
			''' schema does not define.
			''' </summary>
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_CodigoPostal As String = "FK_CodigoPostal"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Iban As String = "Iban"
			Public Shared Morada As String = "Morada"
			Public Shared Nib As String = "Nib"
			Public Shared Nif As String = "Nif"
			Public Shared Niss As String = "Niss"
			Public Shared Nome As String = "Nome"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared Swift_Bic As String = "Swift_Bic"
			Public Shared Telefone As String = "Telefone"
			Public Shared Telemovel As String = "Telemovel"
			Public Shared TipoFornecedor As String = "TipoFornecedor"
			Public Shared ValidadeFinancas As String = "ValidadeFinancas"
			Public Shared ValidadeSS As String = "ValidadeSS"
		End Structure
#End Region
	End Class
End Namespace
