Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the RelatorioExportacaoFicheiros table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RelatorioExportacaoFicheiro
		Inherits ActiveRecord(Of RelatorioExportacaoFicheiro)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record: the schema is built if needed, SetDefaults fills the class
		''' defaults, and MarkNew makes a later save perform an insert, with Id left to the
		''' database.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False leaves every column unset, because neither SetDefaults nor ForceDefaults
		''' runs. Passing True applies only ForceDefaults.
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
		''' Loads one existing row by its Id value. MarkNew is skipped, so the record is treated as
		''' loaded rather than new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any registered column, for example Columns.Tipo with a string value. The name
		''' must match a ColumnName added in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Returns the cached BaseSchema and builds it first if no instance or query has done so
		''' yet. Every typed column accessor below goes through here.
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
			' The column list is built only once. The Add order fixes positions 0 to 14, which the
			' typed column accessors read by number.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("RelatorioExportacaoFicheiros", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Id is the autoincrementing, non-nullable primary key. That is why its property
				' reads a plain Integer and has no HasValue companion.
				Dim colvarId As New TableSchema.TableColumn(schema)
				colvarId.ColumnName = "Id"
				colvarId.DataType = DbType.Int32
				colvarId.MaxLength = 0
				colvarId.AutoIncrement = True
				colvarId.IsNullable = False
				colvarId.IsPrimaryKey = True
				colvarId.IsForeignKey = False
				colvarId.IsReadOnly = False
				schema.Columns.Add(colvarId)

				Dim colvarTipo As New TableSchema.TableColumn(schema)
				colvarTipo.ColumnName = "Tipo"
				colvarTipo.DataType = DbType.String
				colvarTipo.MaxLength = 0
				colvarTipo.AutoIncrement = False
				colvarTipo.IsNullable = True
				colvarTipo.IsPrimaryKey = False
				colvarTipo.IsForeignKey = False
				colvarTipo.IsReadOnly = False
				schema.Columns.Add(colvarTipo)

				' Ano and Mes are nullable integers. Each gets a HasValue companion property
				' because a plain Integer property cannot show NULL.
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

				Dim colvarSucesso As New TableSchema.TableColumn(schema)
				colvarSucesso.ColumnName = "Sucesso"
				colvarSucesso.DataType = DbType.Boolean
				colvarSucesso.MaxLength = 0
				colvarSucesso.AutoIncrement = False
				colvarSucesso.IsNullable = True
				colvarSucesso.IsPrimaryKey = False
				colvarSucesso.IsForeignKey = False
				colvarSucesso.IsReadOnly = False
				schema.Columns.Add(colvarSucesso)

				Dim colvarErro As New TableSchema.TableColumn(schema)
				colvarErro.ColumnName = "Erro"
				colvarErro.DataType = DbType.String
				colvarErro.MaxLength = 0
				colvarErro.AutoIncrement = False
				colvarErro.IsNullable = True
				colvarErro.IsPrimaryKey = False
				colvarErro.IsForeignKey = False
				colvarErro.IsReadOnly = False
				schema.Columns.Add(colvarErro)

				' Data is the only date column. Hora is stored separately as text, and this class
				' does not combine the two.
				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

				Dim colvarHora As New TableSchema.TableColumn(schema)
				colvarHora.ColumnName = "Hora"
				colvarHora.DataType = DbType.String
				colvarHora.MaxLength = 0
				colvarHora.AutoIncrement = False
				colvarHora.IsNullable = True
				colvarHora.IsPrimaryKey = False
				colvarHora.IsForeignKey = False
				colvarHora.IsReadOnly = False
				schema.Columns.Add(colvarHora)

				' The remaining columns are nullable strings. Their properties pass the stored
				' value straight through, with no substitute value and no HasValue pairing.
				Dim colvarCaminho As New TableSchema.TableColumn(schema)
				colvarCaminho.ColumnName = "Caminho"
				colvarCaminho.DataType = DbType.String
				colvarCaminho.MaxLength = 0
				colvarCaminho.AutoIncrement = False
				colvarCaminho.IsNullable = True
				colvarCaminho.IsPrimaryKey = False
				colvarCaminho.IsForeignKey = False
				colvarCaminho.IsReadOnly = False
				schema.Columns.Add(colvarCaminho)

				Dim colvarCodigoEscolaAgrupamento As New TableSchema.TableColumn(schema)
				colvarCodigoEscolaAgrupamento.ColumnName = "CodigoEscolaAgrupamento"
				colvarCodigoEscolaAgrupamento.DataType = DbType.String
				colvarCodigoEscolaAgrupamento.MaxLength = 0
				colvarCodigoEscolaAgrupamento.AutoIncrement = False
				colvarCodigoEscolaAgrupamento.IsNullable = True
				colvarCodigoEscolaAgrupamento.IsPrimaryKey = False
				colvarCodigoEscolaAgrupamento.IsForeignKey = False
				colvarCodigoEscolaAgrupamento.IsReadOnly = False
				schema.Columns.Add(colvarCodigoEscolaAgrupamento)

				Dim colvarNomeResponsavel As New TableSchema.TableColumn(schema)
				colvarNomeResponsavel.ColumnName = "NomeResponsavel"
				colvarNomeResponsavel.DataType = DbType.String
				colvarNomeResponsavel.MaxLength = 0
				colvarNomeResponsavel.AutoIncrement = False
				colvarNomeResponsavel.IsNullable = True
				colvarNomeResponsavel.IsPrimaryKey = False
				colvarNomeResponsavel.IsForeignKey = False
				colvarNomeResponsavel.IsReadOnly = False
				schema.Columns.Add(colvarNomeResponsavel)

				Dim colvarTelefoneResponsavel As New TableSchema.TableColumn(schema)
				colvarTelefoneResponsavel.ColumnName = "TelefoneResponsavel"
				colvarTelefoneResponsavel.DataType = DbType.String
				colvarTelefoneResponsavel.MaxLength = 0
				colvarTelefoneResponsavel.AutoIncrement = False
				colvarTelefoneResponsavel.IsNullable = True
				colvarTelefoneResponsavel.IsPrimaryKey = False
				colvarTelefoneResponsavel.IsForeignKey = False
				colvarTelefoneResponsavel.IsReadOnly = False
				schema.Columns.Add(colvarTelefoneResponsavel)

				Dim colvarFaxResponsavel As New TableSchema.TableColumn(schema)
				colvarFaxResponsavel.ColumnName = "FaxResponsavel"
				colvarFaxResponsavel.DataType = DbType.String
				colvarFaxResponsavel.MaxLength = 0
				colvarFaxResponsavel.AutoIncrement = False
				colvarFaxResponsavel.IsNullable = True
				colvarFaxResponsavel.IsPrimaryKey = False
				colvarFaxResponsavel.IsForeignKey = False
				colvarFaxResponsavel.IsReadOnly = False
				schema.Columns.Add(colvarFaxResponsavel)

				Dim colvarEmailResponsavel As New TableSchema.TableColumn(schema)
				colvarEmailResponsavel.ColumnName = "EmailResponsavel"
				colvarEmailResponsavel.DataType = DbType.String
				colvarEmailResponsavel.MaxLength = 0
				colvarEmailResponsavel.AutoIncrement = False
				colvarEmailResponsavel.IsNullable = True
				colvarEmailResponsavel.IsPrimaryKey = False
				colvarEmailResponsavel.IsForeignKey = False
				colvarEmailResponsavel.IsReadOnly = False
				schema.Columns.Add(colvarEmailResponsavel)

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

				BaseSchema = schema
				' Registers the finished schema with the same named provider that was passed to
				' the Table constructor, under the table name.
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("RelatorioExportacaoFicheiros", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema here guarantees the columns are defined before the Query is built over
		''' them.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Id")> _
		Public Property Id() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Id)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id, value)
			End Set
		End Property

		<XmlAttribute("Tipo")> _
		Public Property Tipo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Tipo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Tipo, value)
			End Set
		End Property

		''' <summary>
		''' Reading Ano turns a NULL into 0, so 0 alone cannot tell a stored zero from a missing
		''' value. AnoHasValue makes that distinction.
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
				' Writing any Integer, including 0, makes the column non-NULL.
				SetColumnValue(Columns.Ano, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML. Ano itself is written as an attribute, so a NULL
		''' Ano appears in XML output as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				' False writes NULL whatever was stored, while True fills in 0 only when the
				' column was NULL. Example: with Ano holding 7, setting True leaves 7 and setting
				' False clears it; setting True again then stores 0.
				If Not value Then
					SetColumnValue(Columns.Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ano, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Mes follows the same pattern as Ano: NULL reads back as 0, and MesHasValue reports
		''' whether a value is really stored.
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
				' The same rule as for Ano applies. False clears the column to NULL, and True
				' writes 0 only over a NULL, so a Mes of 3 stays 3.
				If Not value Then
					SetColumnValue(Columns.Mes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mes, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Sucesso")> _
		Public Property Sucesso() As Boolean
			Get
				' A NULL Sucesso reads as False. Only SucessoHasValue can tell it apart from a
				' stored False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Sucesso)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Sucesso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SucessoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Sucesso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Sucesso)
				' Setting False here clears the column to NULL rather than storing False. To store
				' False, assign Sucesso = False instead.
				If Not value Then
					SetColumnValue(Columns.Sucesso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Sucesso, False)
				End If
			End Set
		End Property

		<XmlAttribute("Erro")> _
		Public Property Erro() As String
			Get
				Return GetColumnValue(Of String)(Columns.Erro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Erro, value)
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' A NULL date is reported as the fixed DateTime built below rather than Nothing. A
				' stored row could hold that same date, so DataHasValue is the reliable test.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					' The stored value is the same fixed DateTime the getter returns for NULL.
					' After this, Data reads the same as before, but DataHasValue now reads True.
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Hora is plain text, so no time format is enforced here and any string is accepted.
		''' </summary>
		<XmlAttribute("Hora")> _
		Public Property Hora() As String
			Get
				Return GetColumnValue(Of String)(Columns.Hora)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Hora, value)
			End Set
		End Property

		<XmlAttribute("Caminho")> _
		Public Property Caminho() As String
			Get
				Return GetColumnValue(Of String)(Columns.Caminho)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Caminho, value)
			End Set
		End Property

		<XmlAttribute("CodigoEscolaAgrupamento")> _
		Public Property CodigoEscolaAgrupamento() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoEscolaAgrupamento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoEscolaAgrupamento, value)
			End Set
		End Property

		<XmlAttribute("NomeResponsavel")> _
		Public Property NomeResponsavel() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeResponsavel)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeResponsavel, value)
			End Set
		End Property

		<XmlAttribute("TelefoneResponsavel")> _
		Public Property TelefoneResponsavel() As String
			Get
				Return GetColumnValue(Of String)(Columns.TelefoneResponsavel)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TelefoneResponsavel, value)
			End Set
		End Property

		<XmlAttribute("FaxResponsavel")> _
		Public Property FaxResponsavel() As String
			Get
				Return GetColumnValue(Of String)(Columns.FaxResponsavel)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FaxResponsavel, value)
			End Set
		End Property

		<XmlAttribute("EmailResponsavel")> _
		Public Property EmailResponsavel() As String
			Get
				Return GetColumnValue(Of String)(Columns.EmailResponsavel)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmailResponsavel, value)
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
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed accessors index Schema.Columns by position, so each number must match the Add
		''' order in GetTableSchema, running from Id at 0 to Observacoes at 14.
		''' </summary>
		Public Shared ReadOnly Property IdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is Sucesso because it is the fifth column added, after Id, Tipo, Ano and Mes.
		''' </summary>
		Public Shared ReadOnly Property SucessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ErroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Data sits at index 6, after Erro, matching its place in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property HoraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property CaminhoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoEscolaAgrupamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property NomeResponsavelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property TelefoneResponsavelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property FaxResponsavelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property EmailResponsavelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Observacoes was added last, at index 14. A column appended in GetTableSchema would take
		''' index 15.
		''' </summary>
		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' This field is present only because a Visual Basic structure needs an instance
			''' member. Callers use the Shared strings below.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Each string must equal the ColumnName set in GetTableSchema, because the properties
			''' above look values up by these names through GetColumnValue and SetColumnValue.
			''' </summary>
			Public Shared Id As String = "Id"
			Public Shared Tipo As String = "Tipo"
			Public Shared Ano As String = "Ano"
			Public Shared Mes As String = "Mes"
			Public Shared Sucesso As String = "Sucesso"
			Public Shared Erro As String = "Erro"
			Public Shared Data As String = "Data"
			Public Shared Hora As String = "Hora"
			Public Shared Caminho As String = "Caminho"
			Public Shared CodigoEscolaAgrupamento As String = "CodigoEscolaAgrupamento"
			Public Shared NomeResponsavel As String = "NomeResponsavel"
			Public Shared TelefoneResponsavel As String = "TelefoneResponsavel"
			Public Shared FaxResponsavel As String = "FaxResponsavel"
			Public Shared EmailResponsavel As String = "EmailResponsavel"
			Public Shared Observacoes As String = "Observacoes"
		End Structure
#End Region
	End Class
End Namespace
