Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the FicheiroSegurosValores table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FicheiroSegurosValore
		Inherits ActiveRecord(Of FicheiroSegurosValore)

#Region ".ctors and Default Settings"
		''' <summary>
		''' SetSQLProps builds the FicheiroSegurosValores schema before SetDefaults runs. MarkNew
		''' then flags the record for insertion.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False applies no defaults at all. True applies them through ForceDefaults instead of the
		''' SetDefaults call the parameterless constructor makes.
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
		''' Loads the row whose PK_FicheiroSegurosValores key equals keyID, without marking the
		''' record new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be a Columns string, for example Columns.Fk_Pessoal, so it matches the
		''' name registered in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' All constructors and the Schema property call this, so the 16-column schema exists
		''' before any property is read.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema on first access if no constructor has run yet.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The guard makes the build and the AddSchema registration happen once; later calls
			' leave BaseSchema unchanged.
			If Not IsSchemaInitialized Then
				' Binds the table to the SubSonicProviderVencimentos provider. The same provider
				' name and table name are used in AddSchema below.
				Dim schema As New TableSchema.Table("FicheiroSegurosValores", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' FK_FicheiroSeguros is added first, so it is index 0. The order of every Add call
				' here fixes the indexes 0 to 15 that the typed column properties return.
				Dim colvarFk_FicheiroSeguros As New TableSchema.TableColumn(schema)
				colvarFk_FicheiroSeguros.ColumnName = "FK_FicheiroSeguros"
				colvarFk_FicheiroSeguros.DataType = DbType.Int32
				colvarFk_FicheiroSeguros.MaxLength = 0
				colvarFk_FicheiroSeguros.AutoIncrement = False
				colvarFk_FicheiroSeguros.IsNullable = True
				colvarFk_FicheiroSeguros.IsPrimaryKey = False
				colvarFk_FicheiroSeguros.IsForeignKey = False
				colvarFk_FicheiroSeguros.IsReadOnly = False
				schema.Columns.Add(colvarFk_FicheiroSeguros)

				' TaxaEntidade is index 1, a nullable Double whose property reports null as 0.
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

				' The primary key is index 2, not the first column. It is non-nullable and
				' auto-increment, so the database generates its value.
				Dim colvarPk_FicheiroSegurosValores As New TableSchema.TableColumn(schema)
				colvarPk_FicheiroSegurosValores.ColumnName = "PK_FicheiroSegurosValores"
				colvarPk_FicheiroSegurosValores.DataType = DbType.Int32
				colvarPk_FicheiroSegurosValores.MaxLength = 0
				colvarPk_FicheiroSegurosValores.AutoIncrement = True
				colvarPk_FicheiroSegurosValores.IsNullable = False
				colvarPk_FicheiroSegurosValores.IsPrimaryKey = True
				colvarPk_FicheiroSegurosValores.IsForeignKey = False
				colvarPk_FicheiroSegurosValores.IsReadOnly = False
				schema.Columns.Add(colvarPk_FicheiroSegurosValores)

				' FK_Vencimento (index 3) and FK_Pessoal (index 4) are nullable Int32 columns.
				' Their properties map null to 0.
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

				' NumeroProcesso is index 5, a nullable Int32.
				Dim colvarNumeroProcesso As New TableSchema.TableColumn(schema)
				colvarNumeroProcesso.ColumnName = "NumeroProcesso"
				colvarNumeroProcesso.DataType = DbType.Int32
				colvarNumeroProcesso.MaxLength = 0
				colvarNumeroProcesso.AutoIncrement = False
				colvarNumeroProcesso.IsNullable = True
				colvarNumeroProcesso.IsPrimaryKey = False
				colvarNumeroProcesso.IsForeignKey = False
				colvarNumeroProcesso.IsReadOnly = False
				schema.Columns.Add(colvarNumeroProcesso)

				' Indexes 6 to 10 are the five string columns: NomeBeneficiario, NumeroSS,
				' MesReferencia, Natureza and Sinal. Their properties return Nothing for null and
				' have no HasValue companions.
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

				' NumeroSS is stored as a string rather than a number, so its value is passed
				' through unchanged.
				Dim colvarNumeroSS As New TableSchema.TableColumn(schema)
				colvarNumeroSS.ColumnName = "NumeroSS"
				colvarNumeroSS.DataType = DbType.String
				colvarNumeroSS.MaxLength = 0
				colvarNumeroSS.AutoIncrement = False
				colvarNumeroSS.IsNullable = True
				colvarNumeroSS.IsPrimaryKey = False
				colvarNumeroSS.IsForeignKey = False
				colvarNumeroSS.IsReadOnly = False
				schema.Columns.Add(colvarNumeroSS)

				' MesReferencia is a string column, unlike the Integer month column in the
				' FicheiroSeguros schema.
				Dim colvarMesReferencia As New TableSchema.TableColumn(schema)
				colvarMesReferencia.ColumnName = "MesReferencia"
				colvarMesReferencia.DataType = DbType.String
				colvarMesReferencia.MaxLength = 0
				colvarMesReferencia.AutoIncrement = False
				colvarMesReferencia.IsNullable = True
				colvarMesReferencia.IsPrimaryKey = False
				colvarMesReferencia.IsForeignKey = False
				colvarMesReferencia.IsReadOnly = False
				schema.Columns.Add(colvarMesReferencia)

				Dim colvarNatureza As New TableSchema.TableColumn(schema)
				colvarNatureza.ColumnName = "Natureza"
				colvarNatureza.DataType = DbType.String
				colvarNatureza.MaxLength = 0
				colvarNatureza.AutoIncrement = False
				colvarNatureza.IsNullable = True
				colvarNatureza.IsPrimaryKey = False
				colvarNatureza.IsForeignKey = False
				colvarNatureza.IsReadOnly = False
				schema.Columns.Add(colvarNatureza)

				Dim colvarSinal As New TableSchema.TableColumn(schema)
				colvarSinal.ColumnName = "Sinal"
				colvarSinal.DataType = DbType.String
				colvarSinal.MaxLength = 0
				colvarSinal.AutoIncrement = False
				colvarSinal.IsNullable = True
				colvarSinal.IsPrimaryKey = False
				colvarSinal.IsForeignKey = False
				colvarSinal.IsReadOnly = False
				schema.Columns.Add(colvarSinal)

				' Indexes 11 to 13 are NumeroDias, Remuneracao and TaxaFuncionario, all nullable
				' Doubles whose properties report null as 0.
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

				' RegistoManual is index 14, a nullable Boolean whose property reports null as
				' False.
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

				' DataNascimento is the last column, index 15. Its property reports null as 1
				' January 1900.
				Dim colvarDataNascimento As New TableSchema.TableColumn(schema)
				colvarDataNascimento.ColumnName = "DataNascimento"
				colvarDataNascimento.DataType = DbType.DateTime
				colvarDataNascimento.MaxLength = 0
				colvarDataNascimento.AutoIncrement = False
				colvarDataNascimento.IsNullable = True
				colvarDataNascimento.IsPrimaryKey = False
				colvarDataNascimento.IsForeignKey = False
				colvarDataNascimento.IsReadOnly = False
				schema.Columns.Add(colvarDataNascimento)

				' Assigning BaseSchema satisfies the Schema property's null check, and AddSchema
				' registers the completed column list with the provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("FicheiroSegurosValores", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' Uses Schema so the query gets a built table definition even when no record has been
			' created.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Fk_FicheiroSeguros")> _
		Public Property Fk_FicheiroSeguros() As Integer
			Get
				' A null FK_FicheiroSeguros is reported as 0, so a missing reference and a stored
				' 0 look the same. Fk_FicheiroSegurosHasValue distinguishes them.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroSeguros)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FicheiroSeguros, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_FicheiroSegurosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroSeguros) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroSeguros)
				' False nulls the column. True writes 0 only when it is null, so an existing
				' reference such as 42 is kept.
				If Not value Then
					SetColumnValue(Columns.Fk_FicheiroSeguros, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FicheiroSeguros, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TaxaEntidade")> _
		Public Property TaxaEntidade() As Double
			Get
				' Null is reported as 0, so an unset TaxaEntidade reads the same as a rate of 0.
				' Check TaxaEntidadeHasValue before treating 0 as real.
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

		<XmlIgnore()> _
		Public Property TaxaEntidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaEntidade)
				' True on a null rate writes 0; a stored 11.5 stays 11.5. False nulls it.
				If Not value Then
					SetColumnValue(Columns.TaxaEntidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaEntidade, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_FicheiroSegurosValores")> _
		Public Property Pk_FicheiroSegurosValores() As Integer
			Get
				' The key is non-nullable, so it is read directly as Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_FicheiroSegurosValores)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FicheiroSegurosValores, value)
			End Set
		End Property

		<XmlAttribute("Fk_Vencimento")> _
		Public Property Fk_Vencimento() As Integer
			Get
				' Null maps to 0, as with the other nullable integer columns.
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

		<XmlIgnore()> _
		Public Property Fk_VencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				' False nulls FK_Vencimento. True fills 0 only when it is null.
				If Not value Then
					SetColumnValue(Columns.Fk_Vencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Vencimento, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				' Null maps to 0, so a row without FK_Pessoal reads the same as one whose stored
				' value is 0.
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				' False nulls FK_Pessoal. True fills 0 only when it is null.
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NumeroProcesso")> _
		Public Property NumeroProcesso() As Integer
			Get
				' Null maps to 0. NumeroProcessoHasValue reports whether a number is actually
				' stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroProcesso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroProcesso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroProcessoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroProcesso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroProcesso)
				' False nulls NumeroProcesso. True fills 0 only when it is null, leaving a stored
				' number as it is.
				If Not value Then
					SetColumnValue(Columns.NumeroProcesso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroProcesso, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeBeneficiario")> _
		Public Property NomeBeneficiario() As String
			Get
				' String columns are read straight through, so null reaches the caller as Nothing.
				Return GetColumnValue(Of String)(Columns.NomeBeneficiario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeBeneficiario, value)
			End Set
		End Property

		<XmlAttribute("NumeroSS")> _
		Public Property NumeroSS() As String
			Get
				' NumeroSS is kept as text, so any leading characters in the stored value are
				' preserved.
				Return GetColumnValue(Of String)(Columns.NumeroSS)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumeroSS, value)
			End Set
		End Property

		<XmlAttribute("MesReferencia")> _
		Public Property MesReferencia() As String
			Get
				' Returned as stored text, with no conversion to a month number.
				Return GetColumnValue(Of String)(Columns.MesReferencia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MesReferencia, value)
			End Set
		End Property

		<XmlAttribute("Natureza")> _
		Public Property Natureza() As String
			Get
				Return GetColumnValue(Of String)(Columns.Natureza)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Natureza, value)
			End Set
		End Property

		<XmlAttribute("Sinal")> _
		Public Property Sinal() As String
			Get
				' Returned unchanged. Nothing in this class interprets the text of Sinal.
				Return GetColumnValue(Of String)(Columns.Sinal)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sinal, value)
			End Set
		End Property

		<XmlAttribute("NumeroDias")> _
		Public Property NumeroDias() As Double
			Get
				' Null is reported as 0, so zero days and an unset count look alike without
				' NumeroDiasHasValue.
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

		<XmlIgnore()> _
		Public Property NumeroDiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDias)
				' False nulls NumeroDias. True on a null column writes 0; a stored 2.5 stays 2.5.
				If Not value Then
					SetColumnValue(Columns.NumeroDias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroDias, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Remuneracao")> _
		Public Property Remuneracao() As Double
			Get
				' Null is reported as 0. RemuneracaoHasValue tells an unset amount from a real 0.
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

		<XmlIgnore()> _
		Public Property RemuneracaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao)
				' False nulls Remuneracao. True fills 0 only when it is null.
				If Not value Then
					SetColumnValue(Columns.Remuneracao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Remuneracao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TaxaFuncionario")> _
		Public Property TaxaFuncionario() As Double
			Get
				' Null is reported as 0, as with TaxaEntidade.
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

		<XmlIgnore()> _
		Public Property TaxaFuncionarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaFuncionario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaFuncionario)
				' False nulls TaxaFuncionario. True fills 0 only when it is null.
				If Not value Then
					SetColumnValue(Columns.TaxaFuncionario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaFuncionario, 0)
				End If
			End Set
		End Property

		<XmlAttribute("RegistoManual")> _
		Public Property RegistoManual() As Boolean
			Get
				' Null is reported as False, so an unset flag and an explicit False are
				' indistinguishable here. RegistoManualHasValue separates them.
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

		<XmlIgnore()> _
		Public Property RegistoManualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				' False stores null. True on a null column writes False, so RegistoManual still
				' reads False but RegistoManualHasValue becomes True. A stored True stays True.
				If Not value Then
					SetColumnValue(Columns.RegistoManual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RegistoManual, False)
				End If
			End Set
		End Property

		<XmlAttribute("DataNascimento")> _
		Public Property DataNascimento() As DateTime
			Get
				' A null birth date is reported as 1 January 1900, so that date may mean the
				' column is empty.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataNascimento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataNascimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento)
				' True on a null column writes 1 January 1900, after which DataNascimentoHasValue
				' reads True. False nulls the column.
				If Not value Then
					SetColumnValue(Columns.DataNascimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataNascimento, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Fk_FicheiroSegurosColumn() As TableSchema.TableColumn
			Get
				' Index 0 is FK_FicheiroSeguros, the first column added.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaEntidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_FicheiroSegurosValoresColumn() As TableSchema.TableColumn
			Get
				' Index 2 is the primary key, which is preceded by two other columns in this
				' table.
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroProcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NomeBeneficiarioColumn() As TableSchema.TableColumn
			Get
				' Index 6 starts the run of string columns that ends at index 10.
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroSSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property MesReferenciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property NaturezaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property SinalColumn() As TableSchema.TableColumn
			Get
				' Index 10 is Sinal, the last string column.
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroDiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property RemuneracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property RegistoManualColumn() As TableSchema.TableColumn
			Get
				' Index 14 is RegistoManual, the only Boolean column.
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property DataNascimentoColumn() As TableSchema.TableColumn
			Get
				' Index 15 is DataNascimento, the last column added in GetTableSchema. Inserting a
				' column earlier in that method would shift this and every later index.
				Return Schema.Columns(15)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' This instance field meets the rule that a structure must have at least one instance
			''' member. Each shared string must equal its ColumnName in GetTableSchema, including
			''' the FK_ and PK_ spellings.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_FicheiroSeguros As String = "FK_FicheiroSeguros"
			Public Shared TaxaEntidade As String = "TaxaEntidade"
			Public Shared Pk_FicheiroSegurosValores As String = "PK_FicheiroSegurosValores"
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared NumeroProcesso As String = "NumeroProcesso"
			Public Shared NomeBeneficiario As String = "NomeBeneficiario"
			Public Shared NumeroSS As String = "NumeroSS"
			Public Shared MesReferencia As String = "MesReferencia"
			Public Shared Natureza As String = "Natureza"
			Public Shared Sinal As String = "Sinal"
			Public Shared NumeroDias As String = "NumeroDias"
			Public Shared Remuneracao As String = "Remuneracao"
			Public Shared TaxaFuncionario As String = "TaxaFuncionario"
			Public Shared RegistoManual As String = "RegistoManual"
			Public Shared DataNascimento As String = "DataNascimento"
		End Structure
#End Region
	End Class
End Namespace
