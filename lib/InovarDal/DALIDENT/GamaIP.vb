Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_GamaIP table.
	''' </summary>
	<Serializable()> _
	Public Partial Class GamaIP
		Inherits ActiveRecord(Of GamaIP)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds an unsaved record. The shared schema is ensured first so that SetDefaults and
		''' MarkNew have column definitions to work on. MarkNew makes a later Save insert a row
		''' rather than update one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. With True it
		''' applies the database defaults through ForceDefaults; with False the columns keep their
		''' starting values.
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
		''' Loads the row whose PK_GamaIP equals keyID. Defaults are set first, so any column the
		''' load fills overrides them.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column, matched by its database name. For example, pass
		''' Columns.Fk_Escola ("FK_Escola") together with a school key.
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
		''' When BaseSchema is still Nothing, the schema is built through SetSQLProps. This lets
		''' shared callers such as CreateQuery and the typed column properties work before any
		''' instance exists.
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
		''' The IsSchemaInitialized guard means the column list is built and registered with the
		''' SubSonicProviderIdentificacao provider only once per process. The order of the
		''' Columns.Add calls below fixes the indexes that the typed column properties read.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_GamaIP", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_GamaIP As New TableSchema.TableColumn(schema)
				colvarPk_GamaIP.ColumnName = "PK_GamaIP"
				colvarPk_GamaIP.DataType = DbType.Int32
				colvarPk_GamaIP.MaxLength = 0
				colvarPk_GamaIP.AutoIncrement = True
				colvarPk_GamaIP.IsNullable = False
				' PK_GamaIP is the only key column, and AutoIncrement means the database supplies
				' its value, so an insert needs none.
				colvarPk_GamaIP.IsPrimaryKey = True
				colvarPk_GamaIP.IsForeignKey = False
				colvarPk_GamaIP.IsReadOnly = False
				schema.Columns.Add(colvarPk_GamaIP)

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

				Dim colvarFim As New TableSchema.TableColumn(schema)
				colvarFim.ColumnName = "Fim"
				colvarFim.DataType = DbType.String
				colvarFim.MaxLength = 0
				colvarFim.AutoIncrement = False
				colvarFim.IsNullable = True
				colvarFim.IsPrimaryKey = False
				colvarFim.IsForeignKey = False
				colvarFim.IsReadOnly = False
				schema.Columns.Add(colvarFim)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				' FK_Escola is declared as a foreign key into D_Escola and, unlike the key, may be
				' null.
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarInicio As New TableSchema.TableColumn(schema)
				colvarInicio.ColumnName = "Inicio"
				colvarInicio.DataType = DbType.String
				colvarInicio.MaxLength = 0
				colvarInicio.AutoIncrement = False
				colvarInicio.IsNullable = True
				colvarInicio.IsPrimaryKey = False
				colvarInicio.IsForeignKey = False
				colvarInicio.IsReadOnly = False
				schema.Columns.Add(colvarInicio)

				Dim colvarIPFixo As New TableSchema.TableColumn(schema)
				colvarIPFixo.ColumnName = "IPFixo"
				colvarIPFixo.DataType = DbType.Boolean
				colvarIPFixo.MaxLength = 0
				colvarIPFixo.AutoIncrement = False
				colvarIPFixo.IsNullable = True
				colvarIPFixo.IsPrimaryKey = False
				colvarIPFixo.IsForeignKey = False
				colvarIPFixo.IsReadOnly = False
				schema.Columns.Add(colvarIPFixo)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_GamaIP", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table's schema, to which callers add filters by column
		''' name.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_GamaIP")> _
		Public Property Pk_GamaIP() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_GamaIP)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_GamaIP, value)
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

		<XmlAttribute("Fim")> _
		Public Property Fim() As String
			Get
				Return GetColumnValue(Of String)(Columns.Fim)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Fim, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A null FK_Escola reads as 0, so a result of 0 cannot tell "no school" from a
				' stored 0. Use Fk_EscolaHasValue to tell the two apart.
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

		<XmlAttribute("Inicio")> _
		Public Property Inicio() As String
			Get
				Return GetColumnValue(Of String)(Columns.Inicio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Inicio, value)
			End Set
		End Property

		<XmlAttribute("IPFixo")> _
		Public Property IPFixo() As Boolean
			Get
				' A null IPFixo reads as False. Use IPFixoHasValue to tell null apart from a
				' stored False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.IPFixo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.IPFixo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IPFixoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.IPFixo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.IPFixo)
				If Not value Then
					SetColumnValue(Columns.IPFixo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IPFixo, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property reads by position. Indexes 0 to 5 must follow the Add order
		''' in GetTableSchema: PK_GamaIP, Descricao, Fim, FK_Escola, Inicio, IPFixo.
		''' </summary>
		Public Shared ReadOnly Property Pk_GamaIPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property FimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property InicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property IPFixoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These shared strings are the database column names that the property getters and setters
		''' pass in. They must match the ColumnName values set in GetTableSchema. Two of them differ
		''' in case from their properties: PK_GamaIP and FK_Escola.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to declare at least one instance member, and this
			''' field provides it.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_GamaIP As String = "PK_GamaIP"
			Public Shared Descricao As String = "Descricao"
			Public Shared Fim As String = "Fim"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Inicio As String = "Inicio"
			Public Shared IPFixo As String = "IPFixo"
		End Structure
#End Region
	End Class
End Namespace
