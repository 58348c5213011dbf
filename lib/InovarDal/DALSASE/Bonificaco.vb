Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_Bonificacoes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Bonificaco
		Inherits ActiveRecord(Of Bonificaco)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema, applies SetDefaults, then calls MarkNew so that the first save
		''' inserts a new S_Bonificacoes row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. ForceDefaults runs only when useDatabaseDefaults is True; otherwise
		''' the record starts with no column values set.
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
		''' Fetches the row whose PK_Bonificacoes equals keyID. There is no MarkNew call on this
		''' path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. Passing a name from Columns keeps it in step with the schema
		''' definition.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Each constructor calls this before anything else, because the property accessors depend
		''' on the schema that GetTableSchema registers.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Returns the shared table definition, building it on demand if no constructor has run
		''' yet.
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
			' Builds the definition only once; after that the registered instance is reused.
			If Not IsSchemaInitialized Then
				' Defines table S_Bonificacoes in schema dbo on the SubSonicProviderSase provider,
				' the same provider it is registered with below.
				Dim schema As New TableSchema.Table("S_Bonificacoes", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-incrementing, non-nullable identity key that the database assigns.
				Dim colvarPk_Bonificacoes As New TableSchema.TableColumn(schema)
				colvarPk_Bonificacoes.ColumnName = "PK_Bonificacoes"
				colvarPk_Bonificacoes.DataType = DbType.Int32
				colvarPk_Bonificacoes.MaxLength = 0
				colvarPk_Bonificacoes.AutoIncrement = True
				colvarPk_Bonificacoes.IsNullable = False
				colvarPk_Bonificacoes.IsPrimaryKey = True
				colvarPk_Bonificacoes.IsForeignKey = False
				colvarPk_Bonificacoes.IsReadOnly = False
				schema.Columns.Add(colvarPk_Bonificacoes)

				' Nullable plain Int32, marked neither as a key nor as a foreign key in this
				' schema.
				Dim colvarPk_Bonificacao As New TableSchema.TableColumn(schema)
				colvarPk_Bonificacao.ColumnName = "PK_Bonificacao"
				colvarPk_Bonificacao.DataType = DbType.Int32
				colvarPk_Bonificacao.MaxLength = 0
				colvarPk_Bonificacao.AutoIncrement = False
				colvarPk_Bonificacao.IsNullable = True
				colvarPk_Bonificacao.IsPrimaryKey = False
				colvarPk_Bonificacao.IsForeignKey = False
				colvarPk_Bonificacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_Bonificacao)

				' Nullable string column whose MaxLength is left at 0.
				Dim colvarTipoBonificacao As New TableSchema.TableColumn(schema)
				colvarTipoBonificacao.ColumnName = "TipoBonificacao"
				colvarTipoBonificacao.DataType = DbType.String
				colvarTipoBonificacao.MaxLength = 0
				colvarTipoBonificacao.AutoIncrement = False
				colvarTipoBonificacao.IsNullable = True
				colvarTipoBonificacao.IsPrimaryKey = False
				colvarTipoBonificacao.IsForeignKey = False
				colvarTipoBonificacao.IsReadOnly = False
				schema.Columns.Add(colvarTipoBonificacao)

				' Assigned before registration so that IsSchemaInitialized sees it on the next
				' call.
				BaseSchema = schema
				' Registers the definition with the SubSonicProviderSase provider under its table
				' name.
				DataService.Providers("SubSonicProviderSase").AddSchema("S_Bonificacoes", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over S_Bonificacoes and forces the schema to be built first if it is
		''' still missing.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Bonificacoes")> _
		Public Property Pk_Bonificacoes() As Integer
			Get
				' Non-nullable key, read directly as Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_Bonificacoes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Bonificacoes, value)
			End Set
		End Property

		<XmlAttribute("Pk_Bonificacao")> _
		Public Property Pk_Bonificacao() As Integer
			Get
				' A null maps to 0; Pk_BonificacaoHasValue tells the two apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Bonificacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Bonificacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Pk_BonificacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Bonificacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to null. Setting True writes 0 only when the
				' column is null, leaving an existing number alone.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Bonificacao)
				If Not value Then
					SetColumnValue(Columns.Pk_Bonificacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_Bonificacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TipoBonificacao")> _
		Public Property TipoBonificacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoBonificacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoBonificacao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positions 0 to 2 follow the add order in GetTableSchema, so they must stay in step with
		''' it.
		''' </summary>
		Public Shared ReadOnly Property Pk_BonificacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_BonificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property TipoBonificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used by the accessors. x is the instance member that a
		''' VB structure requires.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Bonificacoes As String = "PK_Bonificacoes"
			Public Shared Pk_Bonificacao As String = "PK_Bonificacao"
			Public Shared TipoBonificacao As String = "TipoBonificacao"
		End Structure
#End Region
	End Class
End Namespace
