Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALContab
	''' <summary>
	''' This is an ActiveRecord class which wraps the F_Fornecedor table.
	''' </summary>
	<Serializable()> _
	Public Partial Class F_Fornecedor
		Inherits ActiveRecord(Of F_Fornecedor)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Registers the schema before anything else, applies SetDefaults, and marks the record new
		''' so a save inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Does not call SetDefaults. True switches to ForceDefaults, and False leaves every column
		''' without a default.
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
		''' Loads by the PK_Fornecedor value after applying defaults. It does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column; use a Columns field such as Columns.NIF so the name matches the
		''' table.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared and called first by every constructor, so all instances share one schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand so the Shared members below can be used without an instance.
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
			' The build runs only until the base reports the schema initialized. Later calls do
			' nothing, which keeps the provider registration below from repeating.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("F_Fornecedor", TableType.Table, DataService.GetInstance("SubSonicProviderContabilidade"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity primary key, filled by the database on insert.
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

				' FK_FornecedorSASE is Int32 and non-nullable, and it is the only required column
				' besides the key. IsForeignKey is False, so this schema declares no link to
				' another table.
				Dim colvarFk_FornecedorSASE As New TableSchema.TableColumn(schema)
				colvarFk_FornecedorSASE.ColumnName = "FK_FornecedorSASE"
				colvarFk_FornecedorSASE.DataType = DbType.Int32
				colvarFk_FornecedorSASE.MaxLength = 0
				colvarFk_FornecedorSASE.AutoIncrement = False
				colvarFk_FornecedorSASE.IsNullable = False
				colvarFk_FornecedorSASE.IsPrimaryKey = False
				colvarFk_FornecedorSASE.IsForeignKey = False
				colvarFk_FornecedorSASE.IsReadOnly = False
				schema.Columns.Add(colvarFk_FornecedorSASE)

				' From here on, every column is a nullable string, so each matching property can
				' return Nothing. Nothing in this schema marks CodigoFornecedor or NIF as unique.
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

				Dim colvarNIF As New TableSchema.TableColumn(schema)
				colvarNIF.ColumnName = "NIF"
				colvarNIF.DataType = DbType.String
				colvarNIF.MaxLength = 0
				colvarNIF.AutoIncrement = False
				colvarNIF.IsNullable = True
				colvarNIF.IsPrimaryKey = False
				colvarNIF.IsForeignKey = False
				colvarNIF.IsReadOnly = False
				schema.Columns.Add(colvarNIF)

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

				' NIB, IBAN and BICSWIFT are stored as free strings; no format or length is
				' checked by this class.
				Dim colvarNIB As New TableSchema.TableColumn(schema)
				colvarNIB.ColumnName = "NIB"
				colvarNIB.DataType = DbType.String
				colvarNIB.MaxLength = 0
				colvarNIB.AutoIncrement = False
				colvarNIB.IsNullable = True
				colvarNIB.IsPrimaryKey = False
				colvarNIB.IsForeignKey = False
				colvarNIB.IsReadOnly = False
				schema.Columns.Add(colvarNIB)

				Dim colvarIBAN As New TableSchema.TableColumn(schema)
				colvarIBAN.ColumnName = "IBAN"
				colvarIBAN.DataType = DbType.String
				colvarIBAN.MaxLength = 0
				colvarIBAN.AutoIncrement = False
				colvarIBAN.IsNullable = True
				colvarIBAN.IsPrimaryKey = False
				colvarIBAN.IsForeignKey = False
				colvarIBAN.IsReadOnly = False
				schema.Columns.Add(colvarIBAN)

				Dim colvarBICSWIFT As New TableSchema.TableColumn(schema)
				colvarBICSWIFT.ColumnName = "BICSWIFT"
				colvarBICSWIFT.DataType = DbType.String
				colvarBICSWIFT.MaxLength = 0
				colvarBICSWIFT.AutoIncrement = False
				colvarBICSWIFT.IsNullable = True
				colvarBICSWIFT.IsPrimaryKey = False
				colvarBICSWIFT.IsForeignKey = False
				colvarBICSWIFT.IsReadOnly = False
				schema.Columns.Add(colvarBICSWIFT)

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

				' The Columns.Add order above fixes the indexes 0 to 11 that the Typed Columns
				' region returns.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderContabilidade").AddSchema("F_Fornecedor", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new query over F_Fornecedor. It uses Schema, so the first call
		''' builds the schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The property is spelled Pk_ while the column is PK_Fornecedor. Access goes through
		''' Columns.Pk_Fornecedor, which carries the real name.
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

		''' <summary>
		''' The property is spelled Fk_ while the column is FK_FornecedorSASE. The XML attribute
		''' keeps the property spelling, not the column's.
		''' </summary>
		<XmlAttribute("Fk_FornecedorSASE")> _
		Public Property Fk_FornecedorSASE() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Fk_FornecedorSASE)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FornecedorSASE, value)
			End Set
		End Property

		''' <summary>
		''' String-valued; the column allows null, so a missing code comes back as Nothing rather
		''' than an empty string.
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

		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property

		<XmlAttribute("NIF")> _
		Public Property NIF() As String
			Get
				Return GetColumnValue(Of String)(Columns.NIF)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NIF, value)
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

		<XmlAttribute("NIB")> _
		Public Property NIB() As String
			Get
				Return GetColumnValue(Of String)(Columns.NIB)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NIB, value)
			End Set
		End Property

		<XmlAttribute("IBAN")> _
		Public Property IBAN() As String
			Get
				Return GetColumnValue(Of String)(Columns.IBAN)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.IBAN, value)
			End Set
		End Property

		<XmlAttribute("BICSWIFT")> _
		Public Property BICSWIFT() As String
			Get
				Return GetColumnValue(Of String)(Columns.BICSWIFT)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.BICSWIFT, value)
			End Set
		End Property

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

		<XmlAttribute("Email")> _
		Public Property Email() As String
			Get
				Return GetColumnValue(Of String)(Columns.Email)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Email, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Lookup is by position, so the index must match the add order in GetTableSchema. The key
		''' is added first and so is index 0.
		''' </summary>
		Public Shared ReadOnly Property Pk_FornecedorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' FK_FornecedorSASE is the second column added, hence index 1.
		''' </summary>
		Public Shared ReadOnly Property Fk_FornecedorSASEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoFornecedorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' NIF is the fifth column added: key, FK_FornecedorSASE, CodigoFornecedor, Nome, then NIF,
		''' giving index 4.
		''' </summary>
		Public Shared ReadOnly Property NIFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property MoradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NIBColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property IBANColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property BICSWIFTColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property TelefoneColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property TelemovelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
			Get
				' Email is the twelfth and last column added, hence index 11. Adding a column in
				' GetTableSchema after Email keeps all existing indexes valid.
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x satisfies the VB rule that a structure holds an instance member. The Shared strings
		''' are the column names used by every property.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Fornecedor As String = "PK_Fornecedor"
			''' <summary>
			''' The value "FK_FornecedorSASE" has an upper-case K, while the field and property use
			''' Fk_.
			''' </summary>
			Public Shared Fk_FornecedorSASE As String = "FK_FornecedorSASE"
			Public Shared CodigoFornecedor As String = "CodigoFornecedor"
			Public Shared Nome As String = "Nome"
			Public Shared NIF As String = "NIF"
			Public Shared Morada As String = "Morada"
			Public Shared NIB As String = "NIB"
			Public Shared IBAN As String = "IBAN"
			Public Shared BICSWIFT As String = "BICSWIFT"
			Public Shared Telefone As String = "Telefone"
			Public Shared Telemovel As String = "Telemovel"
			Public Shared Email As String = "Email"
		End Structure
#End Region
	End Class
End Namespace
