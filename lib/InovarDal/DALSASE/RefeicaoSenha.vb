Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_RefeicaoSenha table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RefeicaoSenha
		Inherits ActiveRecord(Of RefeicaoSenha)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record: the shared schema is ensured first, SetDefaults then fills in
		''' column defaults, and MarkNew flags the instance as new rather than loaded.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. True runs ForceDefaults instead, and False applies no default step at
		''' all. Either way MarkNew still flags the record as new.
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
		''' Defaults are applied first, then LoadByKey reads the row whose primary key equals keyID.
		''' MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row matched on columnName = columnValue. Pass one of the Columns constants so
		''' the name matches a ColumnName defined in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before defaults or loading, so the table definition exists
		''' and is registered with the provider before any column is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor used by the typed column properties and CreateQuery. When BaseSchema is
		''' still Nothing it builds the schema on demand, so these shared members also work before
		''' any instance has been constructed.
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
		''' Builds the table definition once per type, guarded by IsSchemaInitialized. Columns are
		''' added in a fixed order, and the Typed Columns properties depend on that order because
		''' they index Schema.Columns by position.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named "SubSonicProviderSase". The same name
				' is used when the finished schema is registered at the end, and the two must
				' agree.
				Dim schema As New TableSchema.Table("S_RefeicaoSenha", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is auto-incremented and not nullable, so its property reads a plain
				' Integer with no null handling.
				Dim colvarPk_RefeicaoSenha As New TableSchema.TableColumn(schema)
				colvarPk_RefeicaoSenha.ColumnName = "PK_RefeicaoSenha"
				colvarPk_RefeicaoSenha.DataType = DbType.Int32
				colvarPk_RefeicaoSenha.MaxLength = 0
				colvarPk_RefeicaoSenha.AutoIncrement = True
				colvarPk_RefeicaoSenha.IsNullable = False
				colvarPk_RefeicaoSenha.IsPrimaryKey = True
				colvarPk_RefeicaoSenha.IsForeignKey = False
				colvarPk_RefeicaoSenha.IsReadOnly = False
				schema.Columns.Add(colvarPk_RefeicaoSenha)

				' Every column after the key is nullable. That is why the matching numeric
				' properties pair a value getter with a HasValue flag.
				Dim colvarFk_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelEnsino.ColumnName = "FK_NivelEnsino"
				colvarFk_NivelEnsino.DataType = DbType.Int32
				colvarFk_NivelEnsino.MaxLength = 0
				colvarFk_NivelEnsino.AutoIncrement = False
				colvarFk_NivelEnsino.IsNullable = True
				colvarFk_NivelEnsino.IsPrimaryKey = False
				colvarFk_NivelEnsino.IsForeignKey = True
				colvarFk_NivelEnsino.IsReadOnly = False
				' ForeignKeyTableName only records the referenced table in the schema. This class
				' loads no related record from it.
				colvarFk_NivelEnsino.ForeignKeyTableName = "S_NivelEnsino"
				schema.Columns.Add(colvarFk_NivelEnsino)

				Dim colvarFk_RefeicaoDia As New TableSchema.TableColumn(schema)
				colvarFk_RefeicaoDia.ColumnName = "FK_RefeicaoDia"
				colvarFk_RefeicaoDia.DataType = DbType.Int32
				colvarFk_RefeicaoDia.MaxLength = 0
				colvarFk_RefeicaoDia.AutoIncrement = False
				colvarFk_RefeicaoDia.IsNullable = True
				colvarFk_RefeicaoDia.IsPrimaryKey = False
				colvarFk_RefeicaoDia.IsForeignKey = True
				colvarFk_RefeicaoDia.IsReadOnly = False
				colvarFk_RefeicaoDia.ForeignKeyTableName = "S_RefeicaoDia"
				schema.Columns.Add(colvarFk_RefeicaoDia)

				Dim colvarNomeEscalao As New TableSchema.TableColumn(schema)
				colvarNomeEscalao.ColumnName = "NomeEscalao"
				colvarNomeEscalao.DataType = DbType.String
				colvarNomeEscalao.MaxLength = 0
				colvarNomeEscalao.AutoIncrement = False
				colvarNomeEscalao.IsNullable = True
				colvarNomeEscalao.IsPrimaryKey = False
				colvarNomeEscalao.IsForeignKey = False
				colvarNomeEscalao.IsReadOnly = False
				schema.Columns.Add(colvarNomeEscalao)

				Dim colvarRefeicoesMarcadas As New TableSchema.TableColumn(schema)
				colvarRefeicoesMarcadas.ColumnName = "RefeicoesMarcadas"
				colvarRefeicoesMarcadas.DataType = DbType.Int32
				colvarRefeicoesMarcadas.MaxLength = 0
				colvarRefeicoesMarcadas.AutoIncrement = False
				colvarRefeicoesMarcadas.IsNullable = True
				colvarRefeicoesMarcadas.IsPrimaryKey = False
				colvarRefeicoesMarcadas.IsForeignKey = False
				colvarRefeicoesMarcadas.IsReadOnly = False
				schema.Columns.Add(colvarRefeicoesMarcadas)

				Dim colvarRefeicoesServidas As New TableSchema.TableColumn(schema)
				colvarRefeicoesServidas.ColumnName = "RefeicoesServidas"
				colvarRefeicoesServidas.DataType = DbType.Int32
				colvarRefeicoesServidas.MaxLength = 0
				colvarRefeicoesServidas.AutoIncrement = False
				colvarRefeicoesServidas.IsNullable = True
				colvarRefeicoesServidas.IsPrimaryKey = False
				colvarRefeicoesServidas.IsForeignKey = False
				colvarRefeicoesServidas.IsReadOnly = False
				schema.Columns.Add(colvarRefeicoesServidas)

				Dim colvarTipoRegisto As New TableSchema.TableColumn(schema)
				colvarTipoRegisto.ColumnName = "TipoRegisto"
				colvarTipoRegisto.DataType = DbType.String
				colvarTipoRegisto.MaxLength = 0
				colvarTipoRegisto.AutoIncrement = False
				colvarTipoRegisto.IsNullable = True
				colvarTipoRegisto.IsPrimaryKey = False
				colvarTipoRegisto.IsForeignKey = False
				colvarTipoRegisto.IsReadOnly = False
				schema.Columns.Add(colvarTipoRegisto)

				' BaseSchema is assigned only after all seven columns are added, so the Schema
				' property hands out the complete column list.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_RefeicaoSenha", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query on each call. Reading Schema first builds the table definition if no
		''' instance has done so yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_RefeicaoSenha")> _
		Public Property Pk_RefeicaoSenha() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_RefeicaoSenha)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RefeicaoSenha, value)
			End Set
		End Property

		<XmlAttribute("Fk_NivelEnsino")> _
		Public Property Fk_NivelEnsino() As Integer
			Get
				' A null column reads back as 0, so the getter cannot tell a stored zero from a
				' missing value. Check Fk_NivelEnsinoHasValue for that.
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
		''' Marked XmlIgnore, so XML carries only Fk_NivelEnsino. A null column is written as 0, and
		''' deserializing that XML sets the column to 0 rather than null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_NivelEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				' False clears the column to null, while True fills in 0 only when the column is
				' null. Example: column holds 7, set True, it stays 7; column null, set True, it
				' becomes 0, so the getter returns 0 and HasValue returns True.
				If Not value Then
					SetColumnValue(Columns.Fk_NivelEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelEnsino, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_RefeicaoDia")> _
		Public Property Fk_RefeicaoDia() As Integer
			Get
				' Same null-to-0 rule as Fk_NivelEnsino. Fk_RefeicaoDiaHasValue is the only way to
				' detect null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RefeicaoDia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_RefeicaoDia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_RefeicaoDiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RefeicaoDia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RefeicaoDia)
				If Not value Then
					SetColumnValue(Columns.Fk_RefeicaoDia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_RefeicaoDia, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns get no HasValue companion. The getter returns whatever GetColumnValue
		''' yields, with no substituted default.
		''' </summary>
		<XmlAttribute("NomeEscalao")> _
		Public Property NomeEscalao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeEscalao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeEscalao, value)
			End Set
		End Property

		<XmlAttribute("RefeicoesMarcadas")> _
		Public Property RefeicoesMarcadas() As Integer
			Get
				' RefeicoesMarcadas and RefeicoesServidas are independent columns with no relation
				' enforced here. Each reads 0 when null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.RefeicoesMarcadas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.RefeicoesMarcadas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RefeicoesMarcadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.RefeicoesMarcadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.RefeicoesMarcadas)
				If Not value Then
					SetColumnValue(Columns.RefeicoesMarcadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RefeicoesMarcadas, 0)
				End If
			End Set
		End Property

		<XmlAttribute("RefeicoesServidas")> _
		Public Property RefeicoesServidas() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.RefeicoesServidas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.RefeicoesServidas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RefeicoesServidasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.RefeicoesServidas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.RefeicoesServidas)
				If Not value Then
					SetColumnValue(Columns.RefeicoesServidas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RefeicoesServidas, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TipoRegisto")> _
		Public Property TipoRegisto() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoRegisto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoRegisto, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the key because it was the first column added in GetTableSchema. Reordering
		''' those Add calls would make these accessors return the wrong columns.
		''' </summary>
		Public Shared ReadOnly Property Pk_RefeicaoSenhaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RefeicaoDiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NomeEscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property RefeicoesMarcadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property RefeicoesServidasColumn() As TableSchema.TableColumn
			Get
				' Example: RefeicoesServidas was the sixth column added, so it sits at index 5.
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property TipoRegistoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name constants used by every getter and setter. Each value equals a ColumnName
		''' set in GetTableSchema, including capitalization such as "PK_RefeicaoSenha", even where
		''' the property name differs.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member, and shared
			''' fields do not count. This field lets the structure compile.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_RefeicaoSenha As String = "PK_RefeicaoSenha"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
			Public Shared Fk_RefeicaoDia As String = "FK_RefeicaoDia"
			Public Shared NomeEscalao As String = "NomeEscalao"
			Public Shared RefeicoesMarcadas As String = "RefeicoesMarcadas"
			Public Shared RefeicoesServidas As String = "RefeicoesServidas"
			Public Shared TipoRegisto As String = "TipoRegisto"
		End Structure
#End Region
	End Class
End Namespace
