Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the A_LinhasApoio table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LinhasApoio
		Inherits ActiveRecord(Of LinhasApoio)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The shared schema is built first, so the column setters that
		''' SetDefaults uses can find their columns. Defaults are then applied, and MarkNew flags
		''' the instance so that saving it inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Creates a new record without calling SetDefaults. When useDatabaseDefaults is True,
		''' ForceDefaults runs instead. When it is False, no defaults of either kind are applied
		''' before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the three constructors that apply defaults. It does not touch the schema, so
		''' SetSQLProps must run before it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the existing row whose PK_LinhasApoio equals keyID. Defaults are applied before
		''' LoadByKey fills the record. Unlike the creating constructors, this one does not call
		''' MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the record where columnName equals columnValue. Pass a value from the Columns
		''' structure, such as Columns.Estado, so the name matches a column defined in
		''' GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Runs at the start of every constructor and from Schema. It only delegates to
		''' GetTableSchema, which returns at once when the schema is already initialised.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' The first read builds and registers the schema if BaseSchema is still Nothing. This lets
		''' CreateQuery and the typed column properties work before any instance has been
		''' constructed.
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
		''' Builds the A_LinhasApoio description only while IsSchemaInitialized is False. It adds
		''' eight columns in a fixed order, stores the result in BaseSchema and registers it with
		''' the provider. The insertion order sets the indexes read by the Typed Columns properties,
		''' so adding, removing or reordering a column here means renumbering those properties as
		''' well.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name passed here and the one used in AddSchema below must stay the
				' same, or the table is registered on a different provider from the one it was
				' built against.
				Dim schema As New TableSchema.Table("A_LinhasApoio", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_LinhasApoio As New TableSchema.TableColumn(schema)
				colvarPk_LinhasApoio.ColumnName = "PK_LinhasApoio"
				colvarPk_LinhasApoio.DataType = DbType.Int32
				colvarPk_LinhasApoio.MaxLength = 0
				' The key is AutoIncrement and not nullable, so the database assigns it on insert.
				' It is the only column in this schema with IsPrimaryKey set.
				colvarPk_LinhasApoio.AutoIncrement = True
				colvarPk_LinhasApoio.IsNullable = False
				colvarPk_LinhasApoio.IsPrimaryKey = True
				colvarPk_LinhasApoio.IsForeignKey = False
				colvarPk_LinhasApoio.IsReadOnly = False
				schema.Columns.Add(colvarPk_LinhasApoio)

				Dim colvarEncerradoEm As New TableSchema.TableColumn(schema)
				colvarEncerradoEm.ColumnName = "EncerradoEm"
				colvarEncerradoEm.DataType = DbType.DateTime
				colvarEncerradoEm.MaxLength = 0
				colvarEncerradoEm.AutoIncrement = False
				colvarEncerradoEm.IsNullable = True
				colvarEncerradoEm.IsPrimaryKey = False
				colvarEncerradoEm.IsForeignKey = False
				colvarEncerradoEm.IsReadOnly = False
				schema.Columns.Add(colvarEncerradoEm)

				' FK_Dificuldade and FK_FichaApoio are nullable Int32 columns. Like every column
				' here, they have IsForeignKey set to False, so this schema records no relation
				' for them.
				Dim colvarFk_Dificuldade As New TableSchema.TableColumn(schema)
				colvarFk_Dificuldade.ColumnName = "FK_Dificuldade"
				colvarFk_Dificuldade.DataType = DbType.Int32
				colvarFk_Dificuldade.MaxLength = 0
				colvarFk_Dificuldade.AutoIncrement = False
				colvarFk_Dificuldade.IsNullable = True
				colvarFk_Dificuldade.IsPrimaryKey = False
				colvarFk_Dificuldade.IsForeignKey = False
				colvarFk_Dificuldade.IsReadOnly = False
				schema.Columns.Add(colvarFk_Dificuldade)

				Dim colvarFk_FichaApoio As New TableSchema.TableColumn(schema)
				colvarFk_FichaApoio.ColumnName = "FK_FichaApoio"
				colvarFk_FichaApoio.DataType = DbType.Int32
				colvarFk_FichaApoio.MaxLength = 0
				colvarFk_FichaApoio.AutoIncrement = False
				colvarFk_FichaApoio.IsNullable = True
				colvarFk_FichaApoio.IsPrimaryKey = False
				colvarFk_FichaApoio.IsForeignKey = False
				colvarFk_FichaApoio.IsReadOnly = False
				schema.Columns.Add(colvarFk_FichaApoio)

				Dim colvarObservacoes As New TableSchema.TableColumn(schema)
				colvarObservacoes.ColumnName = "Observacoes"
				colvarObservacoes.DataType = DbType.String
				colvarObservacoes.MaxLength = 0
				colvarObservacoes.AutoIncrement = False
				colvarObservacoes.IsNullable = True
				colvarObservacoes.IsPrimaryKey = False
				colvarObservacoes.IsForeignKey = False
				colvarObservacoes.IsReadOnly = False
				schema.Columns.Add(colvarObservacoes)

				Dim colvarPropostoEm As New TableSchema.TableColumn(schema)
				colvarPropostoEm.ColumnName = "PropostoEm"
				colvarPropostoEm.DataType = DbType.DateTime
				colvarPropostoEm.MaxLength = 0
				colvarPropostoEm.AutoIncrement = False
				colvarPropostoEm.IsNullable = True
				colvarPropostoEm.IsPrimaryKey = False
				colvarPropostoEm.IsForeignKey = False
				colvarPropostoEm.IsReadOnly = False
				schema.Columns.Add(colvarPropostoEm)

				Dim colvarEstado As New TableSchema.TableColumn(schema)
				colvarEstado.ColumnName = "Estado"
				colvarEstado.DataType = DbType.Int32
				colvarEstado.MaxLength = 0
				colvarEstado.AutoIncrement = False
				colvarEstado.IsNullable = True
				colvarEstado.IsPrimaryKey = False
				colvarEstado.IsForeignKey = False
				colvarEstado.IsReadOnly = False
				schema.Columns.Add(colvarEstado)

				Dim colvarEstrategia As New TableSchema.TableColumn(schema)
				colvarEstrategia.ColumnName = "Estrategia"
				colvarEstrategia.DataType = DbType.String
				colvarEstrategia.MaxLength = 0
				colvarEstrategia.AutoIncrement = False
				colvarEstrategia.IsNullable = True
				colvarEstrategia.IsPrimaryKey = False
				colvarEstrategia.IsForeignKey = False
				colvarEstrategia.IsReadOnly = False
				schema.Columns.Add(colvarEstrategia)

				' BaseSchema is assigned only after all eight columns have been added, so Schema
				' never returns a half-filled table from this method.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("A_LinhasApoio", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a query on A_LinhasApoio. Reading Schema builds the schema on demand, so this can
		''' be called before any record exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer with no null handling, because the key column is declared not
		''' nullable.
		''' </summary>
		<XmlAttribute("Pk_LinhasApoio")> _
		Public Property Pk_LinhasApoio() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LinhasApoio)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LinhasApoio, value)
			End Set
		End Property

		''' <summary>
		''' A null EncerradoEm reads back as 1 January 1900. Check EncerradoEmHasValue to tell a
		''' null from that real date. The setter always stores a date, so it cannot clear the
		''' column.
		''' </summary>
		<XmlAttribute("EncerradoEm")> _
		Public Property EncerradoEm() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.EncerradoEm)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.EncerradoEm, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. False stores null. True fills a null column with the 1900-01-01
		''' placeholder and leaves an existing date untouched. For example, on a null column,
		''' setting True makes EncerradoEm return 1900-01-01 and this property return True.
		''' </summary>
		<XmlIgnore()> _
		Public Property EncerradoEmHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.EncerradoEm) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.EncerradoEm)
				If Not value Then
					SetColumnValue(Columns.EncerradoEm, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EncerradoEm, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_Dificuldade reads as 0, so a stored 0 and a missing value look the same here.
		''' Fk_DificuldadeHasValue separates them.
		''' </summary>
		<XmlAttribute("Fk_Dificuldade")> _
		Public Property Fk_Dificuldade() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dificuldade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Dificuldade, value)
			End Set
		End Property

		''' <summary>
		''' False writes null. True only fills a null column with 0. For example, with 7 stored,
		''' setting True keeps 7, while setting False clears it and Fk_Dificuldade then reads 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DificuldadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dificuldade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dificuldade)
				If Not value Then
					SetColumnValue(Columns.Fk_Dificuldade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Dificuldade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 rule as Fk_Dificuldade; use Fk_FichaApoioHasValue to detect a missing
		''' value.
		''' </summary>
		<XmlAttribute("Fk_FichaApoio")> _
		Public Property Fk_FichaApoio() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FichaApoio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FichaApoio, value)
			End Set
		End Property

		''' <summary>
		''' False clears FK_FichaApoio to null. True stores 0 only when the column is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FichaApoioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FichaApoio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FichaApoio)
				If Not value Then
					SetColumnValue(Columns.Fk_FichaApoio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FichaApoio, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns get no placeholder substitution, unlike the nullable date and integer
		''' columns in this class.
		''' </summary>
		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property

		''' <summary>
		''' A null PropostoEm reads as 1900-01-01, just as EncerradoEm does.
		''' </summary>
		<XmlAttribute("PropostoEm")> _
		Public Property PropostoEm() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.PropostoEm)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.PropostoEm, value)
			End Set
		End Property

		''' <summary>
		''' False stores null. True on a null column writes 1900-01-01, and an existing date is
		''' kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property PropostoEmHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.PropostoEm) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.PropostoEm)
				If Not value Then
					SetColumnValue(Columns.PropostoEm, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PropostoEm, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null Estado reads as 0, which cannot be told apart from a stored 0 without
		''' EstadoHasValue.
		''' </summary>
		<XmlAttribute("Estado")> _
		Public Property Estado() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Estado)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Estado, value)
			End Set
		End Property

		''' <summary>
		''' False nulls the column. True fills a null column with 0 and otherwise changes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property EstadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Estado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Estado)
				If Not value Then
					SetColumnValue(Columns.Estado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Estado, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Estrategia")> _
		Public Property Estrategia() As String
			Get
				Return GetColumnValue(Of String)(Columns.Estrategia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Estrategia, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each property returns a column by position, and the index equals the order in which
		''' GetTableSchema added it: 0 for PK_LinhasApoio through 7 for Estrategia.
		''' </summary>
		Public Shared ReadOnly Property Pk_LinhasApoioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property EncerradoEmColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DificuldadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FichaApoioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property PropostoEmColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property EstadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property EstrategiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Every property getter and setter in this class looks up its column through these names,
		''' so each string must equal a ColumnName set in GetTableSchema. The instance field x is
		''' there because a Visual Basic Structure must declare at least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_LinhasApoio As String = "PK_LinhasApoio"
			Public Shared EncerradoEm As String = "EncerradoEm"
			Public Shared Fk_Dificuldade As String = "FK_Dificuldade"
			Public Shared Fk_FichaApoio As String = "FK_FichaApoio"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared PropostoEm As String = "PropostoEm"
			Public Shared Estado As String = "Estado"
			Public Shared Estrategia As String = "Estrategia"
		End Structure
#End Region
	End Class
End Namespace
