Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the FicheiroSegurosValoresLOG table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FicheiroSegurosValoresLOG
		Inherits ActiveRecord(Of FicheiroSegurosValoresLOG)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved log row. The schema is built before the defaults are applied, because
		''' the defaults work from the column list. MarkNew then flags the instance so that a later
		''' save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Creates an unsaved row without running SetDefaults. When useDatabaseDefaults is True,
		''' ForceDefaults fills the columns from the schema's defaults; when it is False, the
		''' columns are left unset. MarkNew is called in both cases, so a save still inserts.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Single place where the parameterless, key and column-value constructors apply column
		''' defaults. The Boolean constructor is the only one that skips it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key, which is the PK_FicheiroSegurosValoresLOG
		''' identity column defined last in the schema. Defaults are set first, so any column the
		''' load does not fill keeps its default.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row whose column equals the given value. Pass a name from the Columns structure
		''' (for example Columns.Fk_Pessoal, which holds "FK_Pessoal") so that the text matches the
		''' database spelling and not the property spelling.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the shared table schema exists before any
		''' instance reads or writes a column.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the schema on first access. Shared callers such as CreateQuery and the
		''' typed column accessors therefore work even before any instance has been constructed.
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
		''' Builds the column list for the FicheiroSegurosValoresLOG table once. The order of the
		''' Add calls below is a contract: the typed column properties fetch columns by position, so
		''' inserting, removing or reordering a column here means renumbering them too.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Binds the table to the provider named "SubSonicProviderVencimentos". Queries and
				' saves for this class go through that provider's connection.
				Dim schema As New TableSchema.Table("FicheiroSegurosValoresLOG", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				' Fixes the schema owner so that generated SQL qualifies the table as
				' dbo.FicheiroSegurosValoresLOG.
				schema.SchemaName = "dbo"

				' Position 0, nullable DateTime. The ModifiedOn property turns a database null
				' into 1900-01-01 when read.
				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				' Position 1. The database spelling "FK_FicheiroSeguros" differs in case from the
				' property name Fk_FicheiroSeguros. The schema records it as a plain integer
				' column and not as a foreign key.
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

				' Position 2, nullable string. The TipoLog property passes it through with no
				' placeholder for null.
				Dim colvarTipoLog As New TableSchema.TableColumn(schema)
				colvarTipoLog.ColumnName = "TipoLog"
				colvarTipoLog.DataType = DbType.String
				colvarTipoLog.MaxLength = 0
				colvarTipoLog.AutoIncrement = False
				colvarTipoLog.IsNullable = True
				colvarTipoLog.IsPrimaryKey = False
				colvarTipoLog.IsForeignKey = False
				colvarTipoLog.IsReadOnly = False
				schema.Columns.Add(colvarTipoLog)

				' Positions 3 and 4 (Ano, then Mes) are nullable integers. Both read back as 0
				' when null, so use AnoHasValue and MesHasValue to tell a stored zero from a
				' missing value.
				Dim colvarAno As New TableSchema.TableColumn(schema)
				colvarAno.ColumnName = "Ano"
				colvarAno.DataType = DbType.Int32
				colvarAno.MaxLength = 0
				colvarAno.AutoIncrement = False
				colvarAno.IsNullable = True
				colvarAno.IsPrimaryKey = False
				colvarAno.IsForeignKey = False
				colvarAno.IsReadOnly = False
				schema.Columns.Add(colvarAno)

				Dim colvarMes As New TableSchema.TableColumn(schema)
				colvarMes.ColumnName = "Mes"
				colvarMes.DataType = DbType.Int32
				colvarMes.MaxLength = 0
				colvarMes.AutoIncrement = False
				colvarMes.IsNullable = True
				colvarMes.IsPrimaryKey = False
				colvarMes.IsForeignKey = False
				colvarMes.IsReadOnly = False
				schema.Columns.Add(colvarMes)

				' Position 5, nullable integer. Like the other FK_ columns, it is declared without
				' a foreign key flag.
				Dim colvarFk_FicheiroSegurosValores As New TableSchema.TableColumn(schema)
				colvarFk_FicheiroSegurosValores.ColumnName = "FK_FicheiroSegurosValores"
				colvarFk_FicheiroSegurosValores.DataType = DbType.Int32
				colvarFk_FicheiroSegurosValores.MaxLength = 0
				colvarFk_FicheiroSegurosValores.AutoIncrement = False
				colvarFk_FicheiroSegurosValores.IsNullable = True
				colvarFk_FicheiroSegurosValores.IsPrimaryKey = False
				colvarFk_FicheiroSegurosValores.IsForeignKey = False
				colvarFk_FicheiroSegurosValores.IsReadOnly = False
				schema.Columns.Add(colvarFk_FicheiroSegurosValores)

				' Position 6, nullable integer.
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

				' Position 7. Together with NumeroSS at position 8, this is a nullable string with
				' no length set on the schema side.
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

				' Position 9, nullable integer, exposed through NumeroProcesso and
				' NumeroProcessoHasValue.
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

				' Positions 10 to 15 hold the "Inicial" group: three strings
				' (MesReferenciaInicial, NaturezaInicial, SinalInicial) followed by three doubles
				' (NumeroDiasInicial, RemuneracaoInicial, TaxaFuncionarioInicial). Positions 16 to
				' 21 repeat the same six names without the suffix, in the same order and with the
				' same types.
				Dim colvarMesReferenciaInicial As New TableSchema.TableColumn(schema)
				colvarMesReferenciaInicial.ColumnName = "MesReferenciaInicial"
				colvarMesReferenciaInicial.DataType = DbType.String
				colvarMesReferenciaInicial.MaxLength = 0
				colvarMesReferenciaInicial.AutoIncrement = False
				colvarMesReferenciaInicial.IsNullable = True
				colvarMesReferenciaInicial.IsPrimaryKey = False
				colvarMesReferenciaInicial.IsForeignKey = False
				colvarMesReferenciaInicial.IsReadOnly = False
				schema.Columns.Add(colvarMesReferenciaInicial)

				Dim colvarNaturezaInicial As New TableSchema.TableColumn(schema)
				colvarNaturezaInicial.ColumnName = "NaturezaInicial"
				colvarNaturezaInicial.DataType = DbType.String
				colvarNaturezaInicial.MaxLength = 0
				colvarNaturezaInicial.AutoIncrement = False
				colvarNaturezaInicial.IsNullable = True
				colvarNaturezaInicial.IsPrimaryKey = False
				colvarNaturezaInicial.IsForeignKey = False
				colvarNaturezaInicial.IsReadOnly = False
				schema.Columns.Add(colvarNaturezaInicial)

				Dim colvarSinalInicial As New TableSchema.TableColumn(schema)
				colvarSinalInicial.ColumnName = "SinalInicial"
				colvarSinalInicial.DataType = DbType.String
				colvarSinalInicial.MaxLength = 0
				colvarSinalInicial.AutoIncrement = False
				colvarSinalInicial.IsNullable = True
				colvarSinalInicial.IsPrimaryKey = False
				colvarSinalInicial.IsForeignKey = False
				colvarSinalInicial.IsReadOnly = False
				schema.Columns.Add(colvarSinalInicial)

				' Position 13, the first Double column. Its property returns 0.0 for null.
				Dim colvarNumeroDiasInicial As New TableSchema.TableColumn(schema)
				colvarNumeroDiasInicial.ColumnName = "NumeroDiasInicial"
				colvarNumeroDiasInicial.DataType = DbType.Double
				colvarNumeroDiasInicial.MaxLength = 0
				colvarNumeroDiasInicial.AutoIncrement = False
				colvarNumeroDiasInicial.IsNullable = True
				colvarNumeroDiasInicial.IsPrimaryKey = False
				colvarNumeroDiasInicial.IsForeignKey = False
				colvarNumeroDiasInicial.IsReadOnly = False
				schema.Columns.Add(colvarNumeroDiasInicial)

				Dim colvarRemuneracaoInicial As New TableSchema.TableColumn(schema)
				colvarRemuneracaoInicial.ColumnName = "RemuneracaoInicial"
				colvarRemuneracaoInicial.DataType = DbType.Double
				colvarRemuneracaoInicial.MaxLength = 0
				colvarRemuneracaoInicial.AutoIncrement = False
				colvarRemuneracaoInicial.IsNullable = True
				colvarRemuneracaoInicial.IsPrimaryKey = False
				colvarRemuneracaoInicial.IsForeignKey = False
				colvarRemuneracaoInicial.IsReadOnly = False
				schema.Columns.Add(colvarRemuneracaoInicial)

				Dim colvarTaxaFuncionarioInicial As New TableSchema.TableColumn(schema)
				colvarTaxaFuncionarioInicial.ColumnName = "TaxaFuncionarioInicial"
				colvarTaxaFuncionarioInicial.DataType = DbType.Double
				colvarTaxaFuncionarioInicial.MaxLength = 0
				colvarTaxaFuncionarioInicial.AutoIncrement = False
				colvarTaxaFuncionarioInicial.IsNullable = True
				colvarTaxaFuncionarioInicial.IsPrimaryKey = False
				colvarTaxaFuncionarioInicial.IsForeignKey = False
				colvarTaxaFuncionarioInicial.IsReadOnly = False
				schema.Columns.Add(colvarTaxaFuncionarioInicial)

				' Position 16 starts the second group of six columns, which mirrors positions 10
				' to 15.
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

				' Positions 19 to 21 are the Double columns of the second group. Each one has a
				' HasValue companion.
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

				' Position 22, nullable string with no HasValue companion.
				Dim colvarUtilizador As New TableSchema.TableColumn(schema)
				colvarUtilizador.ColumnName = "Utilizador"
				colvarUtilizador.DataType = DbType.String
				colvarUtilizador.MaxLength = 0
				colvarUtilizador.AutoIncrement = False
				colvarUtilizador.IsNullable = True
				colvarUtilizador.IsPrimaryKey = False
				colvarUtilizador.IsForeignKey = False
				colvarUtilizador.IsReadOnly = False
				schema.Columns.Add(colvarUtilizador)

				' Position 23, the last column. It is the only one that is non-nullable, and it is
				' the primary key that LoadByKey uses.
				Dim colvarPk_FicheiroSegurosValoresLOG As New TableSchema.TableColumn(schema)
				colvarPk_FicheiroSegurosValoresLOG.ColumnName = "PK_FicheiroSegurosValoresLOG"
				colvarPk_FicheiroSegurosValoresLOG.DataType = DbType.Int32
				colvarPk_FicheiroSegurosValoresLOG.MaxLength = 0
				' Marked as auto-increment, so the database assigns the key on insert. A new
				' record does not need this set before it is saved.
				colvarPk_FicheiroSegurosValoresLOG.AutoIncrement = True
				colvarPk_FicheiroSegurosValoresLOG.IsNullable = False
				colvarPk_FicheiroSegurosValoresLOG.IsPrimaryKey = True
				colvarPk_FicheiroSegurosValoresLOG.IsForeignKey = False
				colvarPk_FicheiroSegurosValoresLOG.IsReadOnly = False
				schema.Columns.Add(colvarPk_FicheiroSegurosValoresLOG)

				' Publishes the finished schema to the ActiveRecord base. From here on, the Schema
				' property returns it and the column lookups by name and position resolve against
				' it.
				BaseSchema = schema
				' Registers the schema with the named provider under the table name, so
				' provider-level lookups of "FicheiroSegurosValoresLOG" find these column
				' definitions.
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("FicheiroSegurosValoresLOG", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a SubSonic Query against this table. Going through Schema ensures the schema is
		''' built first, so the call is valid even before any instance has been created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' When serialized to XML, this becomes an attribute named ModifiedOn. This property has a
		''' HasValue companion, like the other non-string columns.
		''' </summary>
		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' Reads the raw value as a nullable DateTime, so that a database null can be
				' detected instead of failing the conversion.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					' A null column is reported as 1900-01-01 instead of raising an error. A
					' stored 1900-01-01 and a null therefore look the same through this getter;
					' ModifiedOnHasValue tells them apart.
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. It controls and reports nullness for ModifiedOn: it reads True only
		''' when the column holds a real value.
		''' </summary>
		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Reads the current value first, so that setting True does not overwrite a date
				' that is already present.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				' Setting False stores a database null.
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					' Setting True stores the 1900-01-01 placeholder only when the column is null.
					' For example, with a current value of 2020-05-01, setting True leaves it
					' unchanged; with null, setting True stores 1900-01-01.
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of FK_FicheiroSeguros. The getter returns 0 for null, and the setter always
		''' stores a value and never null. Use Fk_FicheiroSegurosHasValue to write a null.
		''' </summary>
		<XmlAttribute("Fk_FicheiroSeguros")> _
		Public Property Fk_FicheiroSeguros() As Integer
			Get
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

		''' <summary>
		''' Same pattern as ModifiedOnHasValue, with 0 as the placeholder. Setting True on a null
		''' column stores 0, so afterwards the getter returns 0 and this property returns True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FicheiroSegurosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroSeguros) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroSeguros)
				If Not value Then
					SetColumnValue(Columns.Fk_FicheiroSeguros, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FicheiroSeguros, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns have no HasValue companion. A null column is passed through as returned
		''' by GetColumnValue, without the placeholder substitution used for the numeric columns.
		''' </summary>
		<XmlAttribute("TipoLog")> _
		Public Property TipoLog() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoLog)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoLog, value)
			End Set
		End Property

		''' <summary>
		''' The getter reports a null year as 0, so callers filtering on Ano cannot tell a missing
		''' year from year 0 without AnoHasValue.
		''' </summary>
		<XmlAttribute("Ano")> _
		Public Property Ano() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If Not value Then
					SetColumnValue(Columns.Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ano, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same pattern as Ano: 0 stands in for null when read.
		''' </summary>
		<XmlAttribute("Mes")> _
		Public Property Mes() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Mes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Mes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If Not value Then
					SetColumnValue(Columns.Mes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of FK_FicheiroSegurosValores, following the same null-to-0 rule as the
		''' other integer columns.
		''' </summary>
		<XmlAttribute("Fk_FicheiroSegurosValores")> _
		Public Property Fk_FicheiroSegurosValores() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroSegurosValores)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FicheiroSegurosValores, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_FicheiroSegurosValoresHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroSegurosValores) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroSegurosValores)
				If Not value Then
					SetColumnValue(Columns.Fk_FicheiroSegurosValores, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FicheiroSegurosValores, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of FK_Pessoal. It reads 0 when null, and Fk_PessoalHasValue(False) writes a
		''' null.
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
		''' Plain string passthrough. It is stored under the same column name as the property.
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

		<XmlAttribute("NumeroSS")> _
		Public Property NumeroSS() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumeroSS)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumeroSS, value)
			End Set
		End Property

		''' <summary>
		''' Integer column with the null-to-0 getter and a HasValue companion.
		''' </summary>
		<XmlAttribute("NumeroProcesso")> _
		Public Property NumeroProcesso() As Integer
			Get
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
				If Not value Then
					SetColumnValue(Columns.NumeroProcesso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroProcesso, 0)
				End If
			End Set
		End Property

		<XmlAttribute("MesReferenciaInicial")> _
		Public Property MesReferenciaInicial() As String
			Get
				Return GetColumnValue(Of String)(Columns.MesReferenciaInicial)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MesReferenciaInicial, value)
			End Set
		End Property

		<XmlAttribute("NaturezaInicial")> _
		Public Property NaturezaInicial() As String
			Get
				Return GetColumnValue(Of String)(Columns.NaturezaInicial)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NaturezaInicial, value)
			End Set
		End Property

		<XmlAttribute("SinalInicial")> _
		Public Property SinalInicial() As String
			Get
				Return GetColumnValue(Of String)(Columns.SinalInicial)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SinalInicial, value)
			End Set
		End Property

		''' <summary>
		''' Double columns follow the integer pattern. A null reads back as 0.0, and setting the
		''' HasValue companion to True on a null column stores 0.
		''' </summary>
		<XmlAttribute("NumeroDiasInicial")> _
		Public Property NumeroDiasInicial() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDiasInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.NumeroDiasInicial, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroDiasInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDiasInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.NumeroDiasInicial)
				If Not value Then
					SetColumnValue(Columns.NumeroDiasInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroDiasInicial, 0)
				End If
			End Set
		End Property

		<XmlAttribute("RemuneracaoInicial")> _
		Public Property RemuneracaoInicial() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.RemuneracaoInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.RemuneracaoInicial, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RemuneracaoInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.RemuneracaoInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.RemuneracaoInicial)
				If Not value Then
					SetColumnValue(Columns.RemuneracaoInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RemuneracaoInicial, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TaxaFuncionarioInicial")> _
		Public Property TaxaFuncionarioInicial() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaFuncionarioInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaFuncionarioInicial, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaFuncionarioInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaFuncionarioInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaFuncionarioInicial)
				If Not value Then
					SetColumnValue(Columns.TaxaFuncionarioInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaFuncionarioInicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Second-group counterpart of MesReferenciaInicial; the two are stored in separate
		''' columns.
		''' </summary>
		<XmlAttribute("MesReferencia")> _
		Public Property MesReferencia() As String
			Get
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
				Return GetColumnValue(Of String)(Columns.Sinal)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sinal, value)
			End Set
		End Property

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
		''' Double, reported as 0.0 when null. RemuneracaoHasValue distinguishes a stored zero from
		''' a missing value.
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
		''' Counterpart of TaxaFuncionarioInicial in the second group, with the same null handling.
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
		''' String column with no placeholder for null.
		''' </summary>
		<XmlAttribute("Utilizador")> _
		Public Property Utilizador() As String
			Get
				Return GetColumnValue(Of String)(Columns.Utilizador)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Utilizador, value)
			End Set
		End Property

		''' <summary>
		''' Key property. Unlike the other numeric properties, it has no HasValue companion and no
		''' null handling.
		''' </summary>
		<XmlAttribute("Pk_FicheiroSegurosValoresLOG")> _
		Public Property Pk_FicheiroSegurosValoresLOG() As Integer
			Get
				' Read directly as a non-nullable Integer. The schema declares this column
				' non-nullable, so no null check is made here.
				Return GetColumnValue(Of Integer)(Columns.Pk_FicheiroSegurosValoresLOG)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FicheiroSegurosValoresLOG, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor indexes the schema by position, not by name. Position 0 is correct
		''' only because ModifiedOn is the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 matches FK_FicheiroSeguros, the second column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_FicheiroSegurosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property TipoLogColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 matches FK_FicheiroSegurosValores: it is the sixth column added, counting
		''' ModifiedOn, FK_FicheiroSeguros, TipoLog, Ano and Mes at positions 0 to 4.
		''' </summary>
		Public Shared ReadOnly Property Fk_FicheiroSegurosValoresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NomeBeneficiarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroSSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroProcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10 is the first of the six "Inicial" columns, which run from 10 to 15.
		''' </summary>
		Public Shared ReadOnly Property MesReferenciaInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property NaturezaInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property SinalInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroDiasInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property RemuneracaoInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaFuncionarioInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		''' <summary>
		''' Index 16 starts the second group of six columns, which run from 16 to 21.
		''' </summary>
		Public Shared ReadOnly Property MesReferenciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property NaturezaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property SinalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroDiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property RemuneracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property UtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		''' <summary>
		''' Index 23 is the last position and the primary key. If a column is added before it in
		''' GetTableSchema, this index must move as well.
		''' </summary>
		Public Shared ReadOnly Property Pk_FicheiroSegurosValoresLOGColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names as shared strings. The property accessors and
		''' LoadByParam callers use these instead of literals, and they keep the database casing,
		''' for example "FK_Pessoal" for the Fk_Pessoal field.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member to compile. This
			''' field meets that requirement while every real member is shared.
			''' </summary>
			Dim x As Integer
			Public Shared ModifiedOn As String = "ModifiedOn"
			''' <summary>
			''' The field name uses Fk_ while the value uses the database spelling FK_. Property
			''' code reads the field, so the SQL always uses the value.
			''' </summary>
			Public Shared Fk_FicheiroSeguros As String = "FK_FicheiroSeguros"
			Public Shared TipoLog As String = "TipoLog"
			Public Shared Ano As String = "Ano"
			Public Shared Mes As String = "Mes"
			Public Shared Fk_FicheiroSegurosValores As String = "FK_FicheiroSegurosValores"
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared NomeBeneficiario As String = "NomeBeneficiario"
			Public Shared NumeroSS As String = "NumeroSS"
			Public Shared NumeroProcesso As String = "NumeroProcesso"
			Public Shared MesReferenciaInicial As String = "MesReferenciaInicial"
			Public Shared NaturezaInicial As String = "NaturezaInicial"
			Public Shared SinalInicial As String = "SinalInicial"
			Public Shared NumeroDiasInicial As String = "NumeroDiasInicial"
			Public Shared RemuneracaoInicial As String = "RemuneracaoInicial"
			Public Shared TaxaFuncionarioInicial As String = "TaxaFuncionarioInicial"
			Public Shared MesReferencia As String = "MesReferencia"
			Public Shared Natureza As String = "Natureza"
			Public Shared Sinal As String = "Sinal"
			Public Shared NumeroDias As String = "NumeroDias"
			Public Shared Remuneracao As String = "Remuneracao"
			Public Shared TaxaFuncionario As String = "TaxaFuncionario"
			Public Shared Utilizador As String = "Utilizador"
			''' <summary>
			''' The key column name used by the Pk_FicheiroSegurosValoresLOG property. It matches
			''' the primary key defined last in the schema.
			''' </summary>
			Public Shared Pk_FicheiroSegurosValoresLOG As String = "PK_FicheiroSegurosValoresLOG"
		End Structure
#End Region
	End Class
End Namespace
