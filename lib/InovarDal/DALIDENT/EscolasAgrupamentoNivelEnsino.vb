Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_EscolasAgrupamentoNivelEnsino table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EscolasAgrupamentoNivelEnsino
		Inherits ActiveRecord(Of EscolasAgrupamentoNivelEnsino)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Same construction order as the other record classes: schema first, then defaults, then
		''' MarkNew, so that saving inserts a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' InitSetDefaults is skipped here. With False no defaults are applied; with True,
		''' ForceDefaults supplies them.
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
		''' Loads by the primary key PK_EscolasAgrupamentoNivelEnsino. Defaults set first are
		''' overwritten by the loaded values.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be one of the Columns strings so that it matches the schema name.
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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Built once under IsSchemaInitialized and registered with the same provider name used by
		''' EscolasAgrupamento. The four columns are added in a fixed order, indexes 0 to 3, which
		''' the typed accessors below rely on.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_EscolasAgrupamentoNivelEnsino", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_EscolasAgrupamentoNivelEnsino As New TableSchema.TableColumn(schema)
				colvarPk_EscolasAgrupamentoNivelEnsino.ColumnName = "PK_EscolasAgrupamentoNivelEnsino"
				colvarPk_EscolasAgrupamentoNivelEnsino.DataType = DbType.Int32
				colvarPk_EscolasAgrupamentoNivelEnsino.MaxLength = 0
				colvarPk_EscolasAgrupamentoNivelEnsino.AutoIncrement = True
				colvarPk_EscolasAgrupamentoNivelEnsino.IsNullable = False
				colvarPk_EscolasAgrupamentoNivelEnsino.IsPrimaryKey = True
				colvarPk_EscolasAgrupamentoNivelEnsino.IsForeignKey = False
				colvarPk_EscolasAgrupamentoNivelEnsino.IsReadOnly = False
				schema.Columns.Add(colvarPk_EscolasAgrupamentoNivelEnsino)

				' Index 1, declared as a foreign key with ForeignKeyTableName D_EscolaAgrupamento.
				' It is nullable, so its property maps NULL to 0.
				Dim colvarFk_EscolaAgrupamento As New TableSchema.TableColumn(schema)
				colvarFk_EscolaAgrupamento.ColumnName = "FK_EscolaAgrupamento"
				colvarFk_EscolaAgrupamento.DataType = DbType.Int32
				colvarFk_EscolaAgrupamento.MaxLength = 0
				colvarFk_EscolaAgrupamento.AutoIncrement = False
				colvarFk_EscolaAgrupamento.IsNullable = True
				colvarFk_EscolaAgrupamento.IsPrimaryKey = False
				colvarFk_EscolaAgrupamento.IsForeignKey = True
				colvarFk_EscolaAgrupamento.IsReadOnly = False
				colvarFk_EscolaAgrupamento.ForeignKeyTableName = "D_EscolaAgrupamento"
				schema.Columns.Add(colvarFk_EscolaAgrupamento)

				' Index 2, declared as a foreign key to D_NivelEnsino, also nullable.
				Dim colvarFk_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelEnsino.ColumnName = "FK_NivelEnsino"
				colvarFk_NivelEnsino.DataType = DbType.Int32
				colvarFk_NivelEnsino.MaxLength = 0
				colvarFk_NivelEnsino.AutoIncrement = False
				colvarFk_NivelEnsino.IsNullable = True
				colvarFk_NivelEnsino.IsPrimaryKey = False
				colvarFk_NivelEnsino.IsForeignKey = True
				colvarFk_NivelEnsino.IsReadOnly = False
				colvarFk_NivelEnsino.ForeignKeyTableName = "D_NivelEnsino"
				schema.Columns.Add(colvarFk_NivelEnsino)

				' Index 3, a nullable string whose property applies no NULL mapping.
				Dim colvarOferecido As New TableSchema.TableColumn(schema)
				colvarOferecido.ColumnName = "Oferecido"
				colvarOferecido.DataType = DbType.String
				colvarOferecido.MaxLength = 0
				colvarOferecido.AutoIncrement = False
				colvarOferecido.IsNullable = True
				colvarOferecido.IsPrimaryKey = False
				colvarOferecido.IsForeignKey = False
				colvarOferecido.IsReadOnly = False
				schema.Columns.Add(colvarOferecido)

				' Assigned only after all four columns exist.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_EscolasAgrupamentoNivelEnsino", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EscolasAgrupamentoNivelEnsino")> _
		Public Property Pk_EscolasAgrupamentoNivelEnsino() As Integer
			Get
				' Plain Integer read, because the key column is non-nullable and auto-increment.
				Return GetColumnValue(Of Integer)(Columns.Pk_EscolasAgrupamentoNivelEnsino)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EscolasAgrupamentoNivelEnsino, value)
			End Set
		End Property

		<XmlAttribute("Fk_EscolaAgrupamento")> _
		Public Property Fk_EscolaAgrupamento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaAgrupamento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EscolaAgrupamento, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this out of XML. False writes NULL; True replaces only a NULL with 0.
		''' Example: when FK_EscolaAgrupamento is NULL, Fk_EscolaAgrupamento reads 0 and this flag
		''' reads False. After setting the flag True, 0 is stored and the flag reads True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaAgrupamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaAgrupamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaAgrupamento)
				If Not value Then
					SetColumnValue(Columns.Fk_EscolaAgrupamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EscolaAgrupamento, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_NivelEnsino")> _
		Public Property Fk_NivelEnsino() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelEnsino, value)
			End Set
		End Property

		''' <summary>
		''' Same rule for FK_NivelEnsino: an existing value such as 3 survives setting this True,
		''' and setting it False writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_NivelEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelEnsino, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Oferecido")> _
		Public Property Oferecido() As String
			Get
				Return GetColumnValue(Of String)(Columns.Oferecido)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Oferecido, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The index must follow the Add order in GetTableSchema; this is the first column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_EscolasAgrupamentoNivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaAgrupamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property OferecidoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The names must match the ColumnName strings exactly. The field x exists because a Visual
		''' Basic Structure needs an instance member, and the other fields are Shared.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_EscolasAgrupamentoNivelEnsino As String = "PK_EscolasAgrupamentoNivelEnsino"
			Public Shared Fk_EscolaAgrupamento As String = "FK_EscolaAgrupamento"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
			Public Shared Oferecido As String = "Oferecido"
		End Structure
#End Region
	End Class
End Namespace
