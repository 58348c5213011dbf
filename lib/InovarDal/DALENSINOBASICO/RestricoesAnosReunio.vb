Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_RestricoesAnosReunioes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RestricoesAnosReunio
		Inherits ActiveRecord(Of RestricoesAnosReunio)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record meant for insertion. The schema is ensured first so column access
		''' works, defaults are applied, and MarkNew makes a later save insert the row instead of
		''' updating it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor skips SetDefaults. Passing True calls ForceDefaults in its place, and
		''' passing False leaves the columns unset before the record is marked new.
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
		''' Loads the row whose PK_RestricoesAnosReunioes equals keyID. SetSQLProps must come first
		''' because loading reads the table schema.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching a single column to a value. columnName is best taken from the Columns
		''' structure, for example Columns.Ativa, so it matches the schema.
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
		''' Builds the schema on first access, so shared callers such as CreateQuery and the typed
		''' column properties work before any instance exists.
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
		''' The IsSchemaInitialized guard keeps the table from being rebuilt or registered again
		''' once it exists. The order of the Columns.Add calls sets the indexes read by the typed
		''' column properties, so reordering them would break those properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_RestricoesAnosReunioes", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_RestricoesAnosReunioes As New TableSchema.TableColumn(schema)
				colvarPk_RestricoesAnosReunioes.ColumnName = "PK_RestricoesAnosReunioes"
				colvarPk_RestricoesAnosReunioes.DataType = DbType.Int32
				colvarPk_RestricoesAnosReunioes.MaxLength = 0
				colvarPk_RestricoesAnosReunioes.AutoIncrement = True
				colvarPk_RestricoesAnosReunioes.IsNullable = False
				colvarPk_RestricoesAnosReunioes.IsPrimaryKey = True
				colvarPk_RestricoesAnosReunioes.IsForeignKey = False
				colvarPk_RestricoesAnosReunioes.IsReadOnly = False
				schema.Columns.Add(colvarPk_RestricoesAnosReunioes)

				Dim colvarFk_AnoEscolar As New TableSchema.TableColumn(schema)
				colvarFk_AnoEscolar.ColumnName = "FK_AnoEscolar"
				colvarFk_AnoEscolar.DataType = DbType.Int32
				colvarFk_AnoEscolar.MaxLength = 0
				colvarFk_AnoEscolar.AutoIncrement = False
				colvarFk_AnoEscolar.IsNullable = True
				colvarFk_AnoEscolar.IsPrimaryKey = False
				colvarFk_AnoEscolar.IsForeignKey = False
				colvarFk_AnoEscolar.IsReadOnly = False
				schema.Columns.Add(colvarFk_AnoEscolar)

				Dim colvarAtiva As New TableSchema.TableColumn(schema)
				colvarAtiva.ColumnName = "Ativa"
				colvarAtiva.DataType = DbType.Boolean
				colvarAtiva.MaxLength = 0
				colvarAtiva.AutoIncrement = False
				colvarAtiva.IsNullable = True
				colvarAtiva.IsPrimaryKey = False
				colvarAtiva.IsForeignKey = False
				colvarAtiva.IsReadOnly = False
				schema.Columns.Add(colvarAtiva)

				' The table is stored as BaseSchema and registered with the same provider used to
				' build it, under the same table name. Both names must agree.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_RestricoesAnosReunioes", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_RestricoesAnosReunioes")> _
		Public Property Pk_RestricoesAnosReunioes() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_RestricoesAnosReunioes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RestricoesAnosReunioes, value)
			End Set
		End Property

		<XmlAttribute("Fk_AnoEscolar")> _
		Public Property Fk_AnoEscolar() As Integer
			Get
				' NULL reads as 0, so 0 cannot be told from a missing value here.
				' Fk_AnoEscolarHasValue makes that distinction.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AnoEscolar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AnoEscolarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True on a NULL column writes 0. True on a column that already
				' holds 7 leaves the 7 in place.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar)
				If Not value Then
					SetColumnValue(Columns.Fk_AnoEscolar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AnoEscolar, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Ativa")> _
		Public Property Ativa() As Boolean
			Get
				' NULL reads as False, so an unset flag and a stored False look alike. Use
				' AtivaHasValue to separate them.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativa)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Ativa, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AtivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as Fk_AnoEscolarHasValue: False clears to NULL, and True fills a NULL
				' with False while keeping any stored value.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativa)
				If Not value Then
					SetColumnValue(Columns.Ativa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ativa, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The index follows the order in GetTableSchema: 0 is the key, 1 is FK_AnoEscolar and 2 is
		''' Ativa.
		''' </summary>
		Public Shared ReadOnly Property Pk_RestricoesAnosReunioesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoEscolarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AtivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member, so this
			''' field lets it compile. The shared strings are the database column names used by the
			''' property accessors.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_RestricoesAnosReunioes As String = "PK_RestricoesAnosReunioes"
			Public Shared Fk_AnoEscolar As String = "FK_AnoEscolar"
			Public Shared Ativa As String = "Ativa"
		End Structure
#End Region
	End Class
End Namespace
