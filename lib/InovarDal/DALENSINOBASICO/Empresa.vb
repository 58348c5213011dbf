Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Empresas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Empresa
		Inherits ActiveRecord(Of Empresa)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps rows of dbo.D_Empresas on the SubSonicProviderEnsinoBasico provider to a SubSonic
		''' ActiveRecord with fourteen columns of text and integers. The constructors call
		''' SetSQLProps first so the shared schema exists, then apply defaults, load a row or mark
		''' the record new. GetTableSchema builds the column list once, keeps it in BaseSchema and
		''' registers it with the provider. Schema and CreateQuery build it on demand. Nullable
		''' integer columns read NULL as 0 and have HasValue companions that expose or set NULL.
		''' String columns pass values through unchanged, and the typed column accessors pick
		''' columns by their position in the schema.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Bypasses SetDefaults. ForceDefaults applies defaults only when useDatabaseDefaults is
		''' True, and MarkNew always follows.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared defaults step for the parameterless, key and column/value constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the company with this PK_Empresa. Defaults are applied first, and MarkNew is not
		''' called, so the record's state follows the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Expects a database column name such as Columns.Nif, whose value is NIF, paired with the
		''' value to match.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared so the Schema property can reach schema construction without an instance.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access when BaseSchema is still Nothing, so shared callers do
		''' not depend on a constructor having run.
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
		''' Columns are added in a fixed order from PK_Empresa at index 0 to CargoRepresentante at
		''' index 13. The typed column accessors hard-code these indexes, so adding a column
		''' anywhere but the end, or reordering, shifts them. For example, inserting a column before
		''' NIF would make NifColumn return Fk_CodigoPostal's neighbour instead.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Table name and provider name must match the ones used in the AddSchema call at
				' the end of this method.
				Dim schema As New TableSchema.Table("D_Empresas", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Empresa As New TableSchema.TableColumn(schema)
				colvarPk_Empresa.ColumnName = "PK_Empresa"
				colvarPk_Empresa.DataType = DbType.Int32
				colvarPk_Empresa.MaxLength = 0
				' Auto-increment, non-nullable key; an inserted company needs no key value from
				' the caller.
				colvarPk_Empresa.AutoIncrement = True
				colvarPk_Empresa.IsNullable = False
				colvarPk_Empresa.IsPrimaryKey = True
				colvarPk_Empresa.IsForeignKey = False
				colvarPk_Empresa.IsReadOnly = False
				schema.Columns.Add(colvarPk_Empresa)

				Dim colvarDesignacaoSocial As New TableSchema.TableColumn(schema)
				colvarDesignacaoSocial.ColumnName = "DesignacaoSocial"
				colvarDesignacaoSocial.DataType = DbType.String
				colvarDesignacaoSocial.MaxLength = 0
				colvarDesignacaoSocial.AutoIncrement = False
				colvarDesignacaoSocial.IsNullable = True
				colvarDesignacaoSocial.IsPrimaryKey = False
				colvarDesignacaoSocial.IsForeignKey = False
				colvarDesignacaoSocial.IsReadOnly = False
				schema.Columns.Add(colvarDesignacaoSocial)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				' FK_Escola is nullable and flagged IsForeignKey False, so the schema keeps no
				' relation to a school table; FK_CodigoPostal is declared the same way.
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarFk_CodigoPostal As New TableSchema.TableColumn(schema)
				colvarFk_CodigoPostal.ColumnName = "FK_CodigoPostal"
				colvarFk_CodigoPostal.DataType = DbType.Int32
				colvarFk_CodigoPostal.MaxLength = 0
				colvarFk_CodigoPostal.AutoIncrement = False
				colvarFk_CodigoPostal.IsNullable = True
				colvarFk_CodigoPostal.IsPrimaryKey = False
				colvarFk_CodigoPostal.IsForeignKey = False
				colvarFk_CodigoPostal.IsReadOnly = False
				schema.Columns.Add(colvarFk_CodigoPostal)

				Dim colvarNif As New TableSchema.TableColumn(schema)
				colvarNif.ColumnName = "NIF"
				' NIF is declared Int32, so the Nif property is an Integer and NULL reads as 0.
				colvarNif.DataType = DbType.Int32
				colvarNif.MaxLength = 0
				colvarNif.AutoIncrement = False
				colvarNif.IsNullable = True
				colvarNif.IsPrimaryKey = False
				colvarNif.IsForeignKey = False
				colvarNif.IsReadOnly = False
				schema.Columns.Add(colvarNif)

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

				Dim colvarEMail As New TableSchema.TableColumn(schema)
				colvarEMail.ColumnName = "EMail"
				colvarEMail.DataType = DbType.String
				colvarEMail.MaxLength = 0
				colvarEMail.AutoIncrement = False
				colvarEMail.IsNullable = True
				colvarEMail.IsPrimaryKey = False
				colvarEMail.IsForeignKey = False
				colvarEMail.IsReadOnly = False
				schema.Columns.Add(colvarEMail)

				Dim colvarNaturezaJuridica As New TableSchema.TableColumn(schema)
				colvarNaturezaJuridica.ColumnName = "NaturezaJuridica"
				colvarNaturezaJuridica.DataType = DbType.String
				colvarNaturezaJuridica.MaxLength = 0
				colvarNaturezaJuridica.AutoIncrement = False
				colvarNaturezaJuridica.IsNullable = True
				colvarNaturezaJuridica.IsPrimaryKey = False
				colvarNaturezaJuridica.IsForeignKey = False
				colvarNaturezaJuridica.IsReadOnly = False
				schema.Columns.Add(colvarNaturezaJuridica)

				Dim colvarActividadePrincipal As New TableSchema.TableColumn(schema)
				colvarActividadePrincipal.ColumnName = "ActividadePrincipal"
				colvarActividadePrincipal.DataType = DbType.String
				colvarActividadePrincipal.MaxLength = 0
				colvarActividadePrincipal.AutoIncrement = False
				colvarActividadePrincipal.IsNullable = True
				colvarActividadePrincipal.IsPrimaryKey = False
				colvarActividadePrincipal.IsForeignKey = False
				colvarActividadePrincipal.IsReadOnly = False
				schema.Columns.Add(colvarActividadePrincipal)

				Dim colvarCae As New TableSchema.TableColumn(schema)
				colvarCae.ColumnName = "CAE"
				' CAE is declared Int32 as well, giving an Integer property with the same
				' NULL-to-0 rule.
				colvarCae.DataType = DbType.Int32
				colvarCae.MaxLength = 0
				colvarCae.AutoIncrement = False
				colvarCae.IsNullable = True
				colvarCae.IsPrimaryKey = False
				colvarCae.IsForeignKey = False
				colvarCae.IsReadOnly = False
				schema.Columns.Add(colvarCae)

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

				Dim colvarRepresentanteEmpresa As New TableSchema.TableColumn(schema)
				colvarRepresentanteEmpresa.ColumnName = "RepresentanteEmpresa"
				colvarRepresentanteEmpresa.DataType = DbType.String
				colvarRepresentanteEmpresa.MaxLength = 0
				colvarRepresentanteEmpresa.AutoIncrement = False
				colvarRepresentanteEmpresa.IsNullable = True
				colvarRepresentanteEmpresa.IsPrimaryKey = False
				colvarRepresentanteEmpresa.IsForeignKey = False
				colvarRepresentanteEmpresa.IsReadOnly = False
				schema.Columns.Add(colvarRepresentanteEmpresa)

				Dim colvarCargoRepresentante As New TableSchema.TableColumn(schema)
				colvarCargoRepresentante.ColumnName = "CargoRepresentante"
				colvarCargoRepresentante.DataType = DbType.String
				colvarCargoRepresentante.MaxLength = 0
				colvarCargoRepresentante.AutoIncrement = False
				colvarCargoRepresentante.IsNullable = True
				colvarCargoRepresentante.IsPrimaryKey = False
				colvarCargoRepresentante.IsForeignKey = False
				colvarCargoRepresentante.IsReadOnly = False
				schema.Columns.Add(colvarCargoRepresentante)

				' After this assignment Schema returns the stored table, so later constructors and
				' queries reuse it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_Empresas", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema so the D_Empresas definition is built before the query is created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Empresa")> _
		Public Property Pk_Empresa() As Integer
			Get
				' Plain Integer because PK_Empresa is non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_Empresa)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Empresa, value)
			End Set
		End Property

		<XmlAttribute("DesignacaoSocial")> _
		Public Property DesignacaoSocial() As String
			Get
				Return GetColumnValue(Of String)(Columns.DesignacaoSocial)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DesignacaoSocial, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' NULL reads as 0, so a company without a school and one whose FK_Escola is 0 look
				' the same here; Fk_EscolaHasValue distinguishes them.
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

		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL, and True writes 0 only over a NULL, otherwise keeping the
				' value. For example, NULL set True becomes 0, while 12 set True stays 12.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_CodigoPostal")> _
		Public Property Fk_CodigoPostal() As Integer
			Get
				' NULL reads as 0; check Fk_CodigoPostalHasValue before treating 0 as a postal
				' code reference.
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

		<XmlAttribute("Nif")> _
		Public Property Nif() As Integer
			Get
				' NULL NIF comes back as 0 and is serialized to XML as 0, because NifHasValue is
				' XmlIgnore.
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

		<XmlIgnore()> _
		Public Property NifHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Nif) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a NULL NIF stores 0 rather than a real number; assign Nif to
				' give it a value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Nif)
				If Not value Then
					SetColumnValue(Columns.Nif, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nif, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Morada")> _
		Public Property Morada() As String
			Get
				' String columns such as Morada return whatever the column holds; no NULL
				' substitution is done here.
				Return GetColumnValue(Of String)(Columns.Morada)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Morada, value)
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

		<XmlAttribute("EMail")> _
		Public Property EMail() As String
			Get
				Return GetColumnValue(Of String)(Columns.EMail)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EMail, value)
			End Set
		End Property

		<XmlAttribute("NaturezaJuridica")> _
		Public Property NaturezaJuridica() As String
			Get
				Return GetColumnValue(Of String)(Columns.NaturezaJuridica)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NaturezaJuridica, value)
			End Set
		End Property

		<XmlAttribute("ActividadePrincipal")> _
		Public Property ActividadePrincipal() As String
			Get
				Return GetColumnValue(Of String)(Columns.ActividadePrincipal)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ActividadePrincipal, value)
			End Set
		End Property

		<XmlAttribute("Cae")> _
		Public Property Cae() As Integer
			Get
				' NULL CAE reads as 0, indistinguishable from a stored 0 without CaeHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Cae)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Cae, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CaeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Cae) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as the other HasValue setters: False clears to NULL, and True fills
				' only a NULL with 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Cae)
				If Not value Then
					SetColumnValue(Columns.Cae, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Cae, 0)
				End If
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

		<XmlAttribute("RepresentanteEmpresa")> _
		Public Property RepresentanteEmpresa() As String
			Get
				Return GetColumnValue(Of String)(Columns.RepresentanteEmpresa)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.RepresentanteEmpresa, value)
			End Set
		End Property

		<XmlAttribute("CargoRepresentante")> _
		Public Property CargoRepresentante() As String
			Get
				Return GetColumnValue(Of String)(Columns.CargoRepresentante)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CargoRepresentante, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_EmpresaColumn() As TableSchema.TableColumn
			Get
				' Index 0 is PK_Empresa, the first column added; the accessors below follow the
				' same add order.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoSocialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CodigoPostalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NifColumn() As TableSchema.TableColumn
			Get
				' Index 4 is NIF, the fifth column added in GetTableSchema.
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property MoradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property TelefoneColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property EMailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NaturezaJuridicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property ActividadePrincipalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property CaeColumn() As TableSchema.TableColumn
			Get
				' Index 10 is CAE.
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property RepresentanteEmpresaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property CargoRepresentanteColumn() As TableSchema.TableColumn
			Get
				' Index 13 is CargoRepresentante, the last of the fourteen columns added.
				Return Schema.Columns(13)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names used by every property and suitable for LoadByParam. Several
		''' differ from the property names in case: Nif maps to NIF, Cae to CAE, and the Pk_ and Fk_
		''' properties to PK_ and FK_ names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present only because a Visual Basic Structure needs at least one instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Empresa As String = "PK_Empresa"
			Public Shared DesignacaoSocial As String = "DesignacaoSocial"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_CodigoPostal As String = "FK_CodigoPostal"
			''' <summary>
			''' The column is NIF in capitals, while the property is Nif; code that builds column
			''' names from property names must use this field instead.
			''' </summary>
			Public Shared Nif As String = "NIF"
			Public Shared Morada As String = "Morada"
			Public Shared Telefone As String = "Telefone"
			Public Shared EMail As String = "EMail"
			Public Shared NaturezaJuridica As String = "NaturezaJuridica"
			Public Shared ActividadePrincipal As String = "ActividadePrincipal"
			''' <summary>
			''' The column is CAE, while the property is Cae.
			''' </summary>
			Public Shared Cae As String = "CAE"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared RepresentanteEmpresa As String = "RepresentanteEmpresa"
			Public Shared CargoRepresentante As String = "CargoRepresentante"
		End Structure
#End Region
	End Class
End Namespace
