Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Escola table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Escola
		Inherits ActiveRecord(Of Escola)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved school record. The schema is ensured first, SetDefaults fills the
		''' column defaults, and MarkNew makes the next save an insert rather than an update.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Bypasses InitSetDefaults. True forces the database defaults onto the columns, while
		''' False leaves every column without a default before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wrapper shared by the parameterless and loading constructors so they apply defaults in
		''' the same way.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its PK_Escola value. Defaults are applied before the load, and
		''' MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column to a value. Pass a name from the Columns struct, such as
		''' Columns.CodigoEscola, so it matches a schema entry exactly.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Entry point used by every constructor and by the Schema getter. The actual build is
		''' guarded by IsSchemaInitialized, so it does not add the columns twice.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access when BaseSchema is Nothing. This makes the shared
		''' members usable without first creating an Escola instance.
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
		''' Declares table D_Escola in schema dbo on the SubSonicProviderIdentificacao provider, the
		''' same provider name the other table class uses. Columns are added in a fixed order,
		''' positions 0 to 19, and that order is what the typed column properties depend on.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_Escola", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Position 0 is the identity primary key. It is not nullable and is
				' auto-incremented, so inserts rely on the database to assign it.
				Dim colvarPk_Escola As New TableSchema.TableColumn(schema)
				colvarPk_Escola.ColumnName = "PK_Escola"
				colvarPk_Escola.DataType = DbType.Int32
				colvarPk_Escola.MaxLength = 0
				colvarPk_Escola.AutoIncrement = True
				colvarPk_Escola.IsNullable = False
				colvarPk_Escola.IsPrimaryKey = True
				colvarPk_Escola.IsForeignKey = False
				colvarPk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarPk_Escola)

				' Position 1 is declared as a string, not a number. The property therefore exposes
				' it as String with no numeric conversion.
				Dim colvarAnoInicialSemestres As New TableSchema.TableColumn(schema)
				colvarAnoInicialSemestres.ColumnName = "AnoInicialSemestres"
				colvarAnoInicialSemestres.DataType = DbType.String
				colvarAnoInicialSemestres.MaxLength = 0
				colvarAnoInicialSemestres.AutoIncrement = False
				colvarAnoInicialSemestres.IsNullable = True
				colvarAnoInicialSemestres.IsPrimaryKey = False
				colvarAnoInicialSemestres.IsForeignKey = False
				colvarAnoInicialSemestres.IsReadOnly = False
				schema.Columns.Add(colvarAnoInicialSemestres)

				' Position 2, a nullable string.
				Dim colvarAppKey As New TableSchema.TableColumn(schema)
				colvarAppKey.ColumnName = "AppKey"
				colvarAppKey.DataType = DbType.String
				colvarAppKey.MaxLength = 0
				colvarAppKey.AutoIncrement = False
				colvarAppKey.IsNullable = True
				colvarAppKey.IsPrimaryKey = False
				colvarAppKey.IsForeignKey = False
				colvarAppKey.IsReadOnly = False
				schema.Columns.Add(colvarAppKey)

				' Position 3, a nullable string.
				Dim colvarAverbamentoPorDefeitoES As New TableSchema.TableColumn(schema)
				colvarAverbamentoPorDefeitoES.ColumnName = "AverbamentoPorDefeitoES"
				colvarAverbamentoPorDefeitoES.DataType = DbType.String
				colvarAverbamentoPorDefeitoES.MaxLength = 0
				colvarAverbamentoPorDefeitoES.AutoIncrement = False
				colvarAverbamentoPorDefeitoES.IsNullable = True
				colvarAverbamentoPorDefeitoES.IsPrimaryKey = False
				colvarAverbamentoPorDefeitoES.IsForeignKey = False
				colvarAverbamentoPorDefeitoES.IsReadOnly = False
				schema.Columns.Add(colvarAverbamentoPorDefeitoES)

				' Position 4, a nullable string that is a convenient LoadByParam target through
				' Columns.CodigoEscola.
				Dim colvarCodigoEscola As New TableSchema.TableColumn(schema)
				colvarCodigoEscola.ColumnName = "CodigoEscola"
				colvarCodigoEscola.DataType = DbType.String
				colvarCodigoEscola.MaxLength = 0
				colvarCodigoEscola.AutoIncrement = False
				colvarCodigoEscola.IsNullable = True
				colvarCodigoEscola.IsPrimaryKey = False
				colvarCodigoEscola.IsForeignKey = False
				colvarCodigoEscola.IsReadOnly = False
				schema.Columns.Add(colvarCodigoEscola)

				' Position 5, a nullable string.
				Dim colvarCodigoMunicipio As New TableSchema.TableColumn(schema)
				colvarCodigoMunicipio.ColumnName = "CodigoMunicipio"
				colvarCodigoMunicipio.DataType = DbType.String
				colvarCodigoMunicipio.MaxLength = 0
				colvarCodigoMunicipio.AutoIncrement = False
				colvarCodigoMunicipio.IsNullable = True
				colvarCodigoMunicipio.IsPrimaryKey = False
				colvarCodigoMunicipio.IsForeignKey = False
				colvarCodigoMunicipio.IsReadOnly = False
				schema.Columns.Add(colvarCodigoMunicipio)

				' Position 6, a nullable string.
				Dim colvarCodigoPFEB As New TableSchema.TableColumn(schema)
				colvarCodigoPFEB.ColumnName = "CodigoPFEB"
				colvarCodigoPFEB.DataType = DbType.String
				colvarCodigoPFEB.MaxLength = 0
				colvarCodigoPFEB.AutoIncrement = False
				colvarCodigoPFEB.IsNullable = True
				colvarCodigoPFEB.IsPrimaryKey = False
				colvarCodigoPFEB.IsForeignKey = False
				colvarCodigoPFEB.IsReadOnly = False
				schema.Columns.Add(colvarCodigoPFEB)

				' Position 7, a nullable string.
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

				' Position 8, a nullable string.
				Dim colvarEndpointCentralMatriculas As New TableSchema.TableColumn(schema)
				colvarEndpointCentralMatriculas.ColumnName = "EndpointCentralMatriculas"
				colvarEndpointCentralMatriculas.DataType = DbType.String
				colvarEndpointCentralMatriculas.MaxLength = 0
				colvarEndpointCentralMatriculas.AutoIncrement = False
				colvarEndpointCentralMatriculas.IsNullable = True
				colvarEndpointCentralMatriculas.IsPrimaryKey = False
				colvarEndpointCentralMatriculas.IsForeignKey = False
				colvarEndpointCentralMatriculas.IsReadOnly = False
				schema.Columns.Add(colvarEndpointCentralMatriculas)

				' Position 9, a nullable string.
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

				' Position 10 is a nullable integer marked as a foreign key to D_DRE. Because it
				' can be NULL, it comes with Fk_DreHasValue.
				Dim colvarFk_Dre As New TableSchema.TableColumn(schema)
				colvarFk_Dre.ColumnName = "FK_Dre"
				colvarFk_Dre.DataType = DbType.Int32
				colvarFk_Dre.MaxLength = 0
				colvarFk_Dre.AutoIncrement = False
				colvarFk_Dre.IsNullable = True
				colvarFk_Dre.IsPrimaryKey = False
				colvarFk_Dre.IsForeignKey = True
				colvarFk_Dre.IsReadOnly = False
				colvarFk_Dre.ForeignKeyTableName = "D_DRE"
				schema.Columns.Add(colvarFk_Dre)

				' Position 11 is a nullable integer marked as a foreign key to D_EscolaMISI,
				' paired with Fk_EscolaMISIHasValue.
				Dim colvarFk_EscolaMISI As New TableSchema.TableColumn(schema)
				colvarFk_EscolaMISI.ColumnName = "FK_EscolaMISI"
				colvarFk_EscolaMISI.DataType = DbType.Int32
				colvarFk_EscolaMISI.MaxLength = 0
				colvarFk_EscolaMISI.AutoIncrement = False
				colvarFk_EscolaMISI.IsNullable = True
				colvarFk_EscolaMISI.IsPrimaryKey = False
				colvarFk_EscolaMISI.IsForeignKey = True
				colvarFk_EscolaMISI.IsReadOnly = False
				colvarFk_EscolaMISI.ForeignKeyTableName = "D_EscolaMISI"
				schema.Columns.Add(colvarFk_EscolaMISI)

				' Position 12, a nullable string.
				Dim colvarLocalidadeImpressao As New TableSchema.TableColumn(schema)
				colvarLocalidadeImpressao.ColumnName = "LocalidadeImpressao"
				colvarLocalidadeImpressao.DataType = DbType.String
				colvarLocalidadeImpressao.MaxLength = 0
				colvarLocalidadeImpressao.AutoIncrement = False
				colvarLocalidadeImpressao.IsNullable = True
				colvarLocalidadeImpressao.IsPrimaryKey = False
				colvarLocalidadeImpressao.IsForeignKey = False
				colvarLocalidadeImpressao.IsReadOnly = False
				schema.Columns.Add(colvarLocalidadeImpressao)

				' Position 13, a nullable string.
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

				' Position 14 is stored as a string, so leading zeros or any non-digit characters
				' are kept as written.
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

				' Position 15, a nullable string.
				Dim colvarNomeEscola As New TableSchema.TableColumn(schema)
				colvarNomeEscola.ColumnName = "NomeEscola"
				colvarNomeEscola.DataType = DbType.String
				colvarNomeEscola.MaxLength = 0
				colvarNomeEscola.AutoIncrement = False
				colvarNomeEscola.IsNullable = True
				colvarNomeEscola.IsPrimaryKey = False
				colvarNomeEscola.IsForeignKey = False
				colvarNomeEscola.IsReadOnly = False
				schema.Columns.Add(colvarNomeEscola)

				' Position 16, a nullable string.
				Dim colvarNomeImpressao As New TableSchema.TableColumn(schema)
				colvarNomeImpressao.ColumnName = "NomeImpressao"
				colvarNomeImpressao.DataType = DbType.String
				colvarNomeImpressao.MaxLength = 0
				colvarNomeImpressao.AutoIncrement = False
				colvarNomeImpressao.IsNullable = True
				colvarNomeImpressao.IsPrimaryKey = False
				colvarNomeImpressao.IsForeignKey = False
				colvarNomeImpressao.IsReadOnly = False
				schema.Columns.Add(colvarNomeImpressao)

				' Position 17, a nullable string.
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

				' Position 18, a nullable string.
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

				' Position 19 is the last column and a nullable Boolean, which is why UsaSemestres
				' has a HasValue companion.
				Dim colvarUsaSemestres As New TableSchema.TableColumn(schema)
				colvarUsaSemestres.ColumnName = "UsaSemestres"
				colvarUsaSemestres.DataType = DbType.Boolean
				colvarUsaSemestres.MaxLength = 0
				colvarUsaSemestres.AutoIncrement = False
				colvarUsaSemestres.IsNullable = True
				colvarUsaSemestres.IsPrimaryKey = False
				colvarUsaSemestres.IsForeignKey = False
				colvarUsaSemestres.IsReadOnly = False
				schema.Columns.Add(colvarUsaSemestres)

				' Setting BaseSchema ends the lazy rebuild in the Schema getter. The same object
				' is then registered with the provider under D_Escola so that provider lookups
				' share it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_Escola", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over D_Escola. Reading Schema first guarantees the column metadata is
		''' built before the query uses it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a non-nullable Integer. The name comes from Columns.Pk_Escola, whose
		''' value is PK_Escola, matching position 0.
		''' </summary>
		<XmlAttribute("Pk_Escola")> _
		Public Property Pk_Escola() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Escola)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Escola, value)
			End Set
		End Property

		''' <summary>
		''' String columns pass values through with no NULL substitution, unlike the value-type
		''' properties further down.
		''' </summary>
		<XmlAttribute("AnoInicialSemestres")> _
		Public Property AnoInicialSemestres() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoInicialSemestres)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoInicialSemestres, value)
			End Set
		End Property

		<XmlAttribute("AppKey")> _
		Public Property AppKey() As String
			Get
				Return GetColumnValue(Of String)(Columns.AppKey)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AppKey, value)
			End Set
		End Property

		<XmlAttribute("AverbamentoPorDefeitoES")> _
		Public Property AverbamentoPorDefeitoES() As String
			Get
				Return GetColumnValue(Of String)(Columns.AverbamentoPorDefeitoES)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AverbamentoPorDefeitoES, value)
			End Set
		End Property

		<XmlAttribute("CodigoEscola")> _
		Public Property CodigoEscola() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoEscola)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoEscola, value)
			End Set
		End Property

		<XmlAttribute("CodigoMunicipio")> _
		Public Property CodigoMunicipio() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoMunicipio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoMunicipio, value)
			End Set
		End Property

		<XmlAttribute("CodigoPFEB")> _
		Public Property CodigoPFEB() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoPFEB)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoPFEB, value)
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

		<XmlAttribute("EndpointCentralMatriculas")> _
		Public Property EndpointCentralMatriculas() As String
			Get
				Return GetColumnValue(Of String)(Columns.EndpointCentralMatriculas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EndpointCentralMatriculas, value)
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

		<XmlAttribute("Fk_Dre")> _
		Public Property Fk_Dre() As Integer
			Get
				' A NULL foreign key is reported as 0, so reading Fk_Dre alone cannot tell NULL
				' from a stored 0. Check Fk_DreHasValue when the difference matters.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dre)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Dre, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes NULL. Setting True writes 0 only when the column is currently NULL,
		''' and otherwise keeps the existing key. Example: with FK_Dre NULL, setting Fk_DreHasValue
		''' to True stores 0, after which Fk_Dre reads 0 and HasValue reads True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DreHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dre) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dre)
				If Not value Then
					SetColumnValue(Columns.Fk_Dre, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Dre, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_EscolaMISI")> _
		Public Property Fk_EscolaMISI() As Integer
			Get
				' Same NULL-to-0 mapping as Fk_Dre, applied to the D_EscolaMISI reference.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaMISI)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EscolaMISI, value)
			End Set
		End Property

		''' <summary>
		''' Mirrors Fk_DreHasValue. False clears the column to NULL, and True fills in 0 only when
		''' the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaMISIHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaMISI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaMISI)
				If Not value Then
					SetColumnValue(Columns.Fk_EscolaMISI, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EscolaMISI, 0)
				End If
			End Set
		End Property

		<XmlAttribute("LocalidadeImpressao")> _
		Public Property LocalidadeImpressao() As String
			Get
				Return GetColumnValue(Of String)(Columns.LocalidadeImpressao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.LocalidadeImpressao, value)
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

		<XmlAttribute("Nif")> _
		Public Property Nif() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nif)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nif, value)
			End Set
		End Property

		<XmlAttribute("NomeEscola")> _
		Public Property NomeEscola() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeEscola)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeEscola, value)
			End Set
		End Property

		<XmlAttribute("NomeImpressao")> _
		Public Property NomeImpressao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeImpressao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeImpressao, value)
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

		<XmlAttribute("UsaSemestres")> _
		Public Property UsaSemestres() As Boolean
			Get
				' NULL reads as False, so a school with no stored value looks the same as one
				' stored as False unless UsaSemestresHasValue is checked.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSemestres)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.UsaSemestres, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes NULL. Setting True writes False only when the column is NULL, so an
		''' existing True is never overwritten by this setter.
		''' </summary>
		<XmlIgnore()> _
		Public Property UsaSemestresHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSemestres) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSemestres)
				If Not value Then
					SetColumnValue(Columns.UsaSemestres, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.UsaSemestres, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Returns Schema.Columns(0). Every typed column property in this region indexes by the
		''' position assigned in GetTableSchema, not by name.
		''' </summary>
		Public Shared ReadOnly Property Pk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Reads position 1. It would return the wrong column if an Add call were inserted before
		''' AnoInicialSemestres in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property AnoInicialSemestresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AppKeyColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AverbamentoPorDefeitoESColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoMunicipioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoPFEBColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property EndpointCentralMatriculasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property FaxColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Reads position 10, the D_DRE foreign key. The positions of the foreign key columns must
		''' stay in step with GetTableSchema just like the others.
		''' </summary>
		Public Shared ReadOnly Property Fk_DreColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Reads position 11, the D_EscolaMISI foreign key.
		''' </summary>
		Public Shared ReadOnly Property Fk_EscolaMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property LocalidadeImpressaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property MoradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property NifColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		''' <summary>
		''' Reads position 15.
		''' </summary>
		Public Shared ReadOnly Property NomeEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property NomeImpressaoColumn() As TableSchema.TableColumn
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

		''' <summary>
		''' Reads position 19, the final index. Adding a column after UsaSemestres in GetTableSchema
		''' would need a new property at position 20.
		''' </summary>
		Public Shared ReadOnly Property UsaSemestresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Name constants used by every property getter and setter. Each must match the ColumnName
		''' given in GetTableSchema; for example, Fk_Dre maps to FK_Dre with an upper-case prefix.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Escola As String = "PK_Escola"
			Public Shared AnoInicialSemestres As String = "AnoInicialSemestres"
			Public Shared AppKey As String = "AppKey"
			Public Shared AverbamentoPorDefeitoES As String = "AverbamentoPorDefeitoES"
			Public Shared CodigoEscola As String = "CodigoEscola"
			Public Shared CodigoMunicipio As String = "CodigoMunicipio"
			Public Shared CodigoPFEB As String = "CodigoPFEB"
			Public Shared Email As String = "Email"
			Public Shared EndpointCentralMatriculas As String = "EndpointCentralMatriculas"
			Public Shared Fax As String = "Fax"
			''' <summary>
			''' The upper-case FK_ spelling here must match the schema entry, even though the
			''' property is named Fk_Dre.
			''' </summary>
			Public Shared Fk_Dre As String = "FK_Dre"
			Public Shared Fk_EscolaMISI As String = "FK_EscolaMISI"
			Public Shared LocalidadeImpressao As String = "LocalidadeImpressao"
			Public Shared Morada As String = "Morada"
			Public Shared Nif As String = "Nif"
			Public Shared NomeEscola As String = "NomeEscola"
			Public Shared NomeImpressao As String = "NomeImpressao"
			Public Shared Telefone As String = "Telefone"
			Public Shared Telemovel As String = "Telemovel"
			Public Shared UsaSemestres As String = "UsaSemestres"
		End Structure
#End Region
	End Class
End Namespace
