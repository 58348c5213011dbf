Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_EscolaCaracterizacaoMISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EscolaCaracterizacaoMISI
		Inherits ActiveRecord(Of EscolaCaracterizacaoMISI)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record meant for insertion. The shared schema is built first so that
		''' column lookups work. Base-class defaults are applied next. MarkNew then flags the object
		''' as new, so a later save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Blank-record constructor that skips SetDefaults. When useDatabaseDefaults is True it
		''' calls ForceDefaults instead; when it is False, neither defaults step runs. MarkNew still
		''' runs in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared step used by the default, key and column/value constructors, always after
		''' SetSQLProps so the schema exists when defaults are applied.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key into this record. Schema setup and defaults run
		''' first, so the loaded values land in columns that are already defined.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row where the column named columnName equals columnValue. Pass one of the
		''' Columns strings so the name matches a ColumnName in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Runs at the start of every constructor and from Schema, so the table definition exists
		''' before any column value is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access. This lets shared members such as CreateQuery
		''' and the typed column properties work before any instance has been constructed.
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
		''' Builds the table definition once per class, behind the IsSchemaInitialized check, so
		''' repeated calls from constructors do no extra work. Columns are added in a fixed order
		''' and the typed column properties read them back by position. Inserting, removing or
		''' reordering an Add here shifts every index those properties use.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name and the provider name used here must match the ones passed to
				' AddSchema at the end of this method.
				Dim schema As New TableSchema.Table("D_EscolaCaracterizacaoMISI", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity primary key: auto-increment and not nullable, so the value comes from
				' the database on insert rather than from the caller.
				Dim colvarPk_EscolaCaracterizacaoMISI As New TableSchema.TableColumn(schema)
				colvarPk_EscolaCaracterizacaoMISI.ColumnName = "PK_EscolaCaracterizacaoMISI"
				colvarPk_EscolaCaracterizacaoMISI.DataType = DbType.Int32
				colvarPk_EscolaCaracterizacaoMISI.MaxLength = 0
				colvarPk_EscolaCaracterizacaoMISI.AutoIncrement = True
				colvarPk_EscolaCaracterizacaoMISI.IsNullable = False
				colvarPk_EscolaCaracterizacaoMISI.IsPrimaryKey = True
				colvarPk_EscolaCaracterizacaoMISI.IsForeignKey = False
				colvarPk_EscolaCaracterizacaoMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_EscolaCaracterizacaoMISI)

				' Nullable link to D_Escola. The Fk_Escola property reads a null here as 0, and
				' Fk_EscolaHasValue tells the two cases apart.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				' String columns are declared with a MaxLength of 50 or 255; values longer than
				' that exceed the declared width.
				Dim colvarAlvara As New TableSchema.TableColumn(schema)
				colvarAlvara.ColumnName = "Alvara"
				colvarAlvara.DataType = DbType.String
				colvarAlvara.MaxLength = 50
				colvarAlvara.AutoIncrement = False
				colvarAlvara.IsNullable = True
				colvarAlvara.IsPrimaryKey = False
				colvarAlvara.IsForeignKey = False
				colvarAlvara.IsReadOnly = False
				schema.Columns.Add(colvarAlvara)

				Dim colvarAutorDefinitiva As New TableSchema.TableColumn(schema)
				colvarAutorDefinitiva.ColumnName = "AutorDefinitiva"
				colvarAutorDefinitiva.DataType = DbType.String
				colvarAutorDefinitiva.MaxLength = 50
				colvarAutorDefinitiva.AutoIncrement = False
				colvarAutorDefinitiva.IsNullable = True
				colvarAutorDefinitiva.IsPrimaryKey = False
				colvarAutorDefinitiva.IsForeignKey = False
				colvarAutorDefinitiva.IsReadOnly = False
				schema.Columns.Add(colvarAutorDefinitiva)

				' This and the next two DateTime columns are all nullable. Their properties
				' substitute a fixed placeholder date for null.
				Dim colvarDataAutProvisoria As New TableSchema.TableColumn(schema)
				colvarDataAutProvisoria.ColumnName = "DataAutProvisoria"
				colvarDataAutProvisoria.DataType = DbType.DateTime
				colvarDataAutProvisoria.MaxLength = 0
				colvarDataAutProvisoria.AutoIncrement = False
				colvarDataAutProvisoria.IsNullable = True
				colvarDataAutProvisoria.IsPrimaryKey = False
				colvarDataAutProvisoria.IsForeignKey = False
				colvarDataAutProvisoria.IsReadOnly = False
				schema.Columns.Add(colvarDataAutProvisoria)

				Dim colvarDataEmissaoAlvara As New TableSchema.TableColumn(schema)
				colvarDataEmissaoAlvara.ColumnName = "DataEmissaoAlvara"
				colvarDataEmissaoAlvara.DataType = DbType.DateTime
				colvarDataEmissaoAlvara.MaxLength = 0
				colvarDataEmissaoAlvara.AutoIncrement = False
				colvarDataEmissaoAlvara.IsNullable = True
				colvarDataEmissaoAlvara.IsPrimaryKey = False
				colvarDataEmissaoAlvara.IsForeignKey = False
				colvarDataEmissaoAlvara.IsReadOnly = False
				schema.Columns.Add(colvarDataEmissaoAlvara)

				Dim colvarDataEmissaoDefenitiva As New TableSchema.TableColumn(schema)
				colvarDataEmissaoDefenitiva.ColumnName = "DataEmissaoDefenitiva"
				colvarDataEmissaoDefenitiva.DataType = DbType.DateTime
				colvarDataEmissaoDefenitiva.MaxLength = 0
				colvarDataEmissaoDefenitiva.AutoIncrement = False
				colvarDataEmissaoDefenitiva.IsNullable = True
				colvarDataEmissaoDefenitiva.IsPrimaryKey = False
				colvarDataEmissaoDefenitiva.IsForeignKey = False
				colvarDataEmissaoDefenitiva.IsReadOnly = False
				schema.Columns.Add(colvarDataEmissaoDefenitiva)

				Dim colvarDesignacaoEntidade As New TableSchema.TableColumn(schema)
				colvarDesignacaoEntidade.ColumnName = "DesignacaoEntidade"
				colvarDesignacaoEntidade.DataType = DbType.String
				colvarDesignacaoEntidade.MaxLength = 255
				colvarDesignacaoEntidade.AutoIncrement = False
				colvarDesignacaoEntidade.IsNullable = True
				colvarDesignacaoEntidade.IsPrimaryKey = False
				colvarDesignacaoEntidade.IsForeignKey = False
				colvarDesignacaoEntidade.IsReadOnly = False
				schema.Columns.Add(colvarDesignacaoEntidade)

				' This and TipoEntidade are nullable Int32 columns whose properties read null back
				' as 0.
				Dim colvarLotacaoTurmas As New TableSchema.TableColumn(schema)
				colvarLotacaoTurmas.ColumnName = "LotacaoTurmas"
				colvarLotacaoTurmas.DataType = DbType.Int32
				colvarLotacaoTurmas.MaxLength = 0
				colvarLotacaoTurmas.AutoIncrement = False
				colvarLotacaoTurmas.IsNullable = True
				colvarLotacaoTurmas.IsPrimaryKey = False
				colvarLotacaoTurmas.IsForeignKey = False
				colvarLotacaoTurmas.IsReadOnly = False
				schema.Columns.Add(colvarLotacaoTurmas)

				Dim colvarTipoEntidade As New TableSchema.TableColumn(schema)
				colvarTipoEntidade.ColumnName = "TipoEntidade"
				colvarTipoEntidade.DataType = DbType.Int32
				colvarTipoEntidade.MaxLength = 0
				colvarTipoEntidade.AutoIncrement = False
				colvarTipoEntidade.IsNullable = True
				colvarTipoEntidade.IsPrimaryKey = False
				colvarTipoEntidade.IsForeignKey = False
				colvarTipoEntidade.IsReadOnly = False
				schema.Columns.Add(colvarTipoEntidade)

				' Stores the finished schema where Schema returns it, then registers it with the
				' same named provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_EscolaCaracterizacaoMISI", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table. Going through Schema guarantees the definition is
		''' built before the query uses it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer with no null handling, because GetTableSchema declares this
		''' column non-nullable.
		''' </summary>
		<XmlAttribute("Pk_EscolaCaracterizacaoMISI")> _
		Public Property Pk_EscolaCaracterizacaoMISI() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EscolaCaracterizacaoMISI)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EscolaCaracterizacaoMISI, value)
			End Set
		End Property

		''' <summary>
		''' Returns 0 when the column is null, so a stored 0 and a missing link look the same. Check
		''' Fk_EscolaHasValue to tell them apart; a row with FK_Escola null reads 0 here and False
		''' there.
		''' </summary>
		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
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

		''' <summary>
		''' Setting False stores Nothing. Setting True writes 0 only if the column is currently
		''' null, so an existing key such as 7 is kept unchanged.
		''' </summary>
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

		<XmlAttribute("Alvara")> _
		Public Property Alvara() As String
			Get
				Return GetColumnValue(Of String)(Columns.Alvara)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Alvara, value)
			End Set
		End Property

		<XmlAttribute("AutorDefinitiva")> _
		Public Property AutorDefinitiva() As String
			Get
				Return GetColumnValue(Of String)(Columns.AutorDefinitiva)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AutorDefinitiva, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads back as the placeholder DateTime built here instead of raising an
		''' error. DataAutProvisoriaHasValue writes the same placeholder when set True on a null
		''' column, so the getter and that setter agree.
		''' </summary>
		<XmlAttribute("DataAutProvisoria")> _
		Public Property DataAutProvisoria() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAutProvisoria)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataAutProvisoria, value)
			End Set
		End Property

		''' <summary>
		''' With the column null, setting True stores the placeholder date and setting True again
		''' changes nothing. Setting False clears the column back to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataAutProvisoriaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAutProvisoria) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAutProvisoria)
				If Not value Then
					SetColumnValue(Columns.DataAutProvisoria, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataAutProvisoria, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-placeholder rule as DataAutProvisoria. The placeholder cannot be told apart
		''' from a real stored value equal to it without DataEmissaoAlvaraHasValue.
		''' </summary>
		<XmlAttribute("DataEmissaoAlvara")> _
		Public Property DataEmissaoAlvara() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEmissaoAlvara)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataEmissaoAlvara, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears the date. Setting True fills the placeholder only when the column
		''' is null and keeps any date already there.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataEmissaoAlvaraHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEmissaoAlvara) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEmissaoAlvara)
				If Not value Then
					SetColumnValue(Columns.DataEmissaoAlvara, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataEmissaoAlvara, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null column reads back as the same placeholder date used by the other two date
		''' properties.
		''' </summary>
		<XmlAttribute("DataEmissaoDefenitiva")> _
		Public Property DataEmissaoDefenitiva() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEmissaoDefenitiva)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataEmissaoDefenitiva, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same rule as the other HasValue setters: False clears the column, and True
		''' only fills a null one.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataEmissaoDefenitivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEmissaoDefenitiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEmissaoDefenitiva)
				If Not value Then
					SetColumnValue(Columns.DataEmissaoDefenitiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataEmissaoDefenitiva, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Passes the string straight through, so a null column reads as Nothing with no substitute
		''' value.
		''' </summary>
		<XmlAttribute("DesignacaoEntidade")> _
		Public Property DesignacaoEntidade() As String
			Get
				Return GetColumnValue(Of String)(Columns.DesignacaoEntidade)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DesignacaoEntidade, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads as 0. Use LotacaoTurmasHasValue when 0 must be told apart from no
		''' value.
		''' </summary>
		<XmlAttribute("LotacaoTurmas")> _
		Public Property LotacaoTurmas() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.LotacaoTurmas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.LotacaoTurmas, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores 0. Setting True on a column that already holds a
		''' value, such as 30, leaves it unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property LotacaoTurmasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.LotacaoTurmas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.LotacaoTurmas)
				If Not value Then
					SetColumnValue(Columns.LotacaoTurmas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LotacaoTurmas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns 0 for null. Zero and no value are indistinguishable through this property alone.
		''' </summary>
		<XmlAttribute("TipoEntidade")> _
		Public Property TipoEntidade() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEntidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TipoEntidade, value)
			End Set
		End Property

		''' <summary>
		''' Setting False stores Nothing. Setting True stores 0 only when the column is currently
		''' null.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoEntidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEntidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEntidade)
				If Not value Then
					SetColumnValue(Columns.TipoEntidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoEntidade, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the first column added in GetTableSchema. Every typed column property below
		''' depends on that Add order.
		''' </summary>
		Public Shared ReadOnly Property Pk_EscolaCaracterizacaoMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AlvaraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AutorDefinitivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is the first of the three DateTime columns, following the four added before it.
		''' </summary>
		Public Shared ReadOnly Property DataAutProvisoriaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DataEmissaoAlvaraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property DataEmissaoDefenitivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoEntidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property LotacaoTurmasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 is the last of the ten columns added, so a new column appended in GetTableSchema
		''' would take index 10.
		''' </summary>
		Public Shared ReadOnly Property TipoEntidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the exact column-name strings that the properties pass to GetColumnValue and
		''' SetColumnValue. Each string must match a ColumnName in GetTableSchema, including the
		''' upper-case PK_ and FK_ prefixes.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and every other
			''' member here is Shared, so this field is what lets the structure compile.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The string value differs in case from the member name: it uses PK_ to match the
			''' schema column.
			''' </summary>
			Public Shared Pk_EscolaCaracterizacaoMISI As String = "PK_EscolaCaracterizacaoMISI"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Alvara As String = "Alvara"
			Public Shared AutorDefinitiva As String = "AutorDefinitiva"
			Public Shared DataAutProvisoria As String = "DataAutProvisoria"
			Public Shared DataEmissaoAlvara As String = "DataEmissaoAlvara"
			Public Shared DataEmissaoDefenitiva As String = "DataEmissaoDefenitiva"
			Public Shared DesignacaoEntidade As String = "DesignacaoEntidade"
			Public Shared LotacaoTurmas As String = "LotacaoTurmas"
			Public Shared TipoEntidade As String = "TipoEntidade"
		End Structure
#End Region
	End Class
End Namespace
