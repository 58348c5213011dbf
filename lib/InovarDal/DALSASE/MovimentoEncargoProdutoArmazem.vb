Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_MovimentoEncargoProdutoArmazem table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MovimentoEncargoProdutoArmazem
		Inherits ActiveRecord(Of MovimentoEncargoProdutoArmazem)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is ensured before SetDefaults runs, and MarkNew
		''' then flags the instance as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Applies database defaults only when useDatabaseDefaults is True. With False, the record
		''' is marked new with no defaults applied at all.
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
		''' Loads the row whose PK_MovimentoEncargoProdutoArmazem equals keyID, after the schema and
		''' defaults are in place.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column. Pass a Columns string such as Columns.Fk_Armazem so the name
		''' matches the database spelling FK_Armazem.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' All constructors go through here first, so the shared schema exists before any column
		''' access.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand when BaseSchema is Nothing. Shared callers such as
		''' CreateQuery and the typed column properties can therefore run before any instance
		''' exists.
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
		''' Runs its body only while IsSchemaInitialized is False. It describes the four columns,
		''' stores the result in BaseSchema, and registers it with the SubSonicProviderSase provider
		''' under S_MovimentoEncargoProdutoArmazem. The Add order sets the indexes read by the typed
		''' column properties: 0 key, 1 CreatedOn, 2 FK_Armazem, 3 FK_RelacaoNecessidadeProduto.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_MovimentoEncargoProdutoArmazem", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_MovimentoEncargoProdutoArmazem As New TableSchema.TableColumn(schema)
				colvarPk_MovimentoEncargoProdutoArmazem.ColumnName = "PK_MovimentoEncargoProdutoArmazem"
				colvarPk_MovimentoEncargoProdutoArmazem.DataType = DbType.Int32
				colvarPk_MovimentoEncargoProdutoArmazem.MaxLength = 0
				' An auto-increment, non-nullable primary key, so its value comes from the
				' database on insert.
				colvarPk_MovimentoEncargoProdutoArmazem.AutoIncrement = True
				colvarPk_MovimentoEncargoProdutoArmazem.IsNullable = False
				colvarPk_MovimentoEncargoProdutoArmazem.IsPrimaryKey = True
				colvarPk_MovimentoEncargoProdutoArmazem.IsForeignKey = False
				colvarPk_MovimentoEncargoProdutoArmazem.IsReadOnly = False
				schema.Columns.Add(colvarPk_MovimentoEncargoProdutoArmazem)

				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				Dim colvarFk_Armazem As New TableSchema.TableColumn(schema)
				colvarFk_Armazem.ColumnName = "FK_Armazem"
				colvarFk_Armazem.DataType = DbType.Int32
				colvarFk_Armazem.MaxLength = 0
				colvarFk_Armazem.AutoIncrement = False
				colvarFk_Armazem.IsNullable = True
				colvarFk_Armazem.IsPrimaryKey = False
				colvarFk_Armazem.IsForeignKey = True
				colvarFk_Armazem.IsReadOnly = False
				colvarFk_Armazem.ForeignKeyTableName = "S_Armazem"
				schema.Columns.Add(colvarFk_Armazem)

				Dim colvarFk_RelacaoNecessidadeProduto As New TableSchema.TableColumn(schema)
				colvarFk_RelacaoNecessidadeProduto.ColumnName = "FK_RelacaoNecessidadeProduto"
				colvarFk_RelacaoNecessidadeProduto.DataType = DbType.Int32
				colvarFk_RelacaoNecessidadeProduto.MaxLength = 0
				colvarFk_RelacaoNecessidadeProduto.AutoIncrement = False
				colvarFk_RelacaoNecessidadeProduto.IsNullable = True
				colvarFk_RelacaoNecessidadeProduto.IsPrimaryKey = False
				colvarFk_RelacaoNecessidadeProduto.IsForeignKey = True
				colvarFk_RelacaoNecessidadeProduto.IsReadOnly = False
				colvarFk_RelacaoNecessidadeProduto.ForeignKeyTableName = "S_RelacaoNecessidadeProduto"
				schema.Columns.Add(colvarFk_RelacaoNecessidadeProduto)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_MovimentoEncargoProdutoArmazem", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over this table; reading Schema builds it first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MovimentoEncargoProdutoArmazem")> _
		Public Property Pk_MovimentoEncargoProdutoArmazem() As Integer
			Get
				' Reads the key as a plain Integer, consistent with its non-nullable definition.
				Return GetColumnValue(Of Integer)(Columns.Pk_MovimentoEncargoProdutoArmazem)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MovimentoEncargoProdutoArmazem, value)
			End Set
		End Property

		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				' A null CreatedOn is returned as 1 January 1900 instead of failing. A stored
				' value of that same date cannot be told apart from null here, so check
				' CreatedOnHasValue.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. Setting False writes null. Setting True on a null column writes 1
		''' January 1900. Setting True on a column that already holds, for example, a March
		''' timestamp leaves it unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Armazem")> _
		Public Property Fk_Armazem() As Integer
			Get
				' A null FK_Armazem reads as 0, so 0 here means either no link or a stored zero;
				' Fk_ArmazemHasValue tells which.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Armazem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Armazem, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears the link to null. Setting True fills only a null column, with 0,
		''' and keeps any existing warehouse key.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ArmazemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Armazem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Armazem)
				If Not value Then
					SetColumnValue(Columns.Fk_Armazem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Armazem, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_RelacaoNecessidadeProduto")> _
		Public Property Fk_RelacaoNecessidadeProduto() As Integer
			Get
				' Follows the same null-to-0 rule as Fk_Armazem.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelacaoNecessidadeProduto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_RelacaoNecessidadeProduto, value)
			End Set
		End Property

		''' <summary>
		''' Works as the null switch for FK_RelacaoNecessidadeProduto: False writes null, and True
		''' writes 0 only if the column was null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_RelacaoNecessidadeProdutoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelacaoNecessidadeProduto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelacaoNecessidadeProduto)
				If Not value Then
					SetColumnValue(Columns.Fk_RelacaoNecessidadeProduto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_RelacaoNecessidadeProduto, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes 0 to 3 rely on the order of Columns.Add in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_MovimentoEncargoProdutoArmazemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ArmazemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RelacaoNecessidadeProdutoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name strings shared by the property accessors and LoadByParam. Each must match a
		''' ColumnName in GetTableSchema exactly, including the upper-case PK_ and FK_ prefixes.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present because a Visual Basic structure needs at least one non-shared member, and
			''' all the name fields are shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_MovimentoEncargoProdutoArmazem As String = "PK_MovimentoEncargoProdutoArmazem"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared Fk_Armazem As String = "FK_Armazem"
			Public Shared Fk_RelacaoNecessidadeProduto As String = "FK_RelacaoNecessidadeProduto"
		End Structure
#End Region
	End Class
End Namespace
