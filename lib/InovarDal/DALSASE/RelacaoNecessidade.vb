Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_RelacaoNecessidade table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RelacaoNecessidade
		Inherits ActiveRecord(Of RelacaoNecessidade)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record meant for insertion. The schema is ensured first because
		''' SetDefaults and any later property write look columns up in it. Defaults are applied
		''' next, and only then is the record flagged new, so a later save treats it as a new row
		''' rather than an existing one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This variant takes its defaults only from ForceDefaults, and only when
		''' useDatabaseDefaults is True. With False, neither ForceDefaults nor InitSetDefaults runs,
		''' so no default-setting call happens before MarkNew flags the record as new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' A thin wrapper shared by the three constructors that want code defaults. The overload
		''' taking useDatabaseDefaults is the only constructor that does not call it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value. Defaults are applied before LoadByKey,
		''' so any column the load fills replaces the default. Unlike the two blank constructors,
		''' this one never calls MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching a single column. columnName is a plain string with no check here, so
		''' passing a constant from the Columns structure keeps it in step with the schema. For
		''' example, Columns.Fk_Escola yields "FK_Escola", the exact ColumnName used in
		''' GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' The shared entry point that every constructor calls before touching column data. It only
		''' delegates to GetTableSchema, whose IsSchemaInitialized guard makes repeat calls skip the
		''' build.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' A lazily built table description. A read while BaseSchema is still Nothing runs the
		''' build; later reads return the stored instance. CreateQuery and every typed column
		''' accessor go through this property, so they work even before any record has been
		''' constructed.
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
		''' Describes the S_RelacaoNecessidade table column by column, but only while
		''' IsSchemaInitialized is False. The order of the Columns.Add calls fixes the positions 0
		''' to 20 that the typed column accessors read. Inserting, removing or reordering a column
		''' here therefore shifts every accessor that follows it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name "SubSonicProviderSase" appears again where the finished schema
				' is registered. Both occurrences must name the same configured provider, or the
				' table is described against one provider and registered with another.
				Dim schema As New TableSchema.Table("S_RelacaoNecessidade", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The primary key is Int32, non-nullable and flagged AutoIncrement, so its value
				' is expected to come from the database on insert. That is why its property,
				' unlike the other integers, has no HasValue companion and no null substitution.
				Dim colvarPk_RelacaoNecessidade As New TableSchema.TableColumn(schema)
				colvarPk_RelacaoNecessidade.ColumnName = "PK_RelacaoNecessidade"
				colvarPk_RelacaoNecessidade.DataType = DbType.Int32
				' Every column in this method, numeric or text, gets MaxLength 0, so no column
				' here records a size. In particular, the text columns such as Atividade and the
				' Observacoes columns carry no length information in this schema.
				colvarPk_RelacaoNecessidade.MaxLength = 0
				colvarPk_RelacaoNecessidade.AutoIncrement = True
				colvarPk_RelacaoNecessidade.IsNullable = False
				colvarPk_RelacaoNecessidade.IsPrimaryKey = True
				colvarPk_RelacaoNecessidade.IsForeignKey = False
				colvarPk_RelacaoNecessidade.IsReadOnly = False
				schema.Columns.Add(colvarPk_RelacaoNecessidade)

				' AnoEconomico and every column added after it are nullable. Each matching
				' Integer, DateTime or Boolean property below turns a database NULL into a
				' substitute value and is paired with a HasValue property that reports or controls
				' the NULL.
				Dim colvarAnoEconomico As New TableSchema.TableColumn(schema)
				colvarAnoEconomico.ColumnName = "AnoEconomico"
				colvarAnoEconomico.DataType = DbType.Int32
				colvarAnoEconomico.MaxLength = 0
				colvarAnoEconomico.AutoIncrement = False
				colvarAnoEconomico.IsNullable = True
				colvarAnoEconomico.IsPrimaryKey = False
				colvarAnoEconomico.IsForeignKey = False
				colvarAnoEconomico.IsReadOnly = False
				schema.Columns.Add(colvarAnoEconomico)

				' The first of the text columns, whose String properties below pass values
				' straight through without substituting anything for NULL.
				Dim colvarAtividade As New TableSchema.TableColumn(schema)
				colvarAtividade.ColumnName = "Atividade"
				colvarAtividade.DataType = DbType.String
				colvarAtividade.MaxLength = 0
				colvarAtividade.AutoIncrement = False
				colvarAtividade.IsNullable = True
				colvarAtividade.IsPrimaryKey = False
				colvarAtividade.IsForeignKey = False
				colvarAtividade.IsReadOnly = False
				schema.Columns.Add(colvarAtividade)

				' The text column ClEconomica sits beside the integer key FK_ClEconomica added
				' further down. The two are stored independently, and nothing in this class keeps
				' them in agreement.
				Dim colvarClEconomica As New TableSchema.TableColumn(schema)
				colvarClEconomica.ColumnName = "ClEconomica"
				colvarClEconomica.DataType = DbType.String
				colvarClEconomica.MaxLength = 0
				colvarClEconomica.AutoIncrement = False
				colvarClEconomica.IsNullable = True
				colvarClEconomica.IsPrimaryKey = False
				colvarClEconomica.IsForeignKey = False
				colvarClEconomica.IsReadOnly = False
				schema.Columns.Add(colvarClEconomica)

				Dim colvarCodigo As New TableSchema.TableColumn(schema)
				colvarCodigo.ColumnName = "Codigo"
				colvarCodigo.DataType = DbType.String
				colvarCodigo.MaxLength = 0
				colvarCodigo.AutoIncrement = False
				colvarCodigo.IsNullable = True
				colvarCodigo.IsPrimaryKey = False
				colvarCodigo.IsForeignKey = False
				colvarCodigo.IsReadOnly = False
				schema.Columns.Add(colvarCodigo)

				' The first of four DateTime columns. For a NULL, their getters return a fixed
				' substitute date instead of failing.
				Dim colvarDataAutorizacao As New TableSchema.TableColumn(schema)
				colvarDataAutorizacao.ColumnName = "DataAutorizacao"
				colvarDataAutorizacao.DataType = DbType.DateTime
				colvarDataAutorizacao.MaxLength = 0
				colvarDataAutorizacao.AutoIncrement = False
				colvarDataAutorizacao.IsNullable = True
				colvarDataAutorizacao.IsPrimaryKey = False
				colvarDataAutorizacao.IsForeignKey = False
				colvarDataAutorizacao.IsReadOnly = False
				schema.Columns.Add(colvarDataAutorizacao)

				Dim colvarDataCabimentacao As New TableSchema.TableColumn(schema)
				colvarDataCabimentacao.ColumnName = "DataCabimentacao"
				colvarDataCabimentacao.DataType = DbType.DateTime
				colvarDataCabimentacao.MaxLength = 0
				colvarDataCabimentacao.AutoIncrement = False
				colvarDataCabimentacao.IsNullable = True
				colvarDataCabimentacao.IsPrimaryKey = False
				colvarDataCabimentacao.IsForeignKey = False
				colvarDataCabimentacao.IsReadOnly = False
				schema.Columns.Add(colvarDataCabimentacao)

				Dim colvarDataEconomato As New TableSchema.TableColumn(schema)
				colvarDataEconomato.ColumnName = "DataEconomato"
				colvarDataEconomato.DataType = DbType.DateTime
				colvarDataEconomato.MaxLength = 0
				colvarDataEconomato.AutoIncrement = False
				colvarDataEconomato.IsNullable = True
				colvarDataEconomato.IsPrimaryKey = False
				colvarDataEconomato.IsForeignKey = False
				colvarDataEconomato.IsReadOnly = False
				schema.Columns.Add(colvarDataEconomato)

				Dim colvarDataRelacao As New TableSchema.TableColumn(schema)
				colvarDataRelacao.ColumnName = "DataRelacao"
				colvarDataRelacao.DataType = DbType.DateTime
				colvarDataRelacao.MaxLength = 0
				colvarDataRelacao.AutoIncrement = False
				colvarDataRelacao.IsNullable = True
				colvarDataRelacao.IsPrimaryKey = False
				colvarDataRelacao.IsForeignKey = False
				colvarDataRelacao.IsReadOnly = False
				schema.Columns.Add(colvarDataRelacao)

				' The only Boolean column. Its getter reports NULL as False, so EncerradaHasValue
				' is needed to tell NULL from a stored False.
				Dim colvarEncerrada As New TableSchema.TableColumn(schema)
				colvarEncerrada.ColumnName = "Encerrada"
				colvarEncerrada.DataType = DbType.Boolean
				colvarEncerrada.MaxLength = 0
				colvarEncerrada.AutoIncrement = False
				colvarEncerrada.IsNullable = True
				colvarEncerrada.IsPrimaryKey = False
				colvarEncerrada.IsForeignKey = False
				colvarEncerrada.IsReadOnly = False
				schema.Columns.Add(colvarEncerrada)

				Dim colvarFf As New TableSchema.TableColumn(schema)
				colvarFf.ColumnName = "Ff"
				colvarFf.DataType = DbType.String
				colvarFf.MaxLength = 0
				colvarFf.AutoIncrement = False
				colvarFf.IsNullable = True
				colvarFf.IsPrimaryKey = False
				colvarFf.IsForeignKey = False
				colvarFf.IsReadOnly = False
				schema.Columns.Add(colvarFf)

				' The first of five Int32 foreign keys, at positions 11 to 15. ForeignKeyTableName
				' records the referenced table only by name; this metadata holds no referenced
				' column.
				Dim colvarFk_ClEconomica As New TableSchema.TableColumn(schema)
				colvarFk_ClEconomica.ColumnName = "FK_ClEconomica"
				colvarFk_ClEconomica.DataType = DbType.Int32
				colvarFk_ClEconomica.MaxLength = 0
				colvarFk_ClEconomica.AutoIncrement = False
				colvarFk_ClEconomica.IsNullable = True
				colvarFk_ClEconomica.IsPrimaryKey = False
				colvarFk_ClEconomica.IsForeignKey = True
				colvarFk_ClEconomica.IsReadOnly = False
				colvarFk_ClEconomica.ForeignKeyTableName = "S_ClEconomica"
				schema.Columns.Add(colvarFk_ClEconomica)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "S_Escola"
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarFk_Folio As New TableSchema.TableColumn(schema)
				colvarFk_Folio.ColumnName = "FK_Folio"
				colvarFk_Folio.DataType = DbType.Int32
				colvarFk_Folio.MaxLength = 0
				colvarFk_Folio.AutoIncrement = False
				colvarFk_Folio.IsNullable = True
				colvarFk_Folio.IsPrimaryKey = False
				colvarFk_Folio.IsForeignKey = True
				colvarFk_Folio.IsReadOnly = False
				colvarFk_Folio.ForeignKeyTableName = "S_Folio"
				schema.Columns.Add(colvarFk_Folio)

				Dim colvarFk_Requisitante As New TableSchema.TableColumn(schema)
				colvarFk_Requisitante.ColumnName = "FK_Requisitante"
				colvarFk_Requisitante.DataType = DbType.Int32
				colvarFk_Requisitante.MaxLength = 0
				colvarFk_Requisitante.AutoIncrement = False
				colvarFk_Requisitante.IsNullable = True
				colvarFk_Requisitante.IsPrimaryKey = False
				colvarFk_Requisitante.IsForeignKey = True
				colvarFk_Requisitante.IsReadOnly = False
				colvarFk_Requisitante.ForeignKeyTableName = "S_Requisitante"
				schema.Columns.Add(colvarFk_Requisitante)

				Dim colvarFk_Sector As New TableSchema.TableColumn(schema)
				colvarFk_Sector.ColumnName = "FK_Sector"
				colvarFk_Sector.DataType = DbType.Int32
				colvarFk_Sector.MaxLength = 0
				colvarFk_Sector.AutoIncrement = False
				colvarFk_Sector.IsNullable = True
				colvarFk_Sector.IsPrimaryKey = False
				colvarFk_Sector.IsForeignKey = True
				colvarFk_Sector.IsReadOnly = False
				' This is the only reference here to a table with the E_ prefix; the other four
				' foreign keys point at S_ tables.
				colvarFk_Sector.ForeignKeyTableName = "E_Sector"
				schema.Columns.Add(colvarFk_Sector)

				' Numero is a plain nullable integer with no key flags. Its property substitutes 0
				' for NULL, just like the foreign keys.
				Dim colvarNumero As New TableSchema.TableColumn(schema)
				colvarNumero.ColumnName = "Numero"
				colvarNumero.DataType = DbType.Int32
				colvarNumero.MaxLength = 0
				colvarNumero.AutoIncrement = False
				colvarNumero.IsNullable = True
				colvarNumero.IsPrimaryKey = False
				colvarNumero.IsForeignKey = False
				colvarNumero.IsReadOnly = False
				schema.Columns.Add(colvarNumero)

				Dim colvarObservacoesAutorizacao As New TableSchema.TableColumn(schema)
				colvarObservacoesAutorizacao.ColumnName = "ObservacoesAutorizacao"
				colvarObservacoesAutorizacao.DataType = DbType.String
				colvarObservacoesAutorizacao.MaxLength = 0
				colvarObservacoesAutorizacao.AutoIncrement = False
				colvarObservacoesAutorizacao.IsNullable = True
				colvarObservacoesAutorizacao.IsPrimaryKey = False
				colvarObservacoesAutorizacao.IsForeignKey = False
				colvarObservacoesAutorizacao.IsReadOnly = False
				schema.Columns.Add(colvarObservacoesAutorizacao)

				Dim colvarObservacoesCabimentacao As New TableSchema.TableColumn(schema)
				colvarObservacoesCabimentacao.ColumnName = "ObservacoesCabimentacao"
				colvarObservacoesCabimentacao.DataType = DbType.String
				colvarObservacoesCabimentacao.MaxLength = 0
				colvarObservacoesCabimentacao.AutoIncrement = False
				colvarObservacoesCabimentacao.IsNullable = True
				colvarObservacoesCabimentacao.IsPrimaryKey = False
				colvarObservacoesCabimentacao.IsForeignKey = False
				colvarObservacoesCabimentacao.IsReadOnly = False
				schema.Columns.Add(colvarObservacoesCabimentacao)

				Dim colvarObservacoesEconomato As New TableSchema.TableColumn(schema)
				colvarObservacoesEconomato.ColumnName = "ObservacoesEconomato"
				colvarObservacoesEconomato.DataType = DbType.String
				colvarObservacoesEconomato.MaxLength = 0
				colvarObservacoesEconomato.AutoIncrement = False
				colvarObservacoesEconomato.IsNullable = True
				colvarObservacoesEconomato.IsPrimaryKey = False
				colvarObservacoesEconomato.IsForeignKey = False
				colvarObservacoesEconomato.IsReadOnly = False
				schema.Columns.Add(colvarObservacoesEconomato)

				Dim colvarObservacoesRelacao As New TableSchema.TableColumn(schema)
				colvarObservacoesRelacao.ColumnName = "ObservacoesRelacao"
				colvarObservacoesRelacao.DataType = DbType.String
				colvarObservacoesRelacao.MaxLength = 0
				colvarObservacoesRelacao.AutoIncrement = False
				colvarObservacoesRelacao.IsNullable = True
				colvarObservacoesRelacao.IsPrimaryKey = False
				colvarObservacoesRelacao.IsForeignKey = False
				colvarObservacoesRelacao.IsReadOnly = False
				schema.Columns.Add(colvarObservacoesRelacao)

				' BaseSchema is what the Schema property tests against Nothing, so once it is set,
				' reads of Schema stop triggering a build. Registering with the provider under the
				' table name then makes the same description available through that provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_RelacaoNecessidade", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a query over this table. Going through Schema rather than BaseSchema ensures the
		''' description exists before the Query is created, even if no record has been constructed
		''' yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute is spelled "Pk_RelacaoNecessidade" while the database column is
		''' "PK_RelacaoNecessidade", so serialized XML and the column name differ in letter case.
		''' </summary>
		<XmlAttribute("Pk_RelacaoNecessidade")> _
		Public Property Pk_RelacaoNecessidade() As Integer
			Get
				' The value is read as a plain Integer, not Nullable, because the schema declares
				' this column non-nullable. The key string comes from the Columns structure, like
				' every other accessor.
				Return GetColumnValue(Of Integer)(Columns.Pk_RelacaoNecessidade)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RelacaoNecessidade, value)
			End Set
		End Property

		<XmlAttribute("AnoEconomico")> _
		Public Property AnoEconomico() As Integer
			Get
				' The value is read as Nullable(Of Integer) so that NULL can be detected. NULL is
				' returned as 0, which looks identical to a stored 0; only AnoEconomicoHasValue
				' tells the two apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEconomico)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' This setter always stores a concrete number. The only way to put NULL back into
				' the column is to set AnoEconomicoHasValue to False.
				SetColumnValue(Columns.AnoEconomico, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of serialized XML. The XML therefore carries only the
		''' getter's value, and a NULL appears there as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoEconomicoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEconomico) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Worked cases for the setter. Setting False stores NULL whatever was there.
				' Setting True while the column is NULL stores 0. Setting True while it holds 7
				' changes nothing, because neither branch runs.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEconomico)
				If Not value Then
					SetColumnValue(Columns.AnoEconomico, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoEconomico, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Text properties use GetColumnValue(Of String) directly and apply no substitute, unlike
		''' the integer, date and Boolean properties.
		''' </summary>
		<XmlAttribute("Atividade")> _
		Public Property Atividade() As String
			Get
				Return GetColumnValue(Of String)(Columns.Atividade)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Atividade, value)
			End Set
		End Property

		<XmlAttribute("ClEconomica")> _
		Public Property ClEconomica() As String
			Get
				Return GetColumnValue(Of String)(Columns.ClEconomica)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ClEconomica, value)
			End Set
		End Property

		<XmlAttribute("Codigo")> _
		Public Property Codigo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Codigo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigo, value)
			End Set
		End Property

		<XmlAttribute("DataAutorizacao")> _
		Public Property DataAutorizacao() As DateTime
			Get
				' A NULL date is returned as New DateTime(1900, 1, 1). Code should test
				' DataAutorizacaoHasValue rather than compare against that value, because a stored
				' date equal to it reads the same.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAutorizacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Assigning any DateTime stores it as a non-null value, so clearing the date
				' requires DataAutorizacaoHasValue = False.
				SetColumnValue(Columns.DataAutorizacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataAutorizacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAutorizacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAutorizacao)
				If Not value Then
					SetColumnValue(Columns.DataAutorizacao, Nothing)
				ElseIf columnValue Is Nothing Then
					' Turning the flag on for a NULL column stores the same substitute date the
					' getter already returned. The visible value does not change, but the column
					' stops being NULL.
					SetColumnValue(Columns.DataAutorizacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataCabimentacao")> _
		Public Property DataCabimentacao() As DateTime
			Get
				' The same NULL-to-substitute-date rule as DataAutorizacao applies here, with
				' DataCabimentacaoHasValue as the only way to tell a NULL apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataCabimentacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataCabimentacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataCabimentacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataCabimentacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataCabimentacao)
				If Not value Then
					SetColumnValue(Columns.DataCabimentacao, Nothing)
				ElseIf columnValue Is Nothing Then
					' Enabling the flag on a NULL writes the substitute date; enabling it on an
					' existing date leaves that date unchanged.
					SetColumnValue(Columns.DataCabimentacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataEconomato")> _
		Public Property DataEconomato() As DateTime
			Get
				' The same substitute-date pattern applies here, paired with
				' DataEconomatoHasValue.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEconomato)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataEconomato, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataEconomatoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEconomato) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEconomato)
				If Not value Then
					SetColumnValue(Columns.DataEconomato, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataEconomato, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataRelacao")> _
		Public Property DataRelacao() As DateTime
			Get
				' The same substitute-date pattern applies here, paired with DataRelacaoHasValue.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRelacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataRelacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataRelacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRelacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRelacao)
				If Not value Then
					SetColumnValue(Columns.DataRelacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataRelacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Encerrada")> _
		Public Property Encerrada() As Boolean
			Get
				' NULL is returned as False, which matches a stored False. Callers that must
				' distinguish the two need EncerradaHasValue.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Encerrada)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Encerrada, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property EncerradaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Encerrada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Encerrada)
				If Not value Then
					SetColumnValue(Columns.Encerrada, Nothing)
				ElseIf columnValue Is Nothing Then
					' Turning the flag on for a NULL stores False. The getter's result stays
					' False, but the column now holds a real value.
					SetColumnValue(Columns.Encerrada, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Ff is a text column passed through unchanged in both directions.
		''' </summary>
		<XmlAttribute("Ff")> _
		Public Property Ff() As String
			Get
				Return GetColumnValue(Of String)(Columns.Ff)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ff, value)
			End Set
		End Property

		<XmlAttribute("Fk_ClEconomica")> _
		Public Property Fk_ClEconomica() As Integer
			Get
				' The foreign-key getters return 0 for NULL. A caller reading 0 cannot tell "no
				' link" from a stored 0 without Fk_ClEconomicaHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ClEconomica)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Assigning 0 stores 0, not NULL, so removing the link requires
				' Fk_ClEconomicaHasValue = False.
				SetColumnValue(Columns.Fk_ClEconomica, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ClEconomicaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ClEconomica) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ClEconomica)
				If Not value Then
					SetColumnValue(Columns.Fk_ClEconomica, Nothing)
				ElseIf columnValue Is Nothing Then
					' Enabling the flag on a NULL writes 0 into this foreign key column. Nothing
					' here checks that S_ClEconomica has a row with that key.
					SetColumnValue(Columns.Fk_ClEconomica, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' This follows the same rule as Fk_ClEconomica: NULL reads as 0, and
				' Fk_EscolaHasValue reports the NULL.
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Folio")> _
		Public Property Fk_Folio() As Integer
			Get
				' This follows the same rule, with NULL read as 0 and Fk_FolioHasValue reporting
				' the NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Folio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Folio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_FolioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Folio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Folio)
				If Not value Then
					SetColumnValue(Columns.Fk_Folio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Folio, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Requisitante")> _
		Public Property Fk_Requisitante() As Integer
			Get
				' This follows the same rule, with NULL read as 0 and Fk_RequisitanteHasValue
				' reporting the NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Requisitante)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Requisitante, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_RequisitanteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Requisitante) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Requisitante)
				If Not value Then
					SetColumnValue(Columns.Fk_Requisitante, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Requisitante, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Sector")> _
		Public Property Fk_Sector() As Integer
			Get
				' This follows the same rule, with NULL read as 0. The referenced table is the
				' E_Sector named in the schema.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sector)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Sector, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SectorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sector) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sector)
				If Not value Then
					SetColumnValue(Columns.Fk_Sector, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Sector, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Numero")> _
		Public Property Numero() As Integer
			Get
				' Numero also substitutes 0 for NULL, so a stored 0 and a missing number look the
				' same unless NumeroHasValue is checked.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Numero, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Numero) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If Not value Then
					SetColumnValue(Columns.Numero, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Numero, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The four Observacoes text properties all pass values through unchanged.
		''' </summary>
		<XmlAttribute("ObservacoesAutorizacao")> _
		Public Property ObservacoesAutorizacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObservacoesAutorizacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObservacoesAutorizacao, value)
			End Set
		End Property

		<XmlAttribute("ObservacoesCabimentacao")> _
		Public Property ObservacoesCabimentacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObservacoesCabimentacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObservacoesCabimentacao, value)
			End Set
		End Property

		<XmlAttribute("ObservacoesEconomato")> _
		Public Property ObservacoesEconomato() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObservacoesEconomato)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObservacoesEconomato, value)
			End Set
		End Property

		<XmlAttribute("ObservacoesRelacao")> _
		Public Property ObservacoesRelacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObservacoesRelacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObservacoesRelacao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column accessors pick schema columns by position, not by name. Position 0 is
		''' the primary key because it is the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_RelacaoNecessidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoEconomicoColumn() As TableSchema.TableColumn
			Get
				' Position 1 is AnoEconomico, the second column added; each accessor's index must
				' track the Add order.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AtividadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ClEconomicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DataAutorizacaoColumn() As TableSchema.TableColumn
			Get
				' Position 5 is the first DateTime column, DataAutorizacao.
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property DataCabimentacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DataEconomatoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property DataRelacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property EncerradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property FfColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ClEconomicaColumn() As TableSchema.TableColumn
			Get
				' Position 11 is FK_ClEconomica, the first of the five foreign keys occupying
				' positions 11 through 15.
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FolioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RequisitanteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SectorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroColumn() As TableSchema.TableColumn
			Get
				' Position 16 is Numero, added after the last foreign key.
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesAutorizacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesCabimentacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesEconomatoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesRelacaoColumn() As TableSchema.TableColumn
			Get
				' Position 20 is the last column added. A new column appended at the end of
				' GetTableSchema would take position 21.
				Return Schema.Columns(20)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The column-name strings that every property passes to GetColumnValue and SetColumnValue.
		''' Each value must equal the ColumnName set in GetTableSchema, or the lookups will not find
		''' the column.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member; x fills that
			''' role, and nothing shown reads it.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These fields are Public Shared and not ReadOnly, so any assignment to one changes
			''' the name used by every property, accessor caller and LoadByParam caller that relies
			''' on it.
			''' </summary>
			Public Shared Pk_RelacaoNecessidade As String = "PK_RelacaoNecessidade"
			Public Shared AnoEconomico As String = "AnoEconomico"
			Public Shared Atividade As String = "Atividade"
			Public Shared ClEconomica As String = "ClEconomica"
			Public Shared Codigo As String = "Codigo"
			Public Shared DataAutorizacao As String = "DataAutorizacao"
			Public Shared DataCabimentacao As String = "DataCabimentacao"
			Public Shared DataEconomato As String = "DataEconomato"
			Public Shared DataRelacao As String = "DataRelacao"
			Public Shared Encerrada As String = "Encerrada"
			Public Shared Ff As String = "Ff"
			''' <summary>
			''' The field names use Fk_ while the strings use FK_. Only the string value matters for
			''' matching the schema column.
			''' </summary>
			Public Shared Fk_ClEconomica As String = "FK_ClEconomica"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_Folio As String = "FK_Folio"
			Public Shared Fk_Requisitante As String = "FK_Requisitante"
			Public Shared Fk_Sector As String = "FK_Sector"
			Public Shared Numero As String = "Numero"
			Public Shared ObservacoesAutorizacao As String = "ObservacoesAutorizacao"
			Public Shared ObservacoesCabimentacao As String = "ObservacoesCabimentacao"
			Public Shared ObservacoesEconomato As String = "ObservacoesEconomato"
			''' <summary>
			''' This is the last column name, matching the ObservacoesRelacao column at schema
			''' position 20.
			''' </summary>
			Public Shared ObservacoesRelacao As String = "ObservacoesRelacao"
		End Structure
#End Region
	End Class
End Namespace
