Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the FicheiroCGAValores table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FicheiroCGAValore
		Inherits ActiveRecord(Of FicheiroCGAValore)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record for insertion: SetSQLProps runs first because SetDefaults and
		''' MarkNew operate on the 29-column schema, then defaults are filled and MarkNew makes the
		''' next save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults; ForceDefaults runs only when useDatabaseDefaults is True, and MarkNew
		''' runs in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the default and both loading constructors so defaults are always applied
		''' before a load and cannot overwrite loaded values afterwards.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by PK_FicheiroCGAValor; MarkNew is not called, so the instance
		''' reflects the loaded row instead of a pending insert.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column; pass a Columns constant such as Columns.Fk_FicheiroCGA,
		''' whose value "FK_FicheiroCGA" matches the schema spelling, rather than typing the
		''' property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called by every constructor before any column access; after the first build it does no
		''' work.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the schema so the shared typed column accessors and CreateQuery work
		''' before any record exists.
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
		''' Builds the 29-column description only while IsSchemaInitialized is False, bound to the
		''' "SubSonicProviderPessoal" service under dbo, then stores it in BaseSchema and registers
		''' it with that provider as "FicheiroCGAValores". The Add order is the index order the
		''' typed column properties use: index 0 is FK_Pessoal and index 28 is Contribuicao123Valor,
		''' with the primary key at 7 rather than first or last.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("FicheiroCGAValores", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

				Dim colvarCodigoSituacao As New TableSchema.TableColumn(schema)
				colvarCodigoSituacao.ColumnName = "CodigoSituacao"
				colvarCodigoSituacao.DataType = DbType.String
				colvarCodigoSituacao.MaxLength = 0
				colvarCodigoSituacao.AutoIncrement = False
				colvarCodigoSituacao.IsNullable = True
				colvarCodigoSituacao.IsPrimaryKey = False
				colvarCodigoSituacao.IsForeignKey = False
				colvarCodigoSituacao.IsReadOnly = False
				schema.Columns.Add(colvarCodigoSituacao)

				Dim colvarFk_FicheiroCGA As New TableSchema.TableColumn(schema)
				colvarFk_FicheiroCGA.ColumnName = "FK_FicheiroCGA"
				colvarFk_FicheiroCGA.DataType = DbType.Int32
				colvarFk_FicheiroCGA.MaxLength = 0
				colvarFk_FicheiroCGA.AutoIncrement = False
				colvarFk_FicheiroCGA.IsNullable = True
				colvarFk_FicheiroCGA.IsPrimaryKey = False
				colvarFk_FicheiroCGA.IsForeignKey = False
				colvarFk_FicheiroCGA.IsReadOnly = False
				schema.Columns.Add(colvarFk_FicheiroCGA)

				Dim colvarFk_Vencimento As New TableSchema.TableColumn(schema)
				colvarFk_Vencimento.ColumnName = "FK_Vencimento"
				colvarFk_Vencimento.DataType = DbType.Int32
				colvarFk_Vencimento.MaxLength = 0
				colvarFk_Vencimento.AutoIncrement = False
				colvarFk_Vencimento.IsNullable = True
				colvarFk_Vencimento.IsPrimaryKey = False
				colvarFk_Vencimento.IsForeignKey = False
				colvarFk_Vencimento.IsReadOnly = False
				schema.Columns.Add(colvarFk_Vencimento)

				Dim colvarNomeBeneficiario As New TableSchema.TableColumn(schema)
				colvarNomeBeneficiario.ColumnName = "NomeBeneficiario"
				colvarNomeBeneficiario.DataType = DbType.String
				colvarNomeBeneficiario.MaxLength = 0
				colvarNomeBeneficiario.AutoIncrement = False
				colvarNomeBeneficiario.IsNullable = True
				colvarNomeBeneficiario.IsPrimaryKey = False
				colvarNomeBeneficiario.IsForeignKey = False
				colvarNomeBeneficiario.IsReadOnly = False
				schema.Columns.Add(colvarNomeBeneficiario)

				' The only DateTime column; its property substitutes 1900-01-01 for NULL instead
				' of DateTime.MinValue.
				Dim colvarDataEfeito As New TableSchema.TableColumn(schema)
				colvarDataEfeito.ColumnName = "DataEfeito"
				colvarDataEfeito.DataType = DbType.DateTime
				colvarDataEfeito.MaxLength = 0
				colvarDataEfeito.AutoIncrement = False
				colvarDataEfeito.IsNullable = True
				colvarDataEfeito.IsPrimaryKey = False
				colvarDataEfeito.IsForeignKey = False
				colvarDataEfeito.IsReadOnly = False
				schema.Columns.Add(colvarDataEfeito)

				Dim colvarHorarioCompleto As New TableSchema.TableColumn(schema)
				colvarHorarioCompleto.ColumnName = "HorarioCompleto"
				colvarHorarioCompleto.DataType = DbType.String
				colvarHorarioCompleto.MaxLength = 0
				colvarHorarioCompleto.AutoIncrement = False
				colvarHorarioCompleto.IsNullable = True
				colvarHorarioCompleto.IsPrimaryKey = False
				colvarHorarioCompleto.IsForeignKey = False
				colvarHorarioCompleto.IsReadOnly = False
				schema.Columns.Add(colvarHorarioCompleto)

				' Primary key, added eighth so its index is 7; it is the only column here with
				' AutoIncrement True and IsNullable False, so the database supplies its value on
				' insert.
				Dim colvarPk_FicheiroCGAValor As New TableSchema.TableColumn(schema)
				colvarPk_FicheiroCGAValor.ColumnName = "PK_FicheiroCGAValor"
				colvarPk_FicheiroCGAValor.DataType = DbType.Int32
				colvarPk_FicheiroCGAValor.MaxLength = 0
				colvarPk_FicheiroCGAValor.AutoIncrement = True
				colvarPk_FicheiroCGAValor.IsNullable = False
				colvarPk_FicheiroCGAValor.IsPrimaryKey = True
				colvarPk_FicheiroCGAValor.IsForeignKey = False
				colvarPk_FicheiroCGAValor.IsReadOnly = False
				schema.Columns.Add(colvarPk_FicheiroCGAValor)

				Dim colvarNumeroCGA As New TableSchema.TableColumn(schema)
				colvarNumeroCGA.ColumnName = "NumeroCGA"
				colvarNumeroCGA.DataType = DbType.String
				colvarNumeroCGA.MaxLength = 0
				colvarNumeroCGA.AutoIncrement = False
				colvarNumeroCGA.IsNullable = True
				colvarNumeroCGA.IsPrimaryKey = False
				colvarNumeroCGA.IsForeignKey = False
				colvarNumeroCGA.IsReadOnly = False
				schema.Columns.Add(colvarNumeroCGA)

				Dim colvarMovimento As New TableSchema.TableColumn(schema)
				colvarMovimento.ColumnName = "Movimento"
				colvarMovimento.DataType = DbType.String
				colvarMovimento.MaxLength = 0
				colvarMovimento.AutoIncrement = False
				colvarMovimento.IsNullable = True
				colvarMovimento.IsPrimaryKey = False
				colvarMovimento.IsForeignKey = False
				colvarMovimento.IsReadOnly = False
				schema.Columns.Add(colvarMovimento)

				' Typed Double rather than Int32, so the property accepts fractional counts such
				' as 0.5.
				Dim colvarNumeroDias As New TableSchema.TableColumn(schema)
				colvarNumeroDias.ColumnName = "NumeroDias"
				colvarNumeroDias.DataType = DbType.Double
				colvarNumeroDias.MaxLength = 0
				colvarNumeroDias.AutoIncrement = False
				colvarNumeroDias.IsNullable = True
				colvarNumeroDias.IsPrimaryKey = False
				colvarNumeroDias.IsForeignKey = False
				colvarNumeroDias.IsReadOnly = False
				schema.Columns.Add(colvarNumeroDias)

				Dim colvarHorarioParcial As New TableSchema.TableColumn(schema)
				colvarHorarioParcial.ColumnName = "HorarioParcial"
				colvarHorarioParcial.DataType = DbType.String
				colvarHorarioParcial.MaxLength = 0
				colvarHorarioParcial.AutoIncrement = False
				colvarHorarioParcial.IsNullable = True
				colvarHorarioParcial.IsPrimaryKey = False
				colvarHorarioParcial.IsForeignKey = False
				colvarHorarioParcial.IsReadOnly = False
				schema.Columns.Add(colvarHorarioParcial)

				Dim colvarCategoriaProfissional As New TableSchema.TableColumn(schema)
				colvarCategoriaProfissional.ColumnName = "CategoriaProfissional"
				colvarCategoriaProfissional.DataType = DbType.String
				colvarCategoriaProfissional.MaxLength = 0
				colvarCategoriaProfissional.AutoIncrement = False
				colvarCategoriaProfissional.IsNullable = True
				colvarCategoriaProfissional.IsPrimaryKey = False
				colvarCategoriaProfissional.IsForeignKey = False
				colvarCategoriaProfissional.IsReadOnly = False
				schema.Columns.Add(colvarCategoriaProfissional)

				' The 111 and 242 groups each add three Double columns, Remuneracao, Quota and
				' Contribuicao, at indices 13 to 18. The unnumbered trio follows at 19 to 21. Each
				' column is stored independently, and nothing in this class sums or cross-checks
				' them.
				Dim colvarRemuneracao111Valor As New TableSchema.TableColumn(schema)
				colvarRemuneracao111Valor.ColumnName = "Remuneracao111Valor"
				colvarRemuneracao111Valor.DataType = DbType.Double
				colvarRemuneracao111Valor.MaxLength = 0
				colvarRemuneracao111Valor.AutoIncrement = False
				colvarRemuneracao111Valor.IsNullable = True
				colvarRemuneracao111Valor.IsPrimaryKey = False
				colvarRemuneracao111Valor.IsForeignKey = False
				colvarRemuneracao111Valor.IsReadOnly = False
				schema.Columns.Add(colvarRemuneracao111Valor)

				Dim colvarQuota111Valor As New TableSchema.TableColumn(schema)
				colvarQuota111Valor.ColumnName = "Quota111Valor"
				colvarQuota111Valor.DataType = DbType.Double
				colvarQuota111Valor.MaxLength = 0
				colvarQuota111Valor.AutoIncrement = False
				colvarQuota111Valor.IsNullable = True
				colvarQuota111Valor.IsPrimaryKey = False
				colvarQuota111Valor.IsForeignKey = False
				colvarQuota111Valor.IsReadOnly = False
				schema.Columns.Add(colvarQuota111Valor)

				Dim colvarContribuicao111Valor As New TableSchema.TableColumn(schema)
				colvarContribuicao111Valor.ColumnName = "Contribuicao111Valor"
				colvarContribuicao111Valor.DataType = DbType.Double
				colvarContribuicao111Valor.MaxLength = 0
				colvarContribuicao111Valor.AutoIncrement = False
				colvarContribuicao111Valor.IsNullable = True
				colvarContribuicao111Valor.IsPrimaryKey = False
				colvarContribuicao111Valor.IsForeignKey = False
				colvarContribuicao111Valor.IsReadOnly = False
				schema.Columns.Add(colvarContribuicao111Valor)

				Dim colvarRemuneracao242Valor As New TableSchema.TableColumn(schema)
				colvarRemuneracao242Valor.ColumnName = "Remuneracao242Valor"
				colvarRemuneracao242Valor.DataType = DbType.Double
				colvarRemuneracao242Valor.MaxLength = 0
				colvarRemuneracao242Valor.AutoIncrement = False
				colvarRemuneracao242Valor.IsNullable = True
				colvarRemuneracao242Valor.IsPrimaryKey = False
				colvarRemuneracao242Valor.IsForeignKey = False
				colvarRemuneracao242Valor.IsReadOnly = False
				schema.Columns.Add(colvarRemuneracao242Valor)

				Dim colvarQuota242Valor As New TableSchema.TableColumn(schema)
				colvarQuota242Valor.ColumnName = "Quota242Valor"
				colvarQuota242Valor.DataType = DbType.Double
				colvarQuota242Valor.MaxLength = 0
				colvarQuota242Valor.AutoIncrement = False
				colvarQuota242Valor.IsNullable = True
				colvarQuota242Valor.IsPrimaryKey = False
				colvarQuota242Valor.IsForeignKey = False
				colvarQuota242Valor.IsReadOnly = False
				schema.Columns.Add(colvarQuota242Valor)

				Dim colvarContribuicao242Valor As New TableSchema.TableColumn(schema)
				colvarContribuicao242Valor.ColumnName = "Contribuicao242Valor"
				colvarContribuicao242Valor.DataType = DbType.Double
				colvarContribuicao242Valor.MaxLength = 0
				colvarContribuicao242Valor.AutoIncrement = False
				colvarContribuicao242Valor.IsNullable = True
				colvarContribuicao242Valor.IsPrimaryKey = False
				colvarContribuicao242Valor.IsForeignKey = False
				colvarContribuicao242Valor.IsReadOnly = False
				schema.Columns.Add(colvarContribuicao242Valor)

				Dim colvarRemuneracao As New TableSchema.TableColumn(schema)
				colvarRemuneracao.ColumnName = "Remuneracao"
				colvarRemuneracao.DataType = DbType.Double
				colvarRemuneracao.MaxLength = 0
				colvarRemuneracao.AutoIncrement = False
				colvarRemuneracao.IsNullable = True
				colvarRemuneracao.IsPrimaryKey = False
				colvarRemuneracao.IsForeignKey = False
				colvarRemuneracao.IsReadOnly = False
				schema.Columns.Add(colvarRemuneracao)

				Dim colvarQuota As New TableSchema.TableColumn(schema)
				colvarQuota.ColumnName = "Quota"
				colvarQuota.DataType = DbType.Double
				colvarQuota.MaxLength = 0
				colvarQuota.AutoIncrement = False
				colvarQuota.IsNullable = True
				colvarQuota.IsPrimaryKey = False
				colvarQuota.IsForeignKey = False
				colvarQuota.IsReadOnly = False
				schema.Columns.Add(colvarQuota)

				Dim colvarContribuicao As New TableSchema.TableColumn(schema)
				colvarContribuicao.ColumnName = "Contribuicao"
				colvarContribuicao.DataType = DbType.Double
				colvarContribuicao.MaxLength = 0
				colvarContribuicao.AutoIncrement = False
				colvarContribuicao.IsNullable = True
				colvarContribuicao.IsPrimaryKey = False
				colvarContribuicao.IsForeignKey = False
				colvarContribuicao.IsReadOnly = False
				schema.Columns.Add(colvarContribuicao)

				Dim colvarTaxaFuncionario As New TableSchema.TableColumn(schema)
				colvarTaxaFuncionario.ColumnName = "TaxaFuncionario"
				colvarTaxaFuncionario.DataType = DbType.Double
				colvarTaxaFuncionario.MaxLength = 0
				colvarTaxaFuncionario.AutoIncrement = False
				colvarTaxaFuncionario.IsNullable = True
				colvarTaxaFuncionario.IsPrimaryKey = False
				colvarTaxaFuncionario.IsForeignKey = False
				colvarTaxaFuncionario.IsReadOnly = False
				schema.Columns.Add(colvarTaxaFuncionario)

				Dim colvarTaxaEntidade As New TableSchema.TableColumn(schema)
				colvarTaxaEntidade.ColumnName = "TaxaEntidade"
				colvarTaxaEntidade.DataType = DbType.Double
				colvarTaxaEntidade.MaxLength = 0
				colvarTaxaEntidade.AutoIncrement = False
				colvarTaxaEntidade.IsNullable = True
				colvarTaxaEntidade.IsPrimaryKey = False
				colvarTaxaEntidade.IsForeignKey = False
				colvarTaxaEntidade.IsReadOnly = False
				schema.Columns.Add(colvarTaxaEntidade)

				' RegistoManual and AlteracaoManual are the two Boolean columns, both nullable, so
				' the database can hold NULL, False or True.
				Dim colvarRegistoManual As New TableSchema.TableColumn(schema)
				colvarRegistoManual.ColumnName = "RegistoManual"
				colvarRegistoManual.DataType = DbType.Boolean
				colvarRegistoManual.MaxLength = 0
				colvarRegistoManual.AutoIncrement = False
				colvarRegistoManual.IsNullable = True
				colvarRegistoManual.IsPrimaryKey = False
				colvarRegistoManual.IsForeignKey = False
				colvarRegistoManual.IsReadOnly = False
				schema.Columns.Add(colvarRegistoManual)

				Dim colvarAlteracaoManual As New TableSchema.TableColumn(schema)
				colvarAlteracaoManual.ColumnName = "AlteracaoManual"
				colvarAlteracaoManual.DataType = DbType.Boolean
				colvarAlteracaoManual.MaxLength = 0
				colvarAlteracaoManual.AutoIncrement = False
				colvarAlteracaoManual.IsNullable = True
				colvarAlteracaoManual.IsPrimaryKey = False
				colvarAlteracaoManual.IsForeignKey = False
				colvarAlteracaoManual.IsReadOnly = False
				schema.Columns.Add(colvarAlteracaoManual)

				' The 123 group is added after the Boolean columns, so its indices are 26 to 28,
				' not next to the 111 and 242 groups; the typed accessors depend on exactly this
				' placement.
				Dim colvarRemuneracao123Valor As New TableSchema.TableColumn(schema)
				colvarRemuneracao123Valor.ColumnName = "Remuneracao123Valor"
				colvarRemuneracao123Valor.DataType = DbType.Double
				colvarRemuneracao123Valor.MaxLength = 0
				colvarRemuneracao123Valor.AutoIncrement = False
				colvarRemuneracao123Valor.IsNullable = True
				colvarRemuneracao123Valor.IsPrimaryKey = False
				colvarRemuneracao123Valor.IsForeignKey = False
				colvarRemuneracao123Valor.IsReadOnly = False
				schema.Columns.Add(colvarRemuneracao123Valor)

				Dim colvarQuota123Valor As New TableSchema.TableColumn(schema)
				colvarQuota123Valor.ColumnName = "Quota123Valor"
				colvarQuota123Valor.DataType = DbType.Double
				colvarQuota123Valor.MaxLength = 0
				colvarQuota123Valor.AutoIncrement = False
				colvarQuota123Valor.IsNullable = True
				colvarQuota123Valor.IsPrimaryKey = False
				colvarQuota123Valor.IsForeignKey = False
				colvarQuota123Valor.IsReadOnly = False
				schema.Columns.Add(colvarQuota123Valor)

				Dim colvarContribuicao123Valor As New TableSchema.TableColumn(schema)
				colvarContribuicao123Valor.ColumnName = "Contribuicao123Valor"
				colvarContribuicao123Valor.DataType = DbType.Double
				colvarContribuicao123Valor.MaxLength = 0
				colvarContribuicao123Valor.AutoIncrement = False
				colvarContribuicao123Valor.IsNullable = True
				colvarContribuicao123Valor.IsPrimaryKey = False
				colvarContribuicao123Valor.IsForeignKey = False
				colvarContribuicao123Valor.IsReadOnly = False
				schema.Columns.Add(colvarContribuicao123Valor)

				' Assigning BaseSchema is what lets later Schema calls return this table without
				' rebuilding it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("FicheiroCGAValores", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table; reading Schema here guarantees the columns are
		''' built first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Nullable Integer read with NULL as 0, so a stored 0 and NULL read the same;
		''' Fk_PessoalHasValue tells them apart. Assigning 0 stores 0, not NULL.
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
		''' Left out of XML. False writes NULL; True writes 0 only when FK_Pessoal is NULL, so after
		''' Fk_Pessoal = 40, setting True keeps 40.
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
		''' String column read as GetColumnValue returns it, with no default substituted and no
		''' HasValue partner.
		''' </summary>
		<XmlAttribute("CodigoSituacao")> _
		Public Property CodigoSituacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoSituacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoSituacao, value)
			End Set
		End Property

		''' <summary>
		''' Nullable Integer with NULL read as 0. The schema flags it as neither key nor foreign
		''' key, so this class does not check that the referenced value exists.
		''' </summary>
		<XmlAttribute("Fk_FicheiroCGA")> _
		Public Property Fk_FicheiroCGA() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroCGA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FicheiroCGA, value)
			End Set
		End Property

		''' <summary>
		''' To clear FK_FicheiroCGA, set this to False; assigning 0 through Fk_FicheiroCGA stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FicheiroCGAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroCGA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroCGA)
				If Not value Then
					SetColumnValue(Columns.Fk_FicheiroCGA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FicheiroCGA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable Integer read with NULL as 0; the XML attribute carries only this value, so a
		''' NULL column serialises as 0 and reads back as a stored 0.
		''' </summary>
		<XmlAttribute("Fk_Vencimento")> _
		Public Property Fk_Vencimento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Vencimento, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL FK_Vencimento stores 0; True on a column holding 3 leaves 3; False always
		''' writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_VencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If Not value Then
					SetColumnValue(Columns.Fk_Vencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Vencimento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String passed through unchanged from GetColumnValue; a NULL column is not replaced with
		''' a default here.
		''' </summary>
		<XmlAttribute("NomeBeneficiario")> _
		Public Property NomeBeneficiario() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeBeneficiario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeBeneficiario, value)
			End Set
		End Property

		''' <summary>
		''' A NULL DataEfeito reads as 1900-01-01, so a real 1900-01-01 and a missing date read the
		''' same; check DataEfeitoHasValue before treating that date as stored.
		''' </summary>
		<XmlAttribute("DataEfeito")> _
		Public Property DataEfeito() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEfeito)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataEfeito, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column writes 1900-01-01, the same value the getter reports for
		''' NULL, so the getter's result does not change but the column stops being NULL. An
		''' existing date is left untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataEfeitoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEfeito) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEfeito)
				If Not value Then
					SetColumnValue(Columns.DataEfeito, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataEfeito, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Stored as a string, not a Boolean or number, so any text assigned is kept as given.
		''' </summary>
		<XmlAttribute("HorarioCompleto")> _
		Public Property HorarioCompleto() As String
			Get
				Return GetColumnValue(Of String)(Columns.HorarioCompleto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HorarioCompleto, value)
			End Set
		End Property

		''' <summary>
		''' Read as a non-nullable Integer; the database assigns it on insert because the column is
		''' auto-increment.
		''' </summary>
		<XmlAttribute("Pk_FicheiroCGAValor")> _
		Public Property Pk_FicheiroCGAValor() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FicheiroCGAValor)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FicheiroCGAValor, value)
			End Set
		End Property

		''' <summary>
		''' String column passed through as GetColumnValue returns it; no format or length is
		''' checked, since the schema records MaxLength 0.
		''' </summary>
		<XmlAttribute("NumeroCGA")> _
		Public Property NumeroCGA() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumeroCGA)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumeroCGA, value)
			End Set
		End Property

		''' <summary>
		''' Free-text string column, stored as assigned with no validation in this class.
		''' </summary>
		<XmlAttribute("Movimento")> _
		Public Property Movimento() As String
			Get
				Return GetColumnValue(Of String)(Columns.Movimento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Movimento, value)
			End Set
		End Property

		''' <summary>
		''' Double so that fractional day counts are kept; NULL reads as 0, and NumeroDiasHasValue
		''' separates NULL from 0.
		''' </summary>
		<XmlAttribute("NumeroDias")> _
		Public Property NumeroDias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.NumeroDias, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL; True fills a NULL with 0 and leaves a value such as 22.5 unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroDiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDias)
				If Not value Then
					SetColumnValue(Columns.NumeroDias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroDias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Like HorarioCompleto, stored as a string with no parsing here.
		''' </summary>
		<XmlAttribute("HorarioParcial")> _
		Public Property HorarioParcial() As String
			Get
				Return GetColumnValue(Of String)(Columns.HorarioParcial)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HorarioParcial, value)
			End Set
		End Property

		''' <summary>
		''' String passed through as stored, with no default for NULL.
		''' </summary>
		<XmlAttribute("CategoriaProfissional")> _
		Public Property CategoriaProfissional() As String
			Get
				Return GetColumnValue(Of String)(Columns.CategoriaProfissional)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CategoriaProfissional, value)
			End Set
		End Property

		''' <summary>
		''' First column of the 111 group, at index 13; NULL reads as 0, so use
		''' Remuneracao111ValorHasValue to tell a missing amount from a zero one.
		''' </summary>
		<XmlAttribute("Remuneracao111Valor")> _
		Public Property Remuneracao111Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao111Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Remuneracao111Valor, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL; True writes 0 only over a NULL, so 850.0 stays 850.0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Remuneracao111ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao111Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao111Valor)
				If Not value Then
					SetColumnValue(Columns.Remuneracao111Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Remuneracao111Valor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable Double with NULL as 0; it is assigned independently of Remuneracao111Valor, and
		''' nothing here derives one from the other.
		''' </summary>
		<XmlAttribute("Quota111Valor")> _
		Public Property Quota111Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Quota111Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Quota111Valor, value)
			End Set
		End Property

		''' <summary>
		''' Null flag for Quota111Valor, excluded from XML like every HasValue property.
		''' </summary>
		<XmlIgnore()> _
		Public Property Quota111ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Quota111Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Quota111Valor)
				If Not value Then
					SetColumnValue(Columns.Quota111Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Quota111Valor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Completes the 111 group at index 15; NULL reads as 0.
		''' </summary>
		<XmlAttribute("Contribuicao111Valor")> _
		Public Property Contribuicao111Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Contribuicao111Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Contribuicao111Valor, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on NULL stores 0.0; setting False clears any stored amount.
		''' </summary>
		<XmlIgnore()> _
		Public Property Contribuicao111ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Contribuicao111Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Contribuicao111Valor)
				If Not value Then
					SetColumnValue(Columns.Contribuicao111Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Contribuicao111Valor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Start of the 242 group at index 16; same NULL-as-0 reading as the 111 group.
		''' </summary>
		<XmlAttribute("Remuneracao242Valor")> _
		Public Property Remuneracao242Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao242Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Remuneracao242Valor, value)
			End Set
		End Property

		''' <summary>
		''' Separates a NULL Remuneracao242Valor from a stored 0.0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Remuneracao242ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao242Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao242Valor)
				If Not value Then
					SetColumnValue(Columns.Remuneracao242Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Remuneracao242Valor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable Double; assigning 0 stores 0, and only Quota242ValorHasValue = False writes
		''' NULL.
		''' </summary>
		<XmlAttribute("Quota242Valor")> _
		Public Property Quota242Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Quota242Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Quota242Valor, value)
			End Set
		End Property

		''' <summary>
		''' True leaves an existing value alone and fills only a NULL with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Quota242ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Quota242Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Quota242Valor)
				If Not value Then
					SetColumnValue(Columns.Quota242Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Quota242Valor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Last of the 242 group, at index 18; NULL reads as 0.
		''' </summary>
		<XmlAttribute("Contribuicao242Valor")> _
		Public Property Contribuicao242Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Contribuicao242Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Contribuicao242Valor, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Contribuicao242Valor; False writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Contribuicao242ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Contribuicao242Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Contribuicao242Valor)
				If Not value Then
					SetColumnValue(Columns.Contribuicao242Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Contribuicao242Valor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Unnumbered amount at index 19, kept separately from the numbered groups; NULL reads as
		''' 0.
		''' </summary>
		<XmlAttribute("Remuneracao")> _
		Public Property Remuneracao() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Remuneracao, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL; True fills NULL with 0 and otherwise changes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property RemuneracaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao)
				If Not value Then
					SetColumnValue(Columns.Remuneracao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Remuneracao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable Double at index 20 with NULL read as 0.
		''' </summary>
		<XmlAttribute("Quota")> _
		Public Property Quota() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Quota)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Quota, value)
			End Set
		End Property

		''' <summary>
		''' Null flag for Quota; hidden from XML, so an XML copy loses the NULL versus 0
		''' distinction.
		''' </summary>
		<XmlIgnore()> _
		Public Property QuotaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Quota) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Quota)
				If Not value Then
					SetColumnValue(Columns.Quota, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Quota, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable Double at index 21; NULL reads as 0.
		''' </summary>
		<XmlAttribute("Contribuicao")> _
		Public Property Contribuicao() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Contribuicao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Contribuicao, value)
			End Set
		End Property

		''' <summary>
		''' Clear with False; True on NULL writes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property ContribuicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Contribuicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Contribuicao)
				If Not value Then
					SetColumnValue(Columns.Contribuicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Contribuicao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Rate column stored as Double; NULL reads as 0, which is also a plausible stored rate, so
		''' check TaxaFuncionarioHasValue.
		''' </summary>
		<XmlAttribute("TaxaFuncionario")> _
		Public Property TaxaFuncionario() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaFuncionario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaFuncionario, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL; True fills only a NULL, so a stored rate such as 0.11 stays.
		''' </summary>
		<XmlIgnore()> _
		Public Property TaxaFuncionarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaFuncionario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaFuncionario)
				If Not value Then
					SetColumnValue(Columns.TaxaFuncionario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaFuncionario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable Double at index 23; NULL reads as 0.
		''' </summary>
		<XmlAttribute("TaxaEntidade")> _
		Public Property TaxaEntidade() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaEntidade, value)
			End Set
		End Property

		''' <summary>
		''' Distinguishes a NULL TaxaEntidade from a stored 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property TaxaEntidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidade)
				If Not value Then
					SetColumnValue(Columns.TaxaEntidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaEntidade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The database can hold NULL, False or True, but this property shows only two states, with
		''' NULL read as False; RegistoManualHasValue is needed to tell NULL from a stored False.
		''' </summary>
		<XmlAttribute("RegistoManual")> _
		Public Property RegistoManual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RegistoManual, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column writes False, moving the column from NULL to an explicit
		''' False while the RegistoManual getter keeps returning False. Setting False writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property RegistoManualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If Not value Then
					SetColumnValue(Columns.RegistoManual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RegistoManual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same three-state-to-two mapping as RegistoManual: NULL reads as False.
		''' </summary>
		<XmlAttribute("AlteracaoManual")> _
		Public Property AlteracaoManual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlteracaoManual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AlteracaoManual, value)
			End Set
		End Property

		''' <summary>
		''' True on NULL stores False; an existing True or False is left as it is.
		''' </summary>
		<XmlIgnore()> _
		Public Property AlteracaoManualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AlteracaoManual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlteracaoManual)
				If Not value Then
					SetColumnValue(Columns.AlteracaoManual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AlteracaoManual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' First of the 123 group, at index 26 and away from the other numbered groups; NULL reads
		''' as 0.
		''' </summary>
		<XmlAttribute("Remuneracao123Valor")> _
		Public Property Remuneracao123Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao123Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Remuneracao123Valor, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL; True fills a NULL with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Remuneracao123ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao123Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao123Valor)
				If Not value Then
					SetColumnValue(Columns.Remuneracao123Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Remuneracao123Valor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable Double at index 27; NULL reads as 0.
		''' </summary>
		<XmlAttribute("Quota123Valor")> _
		Public Property Quota123Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Quota123Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Quota123Valor, value)
			End Set
		End Property

		''' <summary>
		''' Null flag for Quota123Valor, excluded from XML.
		''' </summary>
		<XmlIgnore()> _
		Public Property Quota123ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Quota123Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Quota123Valor)
				If Not value Then
					SetColumnValue(Columns.Quota123Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Quota123Valor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Last column in the schema, at index 28; NULL reads as 0.
		''' </summary>
		<XmlAttribute("Contribuicao123Valor")> _
		Public Property Contribuicao123Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Contribuicao123Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Contribuicao123Valor, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a stored value such as 12.3 keeps it; on NULL it writes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Contribuicao123ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Contribuicao123Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Contribuicao123Valor)
				If Not value Then
					SetColumnValue(Columns.Contribuicao123Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Contribuicao123Valor, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed accessors read Schema.Columns by position, so each index must equal that column's
		''' place in the Add sequence in GetTableSchema. Inserting a column anywhere but at the end
		''' shifts every later index.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoSituacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FicheiroCGAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NomeBeneficiarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DataEfeitoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property HorarioCompletoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 is the primary key, which is added in the middle of the sequence.
		''' </summary>
		Public Shared ReadOnly Property Pk_FicheiroCGAValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroCGAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property MovimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroDiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property HorarioParcialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property CategoriaProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Remuneracao111ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property Quota111ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property Contribuicao111ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property Remuneracao242ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property Quota242ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property Contribuicao242ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property RemuneracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property QuotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property ContribuicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaEntidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		''' <summary>
		''' Indices 24 and 25 are the two Boolean columns, which is why the 123 group starts at 26.
		''' </summary>
		Public Shared ReadOnly Property RegistoManualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property AlteracaoManualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property Remuneracao123ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		Public Shared ReadOnly Property Quota123ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		''' <summary>
		''' Index 28 is the last column added; a new column appended in GetTableSchema would take
		''' index 29.
		''' </summary>
		Public Shared ReadOnly Property Contribuicao123ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Name constants for all 29 columns, used by the properties and by LoadByParam callers;
		''' each value matches ColumnName in the schema exactly, including the FK_ and PK_
		''' spellings.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure needs at least one instance member to compile; this field meets that
			''' requirement, while the shared strings hold the names.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared CodigoSituacao As String = "CodigoSituacao"
			Public Shared Fk_FicheiroCGA As String = "FK_FicheiroCGA"
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared NomeBeneficiario As String = "NomeBeneficiario"
			Public Shared DataEfeito As String = "DataEfeito"
			Public Shared HorarioCompleto As String = "HorarioCompleto"
			Public Shared Pk_FicheiroCGAValor As String = "PK_FicheiroCGAValor"
			Public Shared NumeroCGA As String = "NumeroCGA"
			Public Shared Movimento As String = "Movimento"
			Public Shared NumeroDias As String = "NumeroDias"
			Public Shared HorarioParcial As String = "HorarioParcial"
			Public Shared CategoriaProfissional As String = "CategoriaProfissional"
			Public Shared Remuneracao111Valor As String = "Remuneracao111Valor"
			Public Shared Quota111Valor As String = "Quota111Valor"
			Public Shared Contribuicao111Valor As String = "Contribuicao111Valor"
			Public Shared Remuneracao242Valor As String = "Remuneracao242Valor"
			Public Shared Quota242Valor As String = "Quota242Valor"
			Public Shared Contribuicao242Valor As String = "Contribuicao242Valor"
			Public Shared Remuneracao As String = "Remuneracao"
			Public Shared Quota As String = "Quota"
			Public Shared Contribuicao As String = "Contribuicao"
			Public Shared TaxaFuncionario As String = "TaxaFuncionario"
			Public Shared TaxaEntidade As String = "TaxaEntidade"
			Public Shared RegistoManual As String = "RegistoManual"
			Public Shared AlteracaoManual As String = "AlteracaoManual"
			Public Shared Remuneracao123Valor As String = "Remuneracao123Valor"
			Public Shared Quota123Valor As String = "Quota123Valor"
			Public Shared Contribuicao123Valor As String = "Contribuicao123Valor"
		End Structure
#End Region
	End Class
End Namespace
