Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProdutoConfiguracao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProdutoConfiguracao
		Inherits ActiveRecord(Of ProdutoConfiguracao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank record for insertion. The schema is built before SetDefaults and MarkNew run, and
		''' MarkNew makes a later save insert a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. True applies database defaults via ForceDefaults, while
		''' False leaves every column unset until assigned. In both cases the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared default step for the parameterless and loading constructors; the
		''' useDatabaseDefaults constructor does not call it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads by primary key without calling MarkNew, so whether the instance counts as new or
		''' loaded is decided by LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column, for example Columns.Fk_Produto with a product key, instead
		''' of by the primary key.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor so the table definition exists before defaults or
		''' loading touch columns.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand when BaseSchema is still Nothing, so CreateQuery and the
		''' typed column accessors need no instance.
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
			' The guard makes the build run once; later calls neither rebuild the columns nor
			' register the table again.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("P_ProdutoConfiguracao", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The add order below fixes the positions used by the typed column properties: key
				' 0, Activo 1, FK_Produto 2, FK_Sector 3.
				Dim colvarPk_ProdutoConfiguracao As New TableSchema.TableColumn(schema)
				colvarPk_ProdutoConfiguracao.ColumnName = "PK_ProdutoConfiguracao"
				colvarPk_ProdutoConfiguracao.DataType = DbType.Int32
				colvarPk_ProdutoConfiguracao.MaxLength = 0
				' Identity key, generated by the database and never null.
				colvarPk_ProdutoConfiguracao.AutoIncrement = True
				colvarPk_ProdutoConfiguracao.IsNullable = False
				colvarPk_ProdutoConfiguracao.IsPrimaryKey = True
				colvarPk_ProdutoConfiguracao.IsForeignKey = False
				colvarPk_ProdutoConfiguracao.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProdutoConfiguracao)

				Dim colvarActivo As New TableSchema.TableColumn(schema)
				colvarActivo.ColumnName = "Activo"
				' Nullable boolean, so this column has three states: true, false and null.
				colvarActivo.DataType = DbType.Boolean
				colvarActivo.MaxLength = 0
				colvarActivo.AutoIncrement = False
				colvarActivo.IsNullable = True
				colvarActivo.IsPrimaryKey = False
				colvarActivo.IsForeignKey = False
				colvarActivo.IsReadOnly = False
				schema.Columns.Add(colvarActivo)

				Dim colvarFk_Produto As New TableSchema.TableColumn(schema)
				colvarFk_Produto.ColumnName = "FK_Produto"
				colvarFk_Produto.DataType = DbType.Int32
				colvarFk_Produto.MaxLength = 0
				colvarFk_Produto.AutoIncrement = False
				colvarFk_Produto.IsNullable = True
				colvarFk_Produto.IsPrimaryKey = False
				colvarFk_Produto.IsForeignKey = True
				colvarFk_Produto.IsReadOnly = False
				' Points at P_Produto, the table wrapped by the Produto class in this namespace.
				colvarFk_Produto.ForeignKeyTableName = "P_Produto"
				schema.Columns.Add(colvarFk_Produto)

				Dim colvarFk_Sector As New TableSchema.TableColumn(schema)
				colvarFk_Sector.ColumnName = "FK_Sector"
				colvarFk_Sector.DataType = DbType.Int32
				colvarFk_Sector.MaxLength = 0
				colvarFk_Sector.AutoIncrement = False
				colvarFk_Sector.IsNullable = True
				colvarFk_Sector.IsPrimaryKey = False
				colvarFk_Sector.IsForeignKey = True
				colvarFk_Sector.IsReadOnly = False
				' Nullable link to E_Sector. Like the other foreign keys here, nothing in this
				' class checks that the target row exists.
				colvarFk_Sector.ForeignKeyTableName = "E_Sector"
				schema.Columns.Add(colvarFk_Sector)

				' BaseSchema is set here, then the table is registered with the
				' SubSonicProviderSase provider under its own name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("P_ProdutoConfiguracao", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query on this table; reading Schema builds the schema if it is still
		''' missing.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ProdutoConfiguracao")> _
		Public Property Pk_ProdutoConfiguracao() As Integer
			Get
				' Primary key read directly as Integer, with no null branch, since the column is
				' non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_ProdutoConfiguracao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProdutoConfiguracao, value)
			End Set
		End Property

		<XmlAttribute("Activo")> _
		Public Property Activo() As Boolean
			Get
				' A database null reads as False, so False here may mean "not set". ActivoHasValue
				' separates the two cases.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Activo, value)
			End Set
		End Property

		''' <summary>
		''' Not serialised to XML; the Activo attribute carries False for a null flag.
		''' </summary>
		<XmlIgnore()> _
		Public Property ActivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				' False stores a database null. True on a null stores False and keeps any existing
				' value, e.g. True stays True.
				If Not value Then
					SetColumnValue(Columns.Activo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activo, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Produto")> _
		Public Property Fk_Produto() As Integer
			Get
				' Null reads as 0, which matches no real key here only if the referenced table
				' never uses 0; use Fk_ProdutoHasValue to test for null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Produto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Produto, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProdutoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Produto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Produto)
				' False clears the key to a database null. True turns a null into 0 and leaves a
				' set key unchanged.
				If Not value Then
					SetColumnValue(Columns.Fk_Produto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Produto, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Sector")> _
		Public Property Fk_Sector() As Integer
			Get
				' A null sector key reads as 0, the same as a stored 0.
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
				' Same pattern as the other flags: False writes null, and True writes 0 only when
				' the column is currently null.
				If Not value Then
					SetColumnValue(Columns.Fk_Sector, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Sector, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ProdutoConfiguracaoColumn() As TableSchema.TableColumn
			Get
				' Position 0 holds PK_ProdutoConfiguracao because GetTableSchema adds that column
				' first.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ActivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProdutoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Position 3 is FK_Sector, the last column GetTableSchema adds.
		''' </summary>
		Public Shared ReadOnly Property Fk_SectorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Maps property names to database column names for GetColumnValue and SetColumnValue. The
		''' case differs in places, e.g. Fk_Produto maps to "FK_Produto".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' The one instance field a VB Structure requires; it is otherwise unused.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ProdutoConfiguracao As String = "PK_ProdutoConfiguracao"
			Public Shared Activo As String = "Activo"
			Public Shared Fk_Produto As String = "FK_Produto"
			Public Shared Fk_Sector As String = "FK_Sector"
		End Structure
#End Region
	End Class
End Namespace
