Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_AvaliacaoMeta table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AvaliacaoMeta
		Inherits ActiveRecord(Of AvaliacaoMeta)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new unsaved row. The schema is built before SetDefaults runs, and MarkNew
		''' makes a later save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False leaves the columns without defaults. True uses ForceDefaults in place of
		''' SetDefaults. Both paths then mark the row new.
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
		''' Loads the row whose PK_AvaliacaoMetas equals keyID; no MarkNew call is made on this
		''' path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by the named column, which should be a database name from Columns such as
		''' "FK_NivelEnsino".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' The shared entry point that the constructors and the Schema property use to make sure
		''' the column list exists.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access while BaseSchema is Nothing, so CreateQuery and the
		''' typed accessors work without an instance.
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
		''' Describes seven columns and registers them with the SubSonicProviderEnsinoBasico
		''' provider, only when IsSchemaInitialized is false. The key column is PK_AvaliacaoMetas,
		''' with a trailing s that the table name D_AvaliacaoMeta lacks. The add order sets the
		''' accessor indexes 0 to 6.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_AvaliacaoMeta", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The only non-nullable column; it is auto-incremented, so its value comes from
				' the database on insert.
				Dim colvarPk_AvaliacaoMetas As New TableSchema.TableColumn(schema)
				colvarPk_AvaliacaoMetas.ColumnName = "PK_AvaliacaoMetas"
				colvarPk_AvaliacaoMetas.DataType = DbType.Int32
				colvarPk_AvaliacaoMetas.MaxLength = 0
				colvarPk_AvaliacaoMetas.AutoIncrement = True
				colvarPk_AvaliacaoMetas.IsNullable = False
				colvarPk_AvaliacaoMetas.IsPrimaryKey = True
				colvarPk_AvaliacaoMetas.IsForeignKey = False
				colvarPk_AvaliacaoMetas.IsReadOnly = False
				schema.Columns.Add(colvarPk_AvaliacaoMetas)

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

				Dim colvarFk_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelEnsino.ColumnName = "FK_NivelEnsino"
				colvarFk_NivelEnsino.DataType = DbType.Int32
				colvarFk_NivelEnsino.MaxLength = 0
				colvarFk_NivelEnsino.AutoIncrement = False
				colvarFk_NivelEnsino.IsNullable = True
				colvarFk_NivelEnsino.IsPrimaryKey = False
				colvarFk_NivelEnsino.IsForeignKey = False
				colvarFk_NivelEnsino.IsReadOnly = False
				schema.Columns.Add(colvarFk_NivelEnsino)

				' Descricao and Sigla are strings with MaxLength 0, as every column here has.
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

				Dim colvarSigla As New TableSchema.TableColumn(schema)
				colvarSigla.ColumnName = "Sigla"
				colvarSigla.DataType = DbType.String
				colvarSigla.MaxLength = 0
				colvarSigla.AutoIncrement = False
				colvarSigla.IsNullable = True
				colvarSigla.IsPrimaryKey = False
				colvarSigla.IsForeignKey = False
				colvarSigla.IsReadOnly = False
				schema.Columns.Add(colvarSigla)

				Dim colvarPositiva As New TableSchema.TableColumn(schema)
				colvarPositiva.ColumnName = "Positiva"
				colvarPositiva.DataType = DbType.Boolean
				colvarPositiva.MaxLength = 0
				colvarPositiva.AutoIncrement = False
				colvarPositiva.IsNullable = True
				colvarPositiva.IsPrimaryKey = False
				colvarPositiva.IsForeignKey = False
				colvarPositiva.IsReadOnly = False
				schema.Columns.Add(colvarPositiva)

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

				' One schema object is stored in BaseSchema and registered with the provider, so
				' both share the same column list.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_AvaliacaoMeta", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a query over D_AvaliacaoMeta through Schema, creating the schema first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer because the key column cannot be NULL.
		''' </summary>
		<XmlAttribute("Pk_AvaliacaoMetas")> _
		Public Property Pk_AvaliacaoMetas() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_AvaliacaoMetas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AvaliacaoMetas, value)
			End Set
		End Property

		''' <summary>
		''' A NULL AnoLetivo reads as 0, the same as a stored 0; AnoLetivoHasValue tells the two
		''' apart.
		''' </summary>
		<XmlAttribute("AnoLetivo")> _
		Public Property AnoLetivo() As Integer
			Get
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

		''' <summary>
		''' Setting False writes NULL. Setting True writes 0 only when the column is NULL, so a
		''' stored value such as 2015 stays. XmlIgnore keeps the flag out of XML, where a NULL shows
		''' as 0.
		''' </summary>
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

		''' <summary>
		''' Maps NULL to 0, like AnoLetivo.
		''' </summary>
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
		''' Example: FK_NivelEnsino NULL, set True: stores 0 and the getter returns True. Set False
		''' on any value: back to NULL.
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

		''' <summary>
		''' Neither string column has a sentinel or HasValue companion; whatever GetColumnValue
		''' returns is passed on.
		''' </summary>
		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("Sigla")> _
		Public Property Sigla() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sigla)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sigla, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, so False alone does not show whether Positiva was stored; check
		''' PositivaHasValue.
		''' </summary>
		<XmlAttribute("Positiva")> _
		Public Property Positiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Positiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Positiva, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL. True stores False only if the column is NULL, leaving a stored True
		''' in place.
		''' </summary>
		<XmlIgnore()> _
		Public Property PositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Positiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Positiva)
				If Not value Then
					SetColumnValue(Columns.Positiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Positiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, which collides with a stored 0; OrdemHasValue separates them.
		''' </summary>
		<XmlAttribute("Ordem")> _
		Public Property Ordem() As Integer
			Get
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

		''' <summary>
		''' Follows the same clear/fill rule: False clears the column to NULL, and True writes 0
		''' only when it is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property OrdemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If Not value Then
					SetColumnValue(Columns.Ordem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ordem, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each index matches the add position in GetTableSchema, and each access goes through
		''' Schema, which may build it.
		''' </summary>
		Public Shared ReadOnly Property Pk_AvaliacaoMetasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property SiglaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5: Positiva is the sixth column added, after the key, AnoLetivo, FK_NivelEnsino,
		''' Descricao and Sigla.
		''' </summary>
		Public Shared ReadOnly Property PositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6, the last of the seven columns.
		''' </summary>
		Public Shared ReadOnly Property OrdemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names, for example Pk_AvaliacaoMetas holds
		''' "PK_AvaliacaoMetas". The x field meets the Visual Basic requirement that a structure
		''' declare an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_AvaliacaoMetas As String = "PK_AvaliacaoMetas"
			Public Shared AnoLetivo As String = "AnoLetivo"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
			Public Shared Descricao As String = "Descricao"
			Public Shared Sigla As String = "Sigla"
			Public Shared Positiva As String = "Positiva"
			Public Shared Ordem As String = "Ordem"
		End Structure
#End Region
	End Class
End Namespace
