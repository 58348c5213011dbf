Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_Requisitante table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Requisitante
		Inherits ActiveRecord(Of Requisitante)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps rows of the S_Requisitante table, in schema dbo on the SubSonicProviderSase
		''' provider, onto a SubSonic ActiveRecord. The record has an auto-increment key, a nullable
		''' active flag, a nullable internal code, nullable foreign keys to S_Escola and
		''' S_Utilizador, and two string columns. Construction always begins with SetSQLProps, which
		''' builds and registers the seven-column schema only the first time. It then applies
		''' defaults and either marks the record new or loads it from the database. Value properties
		''' go through GetColumnValue and SetColumnValue keyed by the Columns constants, while the
		''' typed column accessors index the schema by position. Each nullable non-string column has
		''' a HasValue companion, because its value property turns database null into False or 0.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			' Flags the instance as new, so saving it inserts a row.
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, the record starts with no defaults, because
		''' SetDefaults is not called on this path. When it is True, ForceDefaults is applied.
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
		''' Loads the row whose primary key equals keyID, without marking the record new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row where the named column equals columnValue. Pass a database column name from
		''' Columns, such as Columns.CodigoInterno.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Safe to call repeatedly, because the schema is only built while IsSchemaInitialized is
		''' false.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand, so shared members such as CreateQuery work even when no
		''' instance has been constructed yet.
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
			' Skips the whole build once the schema exists, so the provider receives AddSchema for
			' this table only once.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_Requisitante", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Add calls fixes the indices that the typed column accessors
				' use: key 0, Activo 1, CodigoInterno 2, Fk_Escola 3, Fk_Utilizador 4, Nome 5 and
				' TipoRequisitante 6.
				Dim colvarPk_Requisitante As New TableSchema.TableColumn(schema)
				colvarPk_Requisitante.ColumnName = "PK_Requisitante"
				colvarPk_Requisitante.DataType = DbType.Int32
				colvarPk_Requisitante.MaxLength = 0
				colvarPk_Requisitante.AutoIncrement = True
				colvarPk_Requisitante.IsNullable = False
				colvarPk_Requisitante.IsPrimaryKey = True
				colvarPk_Requisitante.IsForeignKey = False
				colvarPk_Requisitante.IsReadOnly = False
				schema.Columns.Add(colvarPk_Requisitante)

				Dim colvarActivo As New TableSchema.TableColumn(schema)
				colvarActivo.ColumnName = "Activo"
				colvarActivo.DataType = DbType.Boolean
				colvarActivo.MaxLength = 0
				colvarActivo.AutoIncrement = False
				colvarActivo.IsNullable = True
				colvarActivo.IsPrimaryKey = False
				colvarActivo.IsForeignKey = False
				colvarActivo.IsReadOnly = False
				schema.Columns.Add(colvarActivo)

				Dim colvarCodigoInterno As New TableSchema.TableColumn(schema)
				colvarCodigoInterno.ColumnName = "CodigoInterno"
				colvarCodigoInterno.DataType = DbType.Int32
				colvarCodigoInterno.MaxLength = 0
				colvarCodigoInterno.AutoIncrement = False
				colvarCodigoInterno.IsNullable = True
				colvarCodigoInterno.IsPrimaryKey = False
				colvarCodigoInterno.IsForeignKey = False
				colvarCodigoInterno.IsReadOnly = False
				schema.Columns.Add(colvarCodigoInterno)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				' ForeignKeyTableName records the referenced table in the schema metadata. This
				' column points at S_Escola, and the next one points at S_Utilizador.
				colvarFk_Escola.ForeignKeyTableName = "S_Escola"
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarFk_Utilizador As New TableSchema.TableColumn(schema)
				colvarFk_Utilizador.ColumnName = "FK_Utilizador"
				colvarFk_Utilizador.DataType = DbType.Int32
				colvarFk_Utilizador.MaxLength = 0
				colvarFk_Utilizador.AutoIncrement = False
				colvarFk_Utilizador.IsNullable = True
				colvarFk_Utilizador.IsPrimaryKey = False
				colvarFk_Utilizador.IsForeignKey = True
				colvarFk_Utilizador.IsReadOnly = False
				colvarFk_Utilizador.ForeignKeyTableName = "S_Utilizador"
				schema.Columns.Add(colvarFk_Utilizador)

				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 0
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				Dim colvarTipoRequisitante As New TableSchema.TableColumn(schema)
				colvarTipoRequisitante.ColumnName = "TipoRequisitante"
				colvarTipoRequisitante.DataType = DbType.String
				colvarTipoRequisitante.MaxLength = 0
				colvarTipoRequisitante.AutoIncrement = False
				colvarTipoRequisitante.IsNullable = True
				colvarTipoRequisitante.IsPrimaryKey = False
				colvarTipoRequisitante.IsForeignKey = False
				colvarTipoRequisitante.IsReadOnly = False
				schema.Columns.Add(colvarTipoRequisitante)

				' Publishes the finished table as BaseSchema and registers it with the named
				' provider under the S_Requisitante name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_Requisitante", schema)
			End If
		End Sub

		''' <summary>
		''' Creates a query against this table. Reading Schema guarantees the schema exists before
		''' the query is built.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Requisitante")> _
		Public Property Pk_Requisitante() As Integer
			Get
				' Read as a plain Integer, because the key column is declared not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_Requisitante)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Requisitante, value)
			End Set
		End Property

		<XmlAttribute("Activo")> _
		Public Property Activo() As Boolean
			Get
				' A database null reads as False, which cannot be told apart from a stored False
				' here. ActivoHasValue makes that distinction.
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
		''' Excluded from XML, so a null Activo is serialized the same as False.
		''' </summary>
		<XmlIgnore()> _
		Public Property ActivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: with Activo null, setting True writes False, so Activo reads False and
				' ActivoHasValue reads True. With Activo already True, setting True changes
				' nothing, and setting False stores null.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If Not value Then
					SetColumnValue(Columns.Activo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activo, False)
				End If
			End Set
		End Property

		<XmlAttribute("CodigoInterno")> _
		Public Property CodigoInterno() As Integer
			Get
				' Null reads as 0, the same as a stored 0. Use CodigoInternoHasValue to
				' distinguish them.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoInterno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CodigoInterno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CodigoInternoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoInterno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True writes 0 only when the column is null. An existing code such as 42
				' stays as it is.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoInterno)
				If Not value Then
					SetColumnValue(Columns.CodigoInterno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CodigoInterno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A missing school reference reads as 0. Fk_EscolaHasValue reports whether a value
				' is actually stored.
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
				' Setting False clears the reference to database null. Setting True on a null
				' column stores 0, not a real school key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Utilizador")> _
		Public Property Fk_Utilizador() As Integer
			Get
				' A missing user reference reads as 0, the same as a stored 0.
				' Fk_UtilizadorHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Utilizador, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_UtilizadorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True fills in 0 only when the column is null. Setting False always
				' stores null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador)
				If Not value Then
					SetColumnValue(Columns.Fk_Utilizador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Utilizador, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				' String columns get no placeholder: a database null comes back as Nothing, and
				' there is no HasValue companion.
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property

		<XmlAttribute("TipoRequisitante")> _
		Public Property TipoRequisitante() As String
			Get
				' Like Nome, the value is returned as stored, with Nothing for database null.
				Return GetColumnValue(Of String)(Columns.TipoRequisitante)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoRequisitante, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the first column added in GetTableSchema. The accessor relies on that order,
		''' not on the column name.
		''' </summary>
		Public Shared ReadOnly Property Pk_RequisitanteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ActivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoInternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_UtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 is the last column added. Inserting a column earlier in GetTableSchema would
		''' shift this index.
		''' </summary>
		Public Shared ReadOnly Property TipoRequisitanteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names used as keys by every property. They must match the stored names
		''' exactly, including the upper-case PK_ and FK_ prefixes.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Requisitante As String = "PK_Requisitante"
			Public Shared Activo As String = "Activo"
			Public Shared CodigoInterno As String = "CodigoInterno"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_Utilizador As String = "FK_Utilizador"
			Public Shared Nome As String = "Nome"
			Public Shared TipoRequisitante As String = "TipoRequisitante"
		End Structure
#End Region
	End Class
End Namespace
