Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the Descontos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Desconto
		Inherits ActiveRecord(Of Desconto)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared table schema if it is not built yet, applies the per-column defaults,
		''' then marks the instance new so a later save inserts a row rather than updating one. The
		''' schema call comes first because the defaults are applied column by column from it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Same as the parameterless constructor except that defaults are applied only when
		''' useDatabaseDefaults is True, and through ForceDefaults instead of SetDefaults. With
		''' False no defaults are applied at all.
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
		''' Loads an existing row by its primary key, PK_Desconto. This constructor does not call
		''' MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. columnName should be a database column name such as those in the
		''' Columns structure, e.g. New Desconto(Desconto.Columns.Ordem, 3).
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, and called from every constructor and from Schema. Repeated calls do not rebuild
		''' anything, because GetTableSchema builds the schema only while IsSchemaInitialized is
		''' False.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access, so CreateQuery and the typed column accessors work
		''' before any instance has been constructed.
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
		''' Builds the Descontos table definition once and publishes it both as BaseSchema and in
		''' the SubSonicProviderPessoal provider. The order of the Columns.Add calls fixes each
		''' column's index, and the typed column accessors below read columns by position. Inserting
		''' or reordering a column here shifts those indexes.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("Descontos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is auto-increment and not nullable, so the database assigns its value on
				' insert.
				Dim colvarPk_Desconto As New TableSchema.TableColumn(schema)
				colvarPk_Desconto.ColumnName = "PK_Desconto"
				colvarPk_Desconto.DataType = DbType.Int32
				colvarPk_Desconto.MaxLength = 0
				colvarPk_Desconto.AutoIncrement = True
				colvarPk_Desconto.IsNullable = False
				colvarPk_Desconto.IsPrimaryKey = True
				colvarPk_Desconto.IsForeignKey = False
				colvarPk_Desconto.IsReadOnly = False
				schema.Columns.Add(colvarPk_Desconto)

				Dim colvarTipoDesconto As New TableSchema.TableColumn(schema)
				colvarTipoDesconto.ColumnName = "TipoDesconto"
				colvarTipoDesconto.DataType = DbType.Int32
				colvarTipoDesconto.MaxLength = 0
				colvarTipoDesconto.AutoIncrement = False
				colvarTipoDesconto.IsNullable = True
				colvarTipoDesconto.IsPrimaryKey = False
				colvarTipoDesconto.IsForeignKey = False
				colvarTipoDesconto.IsReadOnly = False
				schema.Columns.Add(colvarTipoDesconto)

				Dim colvarDescontoX As New TableSchema.TableColumn(schema)
				colvarDescontoX.ColumnName = "DescontoX"
				colvarDescontoX.DataType = DbType.String
				colvarDescontoX.MaxLength = 0
				colvarDescontoX.AutoIncrement = False
				colvarDescontoX.IsNullable = True
				colvarDescontoX.IsPrimaryKey = False
				colvarDescontoX.IsForeignKey = False
				colvarDescontoX.IsReadOnly = False
				schema.Columns.Add(colvarDescontoX)

				Dim colvarOrdem As New TableSchema.TableColumn(schema)
				colvarOrdem.ColumnName = "Ordem"
				colvarOrdem.DataType = DbType.Int32
				colvarOrdem.MaxLength = 0
				colvarOrdem.AutoIncrement = False
				colvarOrdem.IsNullable = True
				colvarOrdem.IsPrimaryKey = False
				colvarOrdem.IsForeignKey = False
				colvarOrdem.IsReadOnly = False
				schema.Columns.Add(colvarOrdem)

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				Dim colvarEmail As New TableSchema.TableColumn(schema)
				colvarEmail.ColumnName = "Email"
				colvarEmail.DataType = DbType.String
				colvarEmail.MaxLength = 0
				colvarEmail.AutoIncrement = False
				colvarEmail.IsNullable = True
				colvarEmail.IsPrimaryKey = False
				colvarEmail.IsForeignKey = False
				colvarEmail.IsReadOnly = False
				schema.Columns.Add(colvarEmail)

				Dim colvarDescontaValorPercent As New TableSchema.TableColumn(schema)
				colvarDescontaValorPercent.ColumnName = "DescontaValorPercent"
				colvarDescontaValorPercent.DataType = DbType.Boolean
				colvarDescontaValorPercent.MaxLength = 0
				colvarDescontaValorPercent.AutoIncrement = False
				colvarDescontaValorPercent.IsNullable = True
				colvarDescontaValorPercent.IsPrimaryKey = False
				colvarDescontaValorPercent.IsForeignKey = False
				colvarDescontaValorPercent.IsReadOnly = False
				schema.Columns.Add(colvarDescontaValorPercent)

				' Once BaseSchema is assigned, the Schema property stops calling SetSQLProps. The
				' same object is then registered with the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("Descontos", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over this table from the shared schema, building the schema first if
		''' needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Reads the key as a plain Integer, unlike the nullable integer columns. The XML attribute
		''' name uses this property's casing, not the column's "PK_" spelling.
		''' </summary>
		<XmlAttribute("Pk_Desconto")> _
		Public Property Pk_Desconto() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Desconto)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Desconto, value)
			End Set
		End Property

		<XmlAttribute("TipoDesconto")> _
		Public Property TipoDesconto() As Integer
			Get
				' A NULL column is reported as 0, so 0 and NULL look the same here. Use
				' TipoDescontoHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoDesconto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TipoDesconto, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so only the value property is serialized. Setting False writes NULL.
		''' Setting True writes 0 only when the column is currently NULL and otherwise keeps the
		''' stored value, e.g. a TipoDesconto of 7 stays 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoDescontoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TipoDesconto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoDesconto)
				If Not value Then
					SetColumnValue(Columns.TipoDesconto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoDesconto, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns are passed straight through, so a NULL column reads back as Nothing
		''' instead of a default.
		''' </summary>
		<XmlAttribute("DescontoX")> _
		Public Property DescontoX() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescontoX)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescontoX, value)
			End Set
		End Property

		<XmlAttribute("Ordem")> _
		Public Property Ordem() As Integer
			Get
				' Same NULL-to-0 rule as TipoDesconto: a row with Ordem NULL reads as 0 while
				' OrdemHasValue is False.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ordem, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property OrdemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True only fills a NULL with 0, so an Ordem of 5
				' is left as 5.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If Not value Then
					SetColumnValue(Columns.Ordem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ordem, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("Email")> _
		Public Property Email() As String
			Get
				Return GetColumnValue(Of String)(Columns.Email)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Email, value)
			End Set
		End Property

		<XmlAttribute("DescontaValorPercent")> _
		Public Property DescontaValorPercent() As Boolean
			Get
				' A NULL flag reads as False, the same as a stored False.
				' DescontaValorPercentHasValue distinguishes the two.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.DescontaValorPercent)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.DescontaValorPercent, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DescontaValorPercentHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.DescontaValorPercent) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Switching this on for a NULL column sets the flag to False, never True.
				' Switching it off writes NULL.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.DescontaValorPercent)
				If Not value Then
					SetColumnValue(Columns.DescontaValorPercent, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontaValorPercent, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first Columns.Add in GetTableSchema. Each accessor below depends on
		''' that order, from TipoDesconto at 1 through DescontaValorPercent at 6.
		''' </summary>
		Public Shared ReadOnly Property Pk_DescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property TipoDescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescontoXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property DescontaValorPercentColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used by the property getters and setters and by the
		''' column-name constructor. The strings must match the ColumnName values set in
		''' GetTableSchema, e.g. "PK_Desconto" with an uppercase PK.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member. This field meets
			''' that rule and is not read here.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Desconto As String = "PK_Desconto"
			Public Shared TipoDesconto As String = "TipoDesconto"
			Public Shared DescontoX As String = "DescontoX"
			Public Shared Ordem As String = "Ordem"
			Public Shared Descricao As String = "Descricao"
			Public Shared Email As String = "Email"
			Public Shared DescontaValorPercent As String = "DescontaValorPercent"
		End Structure
#End Region
	End Class
End Namespace
