Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_BonificacoesEscaloes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class BonificacoesEscalo
		Inherits ActiveRecord(Of BonificacoesEscalo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' New unsaved row: the schema is built first, SetDefaults runs, and MarkNew ensures that
		''' saving inserts a row into S_BonificacoesEscaloes.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Use this to choose between the schema's defaults (True, via ForceDefaults) and no
		''' defaults at all (False). SetDefaults is not called on either path.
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
		''' Loads by primary key after the usual schema and default steps. MarkNew is not called.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row matching one column; the name should come from Columns, for example
		''' Columns.Fk_Escalao.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor so that the shared schema exists before any column is
		''' read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the shared definition lazily, which lets CreateQuery and the column properties be
		''' used without an instance.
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
			' The definition is built only when it is not yet initialised; otherwise the existing
			' one stays in place.
			If Not IsSchemaInitialized Then
				' Defines table S_BonificacoesEscaloes in schema dbo, using the
				' SubSonicProviderSase provider that it is registered with at the end.
				Dim schema As New TableSchema.Table("S_BonificacoesEscaloes", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key: non-nullable, auto-incremented by the database and added first, so
				' it sits at index 0.
				Dim colvarPk_BonificacoesEscaloes As New TableSchema.TableColumn(schema)
				colvarPk_BonificacoesEscaloes.ColumnName = "PK_BonificacoesEscaloes"
				colvarPk_BonificacoesEscaloes.DataType = DbType.Int32
				colvarPk_BonificacoesEscaloes.MaxLength = 0
				colvarPk_BonificacoesEscaloes.AutoIncrement = True
				colvarPk_BonificacoesEscaloes.IsNullable = False
				colvarPk_BonificacoesEscaloes.IsPrimaryKey = True
				colvarPk_BonificacoesEscaloes.IsForeignKey = False
				colvarPk_BonificacoesEscaloes.IsReadOnly = False
				schema.Columns.Add(colvarPk_BonificacoesEscaloes)

				' Nullable foreign key into S_Ano, at index 1.
				Dim colvarFk_Ano As New TableSchema.TableColumn(schema)
				colvarFk_Ano.ColumnName = "FK_Ano"
				colvarFk_Ano.DataType = DbType.Int32
				colvarFk_Ano.MaxLength = 0
				colvarFk_Ano.AutoIncrement = False
				colvarFk_Ano.IsNullable = True
				colvarFk_Ano.IsPrimaryKey = False
				colvarFk_Ano.IsForeignKey = True
				colvarFk_Ano.IsReadOnly = False
				colvarFk_Ano.ForeignKeyTableName = "S_Ano"
				schema.Columns.Add(colvarFk_Ano)

				' Nullable foreign key into S_Bonificacao, at index 2.
				Dim colvarFk_Bonificacao As New TableSchema.TableColumn(schema)
				colvarFk_Bonificacao.ColumnName = "FK_Bonificacao"
				colvarFk_Bonificacao.DataType = DbType.Int32
				colvarFk_Bonificacao.MaxLength = 0
				colvarFk_Bonificacao.AutoIncrement = False
				colvarFk_Bonificacao.IsNullable = True
				colvarFk_Bonificacao.IsPrimaryKey = False
				colvarFk_Bonificacao.IsForeignKey = True
				colvarFk_Bonificacao.IsReadOnly = False
				colvarFk_Bonificacao.ForeignKeyTableName = "S_Bonificacao"
				schema.Columns.Add(colvarFk_Bonificacao)

				' Nullable foreign key into S_Escalao, at index 3.
				Dim colvarFk_Escalao As New TableSchema.TableColumn(schema)
				colvarFk_Escalao.ColumnName = "FK_Escalao"
				colvarFk_Escalao.DataType = DbType.Int32
				colvarFk_Escalao.MaxLength = 0
				colvarFk_Escalao.AutoIncrement = False
				colvarFk_Escalao.IsNullable = True
				colvarFk_Escalao.IsPrimaryKey = False
				colvarFk_Escalao.IsForeignKey = True
				colvarFk_Escalao.IsReadOnly = False
				colvarFk_Escalao.ForeignKeyTableName = "S_Escalao"
				schema.Columns.Add(colvarFk_Escalao)

				' Nullable Decimal at index 4; its property reads a null as 0.
				Dim colvarValor As New TableSchema.TableColumn(schema)
				colvarValor.ColumnName = "Valor"
				colvarValor.DataType = DbType.Decimal
				colvarValor.MaxLength = 0
				colvarValor.AutoIncrement = False
				colvarValor.IsNullable = True
				colvarValor.IsPrimaryKey = False
				colvarValor.IsForeignKey = False
				colvarValor.IsReadOnly = False
				schema.Columns.Add(colvarValor)

				' Set before registration so the initialisation check passes on later calls.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_BonificacoesEscaloes", schema)
			End If
		End Sub

		''' <summary>
		''' Creates a query over this table, building the schema first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_BonificacoesEscaloes")> _
		Public Property Pk_BonificacoesEscaloes() As Integer
			Get
				' The key column is not nullable, so it is read straight as Integer without a null
				' check.
				Return GetColumnValue(Of Integer)(Columns.Pk_BonificacoesEscaloes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_BonificacoesEscaloes, value)
			End Set
		End Property

		<XmlAttribute("Fk_Ano")> _
		Public Property Fk_Ano() As Integer
			Get
				' Returns 0 for a null. Check Fk_AnoHasValue before treating 0 as a real
				' reference.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes null. Setting True stores 0 only if the column is null, so
				' an existing value survives.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If Not value Then
					SetColumnValue(Columns.Fk_Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Bonificacao")> _
		Public Property Fk_Bonificacao() As Integer
			Get
				' As with Fk_Ano, a null comes back as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Bonificacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Bonificacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_BonificacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Bonificacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: with the column null, setting True gives 0 and the getter then reads 0
				' with HasValue True. Setting False again makes it null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Bonificacao)
				If Not value Then
					SetColumnValue(Columns.Fk_Bonificacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Bonificacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Escalao")> _
		Public Property Fk_Escalao() As Integer
			Get
				' A null reads as 0, the same as a stored 0. Fk_EscalaoHasValue separates the two
				' cases.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escalao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escalao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscalaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escalao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clears to null on False. On True it writes 0 only when the column holds no
				' value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escalao)
				If Not value Then
					SetColumnValue(Columns.Fk_Escalao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escalao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Valor")> _
		Public Property Valor() As Decimal
			Get
				' A null Decimal is returned as 0. ValorHasValue tells whether a value is actually
				' stored.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Valor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' With Valor null, setting True stores 0. With Valor at 12.50, setting True keeps
				' 12.50, and setting False clears it.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor)
				If Not value Then
					SetColumnValue(Columns.Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each of these accessors returns the column at the index it was added in GetTableSchema.
		''' Adding or moving a column there shifts every later index.
		''' </summary>
		Public Shared ReadOnly Property Pk_BonificacoesEscaloesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_BonificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is Valor, the last column added.
		''' </summary>
		Public Shared ReadOnly Property ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name constants shared by the accessors. x is the single instance field a VB
		''' structure needs; the other members are Shared.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_BonificacoesEscaloes As String = "PK_BonificacoesEscaloes"
			Public Shared Fk_Ano As String = "FK_Ano"
			Public Shared Fk_Bonificacao As String = "FK_Bonificacao"
			Public Shared Fk_Escalao As String = "FK_Escalao"
			Public Shared Valor As String = "Valor"
		End Structure
#End Region
	End Class
End Namespace
