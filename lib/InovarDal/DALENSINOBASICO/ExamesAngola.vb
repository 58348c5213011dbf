Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ExamesAngolas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ExamesAngola
		Inherits ActiveRecord(Of ExamesAngola)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema is ensured before defaults so that column lookups resolve; MarkNew makes the
		''' first save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' No InitSetDefaults call here; the columns get database defaults only when the flag is
		''' True, and otherwise start unset.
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
		''' Loads a row by key; new or loaded state is left to LoadByKey, because MarkNew is not
		''' called.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a named column, normally one of the Columns strings such as Columns.Exame.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first so the per-type schema exists before any column
		''' access.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy: the schema is built on the first read and reused afterwards, so the typed columns
		''' and CreateQuery need no instance.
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
			' The guard prevents a second build and registration of the same table schema.
			If Not IsSchemaInitialized Then
				' The table name is M_ExamesAngolas, with a trailing s that the class name lacks.
				' The same provider name is used for AddSchema below.
				Dim schema As New TableSchema.Table("M_ExamesAngolas", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ExamesAngolas As New TableSchema.TableColumn(schema)
				colvarPk_ExamesAngolas.ColumnName = "PK_ExamesAngolas"
				colvarPk_ExamesAngolas.DataType = DbType.Int32
				colvarPk_ExamesAngolas.MaxLength = 0
				' Identity key: the database assigns it on insert, and it may not be NULL.
				colvarPk_ExamesAngolas.AutoIncrement = True
				colvarPk_ExamesAngolas.IsNullable = False
				colvarPk_ExamesAngolas.IsPrimaryKey = True
				colvarPk_ExamesAngolas.IsForeignKey = False
				colvarPk_ExamesAngolas.IsReadOnly = False
				' Add order gives the indexes: key 0, AnoLetivo 1, Exame 2, FK_Ano 3,
				' FK_MatrizCurricular 4. The typed column properties read by these positions.
				schema.Columns.Add(colvarPk_ExamesAngolas)

				Dim colvarAnoLetivo As New TableSchema.TableColumn(schema)
				colvarAnoLetivo.ColumnName = "AnoLetivo"
				colvarAnoLetivo.DataType = DbType.Int32
				colvarAnoLetivo.MaxLength = 0
				colvarAnoLetivo.AutoIncrement = False
				colvarAnoLetivo.IsNullable = True
				colvarAnoLetivo.IsPrimaryKey = False
				colvarAnoLetivo.IsForeignKey = False
				colvarAnoLetivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLetivo)

				Dim colvarExame As New TableSchema.TableColumn(schema)
				colvarExame.ColumnName = "Exame"
				' Exame is the only string column in this table, with no recorded length because
				' MaxLength is 0.
				colvarExame.DataType = DbType.String
				colvarExame.MaxLength = 0
				colvarExame.AutoIncrement = False
				colvarExame.IsNullable = True
				colvarExame.IsPrimaryKey = False
				colvarExame.IsForeignKey = False
				colvarExame.IsReadOnly = False
				schema.Columns.Add(colvarExame)

				Dim colvarFk_Ano As New TableSchema.TableColumn(schema)
				colvarFk_Ano.ColumnName = "FK_Ano"
				colvarFk_Ano.DataType = DbType.Int32
				colvarFk_Ano.MaxLength = 0
				colvarFk_Ano.AutoIncrement = False
				colvarFk_Ano.IsNullable = True
				colvarFk_Ano.IsPrimaryKey = False
				colvarFk_Ano.IsForeignKey = False
				colvarFk_Ano.IsReadOnly = False
				' FK_Ano and FK_MatrizCurricular are nullable Int32 columns with IsForeignKey
				' False, so no relation is described in this schema.
				schema.Columns.Add(colvarFk_Ano)

				Dim colvarFk_MatrizCurricular As New TableSchema.TableColumn(schema)
				colvarFk_MatrizCurricular.ColumnName = "FK_MatrizCurricular"
				colvarFk_MatrizCurricular.DataType = DbType.Int32
				colvarFk_MatrizCurricular.MaxLength = 0
				colvarFk_MatrizCurricular.AutoIncrement = False
				colvarFk_MatrizCurricular.IsNullable = True
				colvarFk_MatrizCurricular.IsPrimaryKey = False
				colvarFk_MatrizCurricular.IsForeignKey = False
				colvarFk_MatrizCurricular.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatrizCurricular)

				' BaseSchema is set only after all five columns are added; registration with the
				' provider follows.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ExamesAngolas", schema)
			End If
		End Sub

		''' <summary>
		''' The query is tied to this table; reading Schema builds the schema first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute uses the property spelling Pk_ExamesAngolas rather than the database
		''' spelling PK_ExamesAngolas.
		''' </summary>
		<XmlAttribute("Pk_ExamesAngolas")> _
		Public Property Pk_ExamesAngolas() As Integer
			Get
				' The key is read as a plain Integer, while the other integer columns go through
				' Nullable with a 0 fallback.
				Return GetColumnValue(Of Integer)(Columns.Pk_ExamesAngolas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ExamesAngolas, value)
			End Set
		End Property

		<XmlAttribute("AnoLetivo")> _
		Public Property AnoLetivo() As Integer
			Get
				' A NULL school year reads as 0; AnoLetivoHasValue distinguishes that case from a
				' stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLetivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoLetivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If Not value Then
					SetColumnValue(Columns.AnoLetivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLetivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Exame")> _
		Public Property Exame() As String
			Get
				' No fallback is applied to Exame, unlike the integer columns.
				Return GetColumnValue(Of String)(Columns.Exame)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Exame, value)
			End Set
		End Property

		<XmlAttribute("Fk_Ano")> _
		Public Property Fk_Ano() As Integer
			Get
				' A NULL year reference reads as 0.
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If Not value Then
					SetColumnValue(Columns.Fk_Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_MatrizCurricular")> _
		Public Property Fk_MatrizCurricular() As Integer
			Get
				' A NULL curriculum reference reads as 0, indistinguishable here from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatrizCurricular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatrizCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizCurricular, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first column added in GetTableSchema; these accessors follow that
		''' add order.
		''' </summary>
		Public Shared ReadOnly Property Pk_ExamesAngolasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ExameColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizCurricularColumn() As TableSchema.TableColumn
			Get
				' Index 4 is the last column, FK_MatrizCurricular; adding a column earlier in
				' GetTableSchema would shift this index.
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used as keys by the property accessors and LoadByParam.
		''' The names keep the PK_ and FK_ spelling while the properties use Pk_ and Fk_.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ExamesAngolas As String = "PK_ExamesAngolas"
			Public Shared AnoLetivo As String = "AnoLetivo"
			Public Shared Exame As String = "Exame"
			Public Shared Fk_Ano As String = "FK_Ano"
			Public Shared Fk_MatrizCurricular As String = "FK_MatrizCurricular"
		End Structure
#End Region
	End Class
End Namespace
