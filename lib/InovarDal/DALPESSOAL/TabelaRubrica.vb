Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the TabelaRubricas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TabelaRubrica
		Inherits ActiveRecord(Of TabelaRubrica)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved record. The schema is built before SetDefaults and MarkNew so
		''' that both see the full column set.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. False leaves the record with no defaults, and True uses
		''' ForceDefaults instead. A Boolean argument always resolves to this overload rather than
		''' the Object key overload.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Called by the parameterless constructor and both loading constructors, but not by the
		''' Boolean one.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads by primary key PK_TabelaRubrica after defaults are applied. Because MarkNew is not
		''' called, the instance is not treated as a new record.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Pass a Columns string such as Columns.CodigoInterno as columnName. The value must match
		''' a ColumnName registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Reached from every constructor and from Schema. The build in GetTableSchema is guarded
		''' by IsSchemaInitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds BaseSchema on first access. This lets CreateQuery and the typed-column properties
		''' work before any instance exists.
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
		''' Defines table TabelaRubricas, with a plural name that differs from the class name, in
		''' schema dbo on provider SubSonicProviderPessoal. Columns are fetched later by position
		''' from 0 to 13, so the Add order below must stay in step with the typed-column properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("TabelaRubricas", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is added first here, unlike in TabelaIRT. It is auto-incrementing and
				' non-nullable, so its property reads a plain Integer and has no HasValue pair.
				Dim colvarPk_TabelaRubrica As New TableSchema.TableColumn(schema)
				colvarPk_TabelaRubrica.ColumnName = "PK_TabelaRubrica"
				colvarPk_TabelaRubrica.DataType = DbType.Int32
				colvarPk_TabelaRubrica.MaxLength = 0
				colvarPk_TabelaRubrica.AutoIncrement = True
				colvarPk_TabelaRubrica.IsNullable = False
				colvarPk_TabelaRubrica.IsPrimaryKey = True
				colvarPk_TabelaRubrica.IsForeignKey = False
				colvarPk_TabelaRubrica.IsReadOnly = False
				schema.Columns.Add(colvarPk_TabelaRubrica)

				' TipoAbono is declared Double, so it follows the numeric null-to-0 pattern rather
				' than being treated as text.
				Dim colvarTipoAbono As New TableSchema.TableColumn(schema)
				colvarTipoAbono.ColumnName = "TipoAbono"
				colvarTipoAbono.DataType = DbType.Double
				colvarTipoAbono.MaxLength = 0
				colvarTipoAbono.AutoIncrement = False
				colvarTipoAbono.IsNullable = True
				colvarTipoAbono.IsPrimaryKey = False
				colvarTipoAbono.IsForeignKey = False
				colvarTipoAbono.IsReadOnly = False
				schema.Columns.Add(colvarTipoAbono)

				Dim colvarDesignacao As New TableSchema.TableColumn(schema)
				colvarDesignacao.ColumnName = "Designacao"
				colvarDesignacao.DataType = DbType.String
				colvarDesignacao.MaxLength = 0
				colvarDesignacao.AutoIncrement = False
				colvarDesignacao.IsNullable = True
				colvarDesignacao.IsPrimaryKey = False
				colvarDesignacao.IsForeignKey = False
				colvarDesignacao.IsReadOnly = False
				schema.Columns.Add(colvarDesignacao)

				' Retroactivo and Docente are the only Boolean columns. Both are nullable, and
				' each gets a HasValue property that separates null from False.
				Dim colvarRetroactivo As New TableSchema.TableColumn(schema)
				colvarRetroactivo.ColumnName = "Retroactivo"
				colvarRetroactivo.DataType = DbType.Boolean
				colvarRetroactivo.MaxLength = 0
				colvarRetroactivo.AutoIncrement = False
				colvarRetroactivo.IsNullable = True
				colvarRetroactivo.IsPrimaryKey = False
				colvarRetroactivo.IsForeignKey = False
				colvarRetroactivo.IsReadOnly = False
				schema.Columns.Add(colvarRetroactivo)

				' From here on, every column except Docente is a nullable string. String columns
				' get plain pass-through properties with no HasValue companion.
				Dim colvarClassificacaoEconomica As New TableSchema.TableColumn(schema)
				colvarClassificacaoEconomica.ColumnName = "ClassificacaoEconomica"
				colvarClassificacaoEconomica.DataType = DbType.String
				colvarClassificacaoEconomica.MaxLength = 0
				colvarClassificacaoEconomica.AutoIncrement = False
				colvarClassificacaoEconomica.IsNullable = True
				colvarClassificacaoEconomica.IsPrimaryKey = False
				colvarClassificacaoEconomica.IsForeignKey = False
				colvarClassificacaoEconomica.IsReadOnly = False
				schema.Columns.Add(colvarClassificacaoEconomica)

				Dim colvarCodigoInterno As New TableSchema.TableColumn(schema)
				colvarCodigoInterno.ColumnName = "CodigoInterno"
				colvarCodigoInterno.DataType = DbType.String
				colvarCodigoInterno.MaxLength = 0
				colvarCodigoInterno.AutoIncrement = False
				colvarCodigoInterno.IsNullable = True
				colvarCodigoInterno.IsPrimaryKey = False
				colvarCodigoInterno.IsForeignKey = False
				colvarCodigoInterno.IsReadOnly = False
				schema.Columns.Add(colvarCodigoInterno)

				Dim colvarAbreviatura As New TableSchema.TableColumn(schema)
				colvarAbreviatura.ColumnName = "Abreviatura"
				colvarAbreviatura.DataType = DbType.String
				colvarAbreviatura.MaxLength = 0
				colvarAbreviatura.AutoIncrement = False
				colvarAbreviatura.IsNullable = True
				colvarAbreviatura.IsPrimaryKey = False
				colvarAbreviatura.IsForeignKey = False
				colvarAbreviatura.IsReadOnly = False
				schema.Columns.Add(colvarAbreviatura)

				Dim colvarDocente As New TableSchema.TableColumn(schema)
				colvarDocente.ColumnName = "Docente"
				colvarDocente.DataType = DbType.Boolean
				colvarDocente.MaxLength = 0
				colvarDocente.AutoIncrement = False
				colvarDocente.IsNullable = True
				colvarDocente.IsPrimaryKey = False
				colvarDocente.IsForeignKey = False
				colvarDocente.IsReadOnly = False
				schema.Columns.Add(colvarDocente)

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

				Dim colvarClassificacao_Poc As New TableSchema.TableColumn(schema)
				colvarClassificacao_Poc.ColumnName = "Classificacao_Poc"
				colvarClassificacao_Poc.DataType = DbType.String
				colvarClassificacao_Poc.MaxLength = 0
				colvarClassificacao_Poc.AutoIncrement = False
				colvarClassificacao_Poc.IsNullable = True
				colvarClassificacao_Poc.IsPrimaryKey = False
				colvarClassificacao_Poc.IsForeignKey = False
				colvarClassificacao_Poc.IsReadOnly = False
				schema.Columns.Add(colvarClassificacao_Poc)

				Dim colvarClassifEconomicaAlternativa As New TableSchema.TableColumn(schema)
				colvarClassifEconomicaAlternativa.ColumnName = "ClassifEconomicaAlternativa"
				colvarClassifEconomicaAlternativa.DataType = DbType.String
				colvarClassifEconomicaAlternativa.MaxLength = 0
				colvarClassifEconomicaAlternativa.AutoIncrement = False
				colvarClassifEconomicaAlternativa.IsNullable = True
				colvarClassifEconomicaAlternativa.IsPrimaryKey = False
				colvarClassifEconomicaAlternativa.IsForeignKey = False
				colvarClassifEconomicaAlternativa.IsReadOnly = False
				schema.Columns.Add(colvarClassifEconomicaAlternativa)

				Dim colvarDesignacaoAlternativa As New TableSchema.TableColumn(schema)
				colvarDesignacaoAlternativa.ColumnName = "DesignacaoAlternativa"
				colvarDesignacaoAlternativa.DataType = DbType.String
				colvarDesignacaoAlternativa.MaxLength = 0
				colvarDesignacaoAlternativa.AutoIncrement = False
				colvarDesignacaoAlternativa.IsNullable = True
				colvarDesignacaoAlternativa.IsPrimaryKey = False
				colvarDesignacaoAlternativa.IsForeignKey = False
				colvarDesignacaoAlternativa.IsReadOnly = False
				schema.Columns.Add(colvarDesignacaoAlternativa)

				Dim colvarClassifEconomica_OrgaosSociais As New TableSchema.TableColumn(schema)
				colvarClassifEconomica_OrgaosSociais.ColumnName = "ClassifEconomica_OrgaosSociais"
				colvarClassifEconomica_OrgaosSociais.DataType = DbType.String
				colvarClassifEconomica_OrgaosSociais.MaxLength = 0
				colvarClassifEconomica_OrgaosSociais.AutoIncrement = False
				colvarClassifEconomica_OrgaosSociais.IsNullable = True
				colvarClassifEconomica_OrgaosSociais.IsPrimaryKey = False
				colvarClassifEconomica_OrgaosSociais.IsForeignKey = False
				colvarClassifEconomica_OrgaosSociais.IsReadOnly = False
				schema.Columns.Add(colvarClassifEconomica_OrgaosSociais)

				Dim colvarClassificacao_Poc_OrgaosSociais As New TableSchema.TableColumn(schema)
				colvarClassificacao_Poc_OrgaosSociais.ColumnName = "Classificacao_Poc_OrgaosSociais"
				colvarClassificacao_Poc_OrgaosSociais.DataType = DbType.String
				colvarClassificacao_Poc_OrgaosSociais.MaxLength = 0
				colvarClassificacao_Poc_OrgaosSociais.AutoIncrement = False
				colvarClassificacao_Poc_OrgaosSociais.IsNullable = True
				colvarClassificacao_Poc_OrgaosSociais.IsPrimaryKey = False
				colvarClassificacao_Poc_OrgaosSociais.IsForeignKey = False
				colvarClassificacao_Poc_OrgaosSociais.IsReadOnly = False
				schema.Columns.Add(colvarClassificacao_Poc_OrgaosSociais)

				' BaseSchema is assigned only once all fourteen columns are in place. The same
				' object is registered with the provider under the table name "TabelaRubricas",
				' not the class name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("TabelaRubricas", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so calling this first still triggers the schema build.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_TabelaRubrica")> _
		Public Property Pk_TabelaRubrica() As Integer
			Get
				' A non-nullable read via GetColumnValue(Of Integer), with no null branch.
				Return GetColumnValue(Of Integer)(Columns.Pk_TabelaRubrica)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TabelaRubrica, value)
			End Set
		End Property

		<XmlAttribute("TipoAbono")> _
		Public Property TipoAbono() As Double
			Get
				' A null TipoAbono reads as 0, so a stored 0 and a null look the same unless
				' TipoAbonoHasValue is checked.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TipoAbono)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TipoAbono, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TipoAbonoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TipoAbono) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes 0 only when the column is null, and leaves an
				' existing value unchanged.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TipoAbono)
				If Not value Then
					SetColumnValue(Columns.TipoAbono, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoAbono, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				' Returned as stored, with no default applied for null.
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property

		<XmlAttribute("Retroactivo")> _
		Public Property Retroactivo() As Boolean
			Get
				' A null column reads as False. A getter result of False can therefore mean either
				' a stored False or no value at all.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Retroactivo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Retroactivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RetroactivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Retroactivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column writes False. The getter still reads False, but
				' RetroactivoHasValue now reads True. Setting False clears the column back to
				' null.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Retroactivo)
				If Not value Then
					SetColumnValue(Columns.Retroactivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Retroactivo, False)
				End If
			End Set
		End Property

		<XmlAttribute("ClassificacaoEconomica")> _
		Public Property ClassificacaoEconomica() As String
			Get
				' Pass-through string, like the other string columns in this class.
				Return GetColumnValue(Of String)(Columns.ClassificacaoEconomica)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ClassificacaoEconomica, value)
			End Set
		End Property

		<XmlAttribute("CodigoInterno")> _
		Public Property CodigoInterno() As String
			Get
				' Returned as stored. Its Columns string can serve as the column name for
				' LoadByParam.
				Return GetColumnValue(Of String)(Columns.CodigoInterno)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoInterno, value)
			End Set
		End Property

		<XmlAttribute("Abreviatura")> _
		Public Property Abreviatura() As String
			Get
				' Returned as stored, with no default.
				Return GetColumnValue(Of String)(Columns.Abreviatura)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Abreviatura, value)
			End Set
		End Property

		<XmlAttribute("Docente")> _
		Public Property Docente() As Boolean
			Get
				' Uses the same null-to-False mapping as Retroactivo. Use DocenteHasValue to
				' detect null.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Docente)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Docente, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DocenteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Docente) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True fills a null column with False and leaves an existing True or False
				' untouched. False writes null.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Docente)
				If Not value Then
					SetColumnValue(Columns.Docente, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Docente, False)
				End If
			End Set
		End Property

		<XmlAttribute("Entidade")> _
		Public Property Entidade() As String
			Get
				' Returned as stored, with no default.
				Return GetColumnValue(Of String)(Columns.Entidade)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Entidade, value)
			End Set
		End Property

		<XmlAttribute("Classificacao_Poc")> _
		Public Property Classificacao_Poc() As String
			Get
				' Returned as stored. The property name, the XML attribute and the column name all
				' share the spelling Classificacao_Poc.
				Return GetColumnValue(Of String)(Columns.Classificacao_Poc)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Classificacao_Poc, value)
			End Set
		End Property

		<XmlAttribute("ClassifEconomicaAlternativa")> _
		Public Property ClassifEconomicaAlternativa() As String
			Get
				' Returned as stored, with no default.
				Return GetColumnValue(Of String)(Columns.ClassifEconomicaAlternativa)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ClassifEconomicaAlternativa, value)
			End Set
		End Property

		<XmlAttribute("DesignacaoAlternativa")> _
		Public Property DesignacaoAlternativa() As String
			Get
				' Returned as stored, with no default.
				Return GetColumnValue(Of String)(Columns.DesignacaoAlternativa)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DesignacaoAlternativa, value)
			End Set
		End Property

		<XmlAttribute("ClassifEconomica_OrgaosSociais")> _
		Public Property ClassifEconomica_OrgaosSociais() As String
			Get
				' Returned as stored, with no default.
				Return GetColumnValue(Of String)(Columns.ClassifEconomica_OrgaosSociais)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ClassifEconomica_OrgaosSociais, value)
			End Set
		End Property

		<XmlAttribute("Classificacao_Poc_OrgaosSociais")> _
		Public Property Classificacao_Poc_OrgaosSociais() As String
			Get
				' The last property. Like the other strings, it has no HasValue pair.
				Return GetColumnValue(Of String)(Columns.Classificacao_Poc_OrgaosSociais)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Classificacao_Poc_OrgaosSociais, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_TabelaRubricaColumn() As TableSchema.TableColumn
			Get
				' Index 0 is the key only because it is the first column added in GetTableSchema.
				' Moving it would shift every typed-column index.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property TipoAbonoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property RetroactivoColumn() As TableSchema.TableColumn
			Get
				' Index 3 is Retroactivo because three columns are added before it.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ClassificacaoEconomicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoInternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property AbreviaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DocenteColumn() As TableSchema.TableColumn
			Get
				' Index 7 is Docente, the second Boolean column in Add order.
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property EntidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Classificacao_PocColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property ClassifEconomicaAlternativaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoAlternativaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property ClassifEconomica_OrgaosSociaisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Classificacao_Poc_OrgaosSociaisColumn() As TableSchema.TableColumn
			Get
				' Index 13 is the last of the fourteen columns. A new column appended in
				' GetTableSchema would take index 14.
				Return Schema.Columns(13)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the column-name strings used by the property accessors and available for
		''' LoadByParam. Each value must equal the matching ColumnName in GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The field is spelled Pk_TabelaRubrica, but its value keeps the table's casing,
			''' PK_TabelaRubrica.
			''' </summary>
			Public Shared Pk_TabelaRubrica As String = "PK_TabelaRubrica"
			Public Shared TipoAbono As String = "TipoAbono"
			Public Shared Designacao As String = "Designacao"
			Public Shared Retroactivo As String = "Retroactivo"
			Public Shared ClassificacaoEconomica As String = "ClassificacaoEconomica"
			Public Shared CodigoInterno As String = "CodigoInterno"
			Public Shared Abreviatura As String = "Abreviatura"
			Public Shared Docente As String = "Docente"
			Public Shared Entidade As String = "Entidade"
			Public Shared Classificacao_Poc As String = "Classificacao_Poc"
			Public Shared ClassifEconomicaAlternativa As String = "ClassifEconomicaAlternativa"
			Public Shared DesignacaoAlternativa As String = "DesignacaoAlternativa"
			Public Shared ClassifEconomica_OrgaosSociais As String = "ClassifEconomica_OrgaosSociais"
			Public Shared Classificacao_Poc_OrgaosSociais As String = "Classificacao_Poc_OrgaosSociais"
		End Structure
#End Region
	End Class
End Namespace
