Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_Log table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Log
		Inherits ActiveRecord(Of Log)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank log entry: the schema is registered, defaults applied, then the entry is marked
		''' new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True applies database defaults through ForceDefaults; False leaves defaults unapplied
		''' before MarkNew.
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
		''' Reads the log row for keyID, replacing the defaults applied a line earlier.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Finds a log row by column name and value; use Columns names so the lookup matches the
		''' schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' First step of each constructor, making the schema available before any column access.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily creates the schema when BaseSchema is Nothing, then returns it.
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
		''' Builds S_Log once, with nine columns whose Add order sets the typed indexes: PK_Log 0,
		''' Alteracoes 1, AnoEconomcio 2, AnoLetivo 3, CreatedBy 4, CreatedOn 5, DescricaoLog 6,
		''' FK_TabelaRegisto 7, ValorInicial 8.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_Log", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Only the key is auto-increment and non-nullable; every other column in this
				' table accepts null.
				Dim colvarPk_Log As New TableSchema.TableColumn(schema)
				colvarPk_Log.ColumnName = "PK_Log"
				colvarPk_Log.DataType = DbType.Int32
				colvarPk_Log.MaxLength = 0
				colvarPk_Log.AutoIncrement = True
				colvarPk_Log.IsNullable = False
				colvarPk_Log.IsPrimaryKey = True
				colvarPk_Log.IsForeignKey = False
				colvarPk_Log.IsReadOnly = False
				schema.Columns.Add(colvarPk_Log)

				Dim colvarAlteracoes As New TableSchema.TableColumn(schema)
				colvarAlteracoes.ColumnName = "Alteracoes"
				colvarAlteracoes.DataType = DbType.String
				colvarAlteracoes.MaxLength = 0
				colvarAlteracoes.AutoIncrement = False
				colvarAlteracoes.IsNullable = True
				colvarAlteracoes.IsPrimaryKey = False
				colvarAlteracoes.IsForeignKey = False
				colvarAlteracoes.IsReadOnly = False
				schema.Columns.Add(colvarAlteracoes)

				' Nullable Int32, so its property pairs an integer getter with an
				' AnoEconomcioHasValue flag.
				Dim colvarAnoEconomcio As New TableSchema.TableColumn(schema)
				colvarAnoEconomcio.ColumnName = "AnoEconomcio"
				colvarAnoEconomcio.DataType = DbType.Int32
				colvarAnoEconomcio.MaxLength = 0
				colvarAnoEconomcio.AutoIncrement = False
				colvarAnoEconomcio.IsNullable = True
				colvarAnoEconomcio.IsPrimaryKey = False
				colvarAnoEconomcio.IsForeignKey = False
				colvarAnoEconomcio.IsReadOnly = False
				schema.Columns.Add(colvarAnoEconomcio)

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

				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 0
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

				' The only DateTime column; its property substitutes a fixed DateTime for null
				' instead of 0.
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

				Dim colvarDescricaoLog As New TableSchema.TableColumn(schema)
				colvarDescricaoLog.ColumnName = "DescricaoLog"
				colvarDescricaoLog.DataType = DbType.String
				colvarDescricaoLog.MaxLength = 0
				colvarDescricaoLog.AutoIncrement = False
				colvarDescricaoLog.IsNullable = True
				colvarDescricaoLog.IsPrimaryKey = False
				colvarDescricaoLog.IsForeignKey = False
				colvarDescricaoLog.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoLog)

				' The one column here flagged as a foreign key, referencing S_TabelaRegisto.
				Dim colvarFk_TabelaRegisto As New TableSchema.TableColumn(schema)
				colvarFk_TabelaRegisto.ColumnName = "FK_TabelaRegisto"
				colvarFk_TabelaRegisto.DataType = DbType.Int32
				colvarFk_TabelaRegisto.MaxLength = 0
				colvarFk_TabelaRegisto.AutoIncrement = False
				colvarFk_TabelaRegisto.IsNullable = True
				colvarFk_TabelaRegisto.IsPrimaryKey = False
				colvarFk_TabelaRegisto.IsForeignKey = True
				colvarFk_TabelaRegisto.IsReadOnly = False
				colvarFk_TabelaRegisto.ForeignKeyTableName = "S_TabelaRegisto"
				schema.Columns.Add(colvarFk_TabelaRegisto)

				' Decimal column; its getter reports null as 0.
				Dim colvarValorInicial As New TableSchema.TableColumn(schema)
				colvarValorInicial.ColumnName = "ValorInicial"
				colvarValorInicial.DataType = DbType.Decimal
				colvarValorInicial.MaxLength = 0
				colvarValorInicial.AutoIncrement = False
				colvarValorInicial.IsNullable = True
				colvarValorInicial.IsPrimaryKey = False
				colvarValorInicial.IsForeignKey = False
				colvarValorInicial.IsReadOnly = False
				schema.Columns.Add(colvarValorInicial)

				' Assigned and registered with the provider only inside the first-build guard.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_Log", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query built on the lazily created Schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Log")> _
		Public Property Pk_Log() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Log)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Log, value)
			End Set
		End Property

		<XmlAttribute("Alteracoes")> _
		Public Property Alteracoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.Alteracoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Alteracoes, value)
			End Set
		End Property

		''' <summary>
		''' Null is indistinguishable from 0 through this property; AnoEconomcioHasValue separates
		''' the two.
		''' </summary>
		<XmlAttribute("AnoEconomcio")> _
		Public Property AnoEconomcio() As Integer
			Get
				' A null column value yields 0 rather than an exception.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEconomcio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Always stores a non-null integer; clearing goes through AnoEconomcioHasValue.
				SetColumnValue(Columns.AnoEconomcio, value)
			End Set
		End Property

		''' <summary>
		''' Derived flag, kept out of XML, that reports whether AnoEconomcio is non-null.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoEconomcioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEconomcio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null; True writes 0 only if the column is null. Example: stored 3
				' with True stays 3; null with True becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEconomcio)
				If Not value Then
					SetColumnValue(Columns.AnoEconomcio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoEconomcio, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 behaviour as AnoEconomcio; check AnoLetivoHasValue for an empty column.
		''' </summary>
		<XmlAttribute("AnoLetivo")> _
		Public Property AnoLetivo() As Integer
			Get
				' Null in AnoLetivo is returned as 0.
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
				' Clears AnoLetivo on False, and on True seeds 0 only when it is null, leaving any
				' existing value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If Not value Then
					SetColumnValue(Columns.AnoLetivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLetivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		''' <summary>
		''' Callers cannot see a null CreatedOn directly; it reads as the fixed DateTime below
		''' unless CreatedOnHasValue is checked.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				' A null column becomes the fixed DateTime built from year 1900, month 1, day 1,
				' not DateTime.MinValue.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Writes the given DateTime as non-null; use CreatedOnHasValue to set null.
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a null column stores the same fixed DateTime the getter returns for
				' null, so reading CreatedOn gives the same result before and after, while the
				' flag changes from False to True.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DescricaoLog")> _
		Public Property DescricaoLog() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoLog)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoLog, value)
			End Set
		End Property

		''' <summary>
		''' Null FK_TabelaRegisto reads as 0; Fk_TabelaRegistoHasValue tells the cases apart.
		''' </summary>
		<XmlAttribute("Fk_TabelaRegisto")> _
		Public Property Fk_TabelaRegisto() As Integer
			Get
				' Maps a null foreign key to 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TabelaRegisto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TabelaRegisto, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TabelaRegistoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TabelaRegisto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False sets the link to null; True sets 0 only when it is currently null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TabelaRegisto)
				If Not value Then
					SetColumnValue(Columns.Fk_TabelaRegisto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TabelaRegisto, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Decimal view of ValorInicial with null reported as 0.
		''' </summary>
		<XmlAttribute("ValorInicial")> _
		Public Property ValorInicial() As Decimal
			Get
				' Null becomes a Decimal 0, which a stored 0 would also return.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				' Stores the Decimal as non-null; ValorInicialHasValue is the way to null it.
				SetColumnValue(Columns.ValorInicial, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears to null; True inserts 0 only if null. Example: stored 2.50 with
				' True stays 2.50.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorInicial)
				If Not value Then
					SetColumnValue(Columns.ValorInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorInicial, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 relies on PK_Log being the first column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_LogColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AlteracoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 is AnoEconomcio, the third Add call in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property AnoEconomcioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 is CreatedOn; moving any of the first five Add calls shifts it.
		''' </summary>
		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoLogColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 is FK_TabelaRegisto.
		''' </summary>
		Public Shared ReadOnly Property Fk_TabelaRegistoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property ValorInicialColumn() As TableSchema.TableColumn
			Get
				' Index 8, the last position, is ValorInicial.
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each shared string must equal the ColumnName set in GetTableSchema, including the
		''' spelling AnoEconomcio; x is the instance member a structure must have.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Log As String = "PK_Log"
			Public Shared Alteracoes As String = "Alteracoes"
			Public Shared AnoEconomcio As String = "AnoEconomcio"
			Public Shared AnoLetivo As String = "AnoLetivo"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared DescricaoLog As String = "DescricaoLog"
			Public Shared Fk_TabelaRegisto As String = "FK_TabelaRegisto"
			Public Shared ValorInicial As String = "ValorInicial"
		End Structure
#End Region
	End Class
End Namespace
