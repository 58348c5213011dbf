Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProfessorSintesesFaltas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorSintesesFalta
		Inherits ActiveRecord(Of ProfessorSintesesFalta)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record meant for insertion. The schema is ensured first because
		''' SetDefaults and every column accessor look columns up in it. Column defaults are then
		''' applied, and MarkNew flags the object so a later save inserts a row rather than updating
		''' one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Alternative blank-record constructor that skips SetDefaults. When useDatabaseDefaults is
		''' True it calls ForceDefaults instead; when False, no defaults are applied at all before
		''' MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps the base SetDefaults so the default, key and column constructors share one call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key. For example, New ProfessorSintesesFalta(12) asks
		''' for the row whose PK_ProfessorSinteseFalta is 12. Defaults are set before the load, and
		''' MarkNew is not called here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching any single column. columnName should be one of the Columns names, for
		''' example Columns.Periodo with a value of 2.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching columns. It only delegates to
		''' GetTableSchema, whose IsSchemaInitialized guard keeps repeated calls from rebuilding the
		''' schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the shared schema lazily when BaseSchema is still Nothing. This lets Shared
		''' callers such as CreateQuery and the typed column properties work before any instance has
		''' been constructed.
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
		''' Builds the table description once per type and publishes it twice: as BaseSchema, and in
		''' the "SubSonicProvider" provider registry under the table name. Columns are added in a
		''' fixed order that the typed column properties below rely on by index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("P_ProfessorSintesesFaltas", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key: AutoIncrement is True, so the database supplies the value on
				' insert, and the column is the only one marked non-nullable.
				Dim colvarPk_ProfessorSinteseFalta As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorSinteseFalta.ColumnName = "PK_ProfessorSinteseFalta"
				colvarPk_ProfessorSinteseFalta.DataType = DbType.Int32
				colvarPk_ProfessorSinteseFalta.MaxLength = 0
				colvarPk_ProfessorSinteseFalta.AutoIncrement = True
				colvarPk_ProfessorSinteseFalta.IsNullable = False
				colvarPk_ProfessorSinteseFalta.IsPrimaryKey = True
				colvarPk_ProfessorSinteseFalta.IsForeignKey = False
				colvarPk_ProfessorSinteseFalta.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorSinteseFalta)

				' Nullable link to P_ProfessorSinteses, the only column in this table declared
				' with a foreign-key table.
				Dim colvarFk_ProfessorSintese As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorSintese.ColumnName = "FK_ProfessorSintese"
				colvarFk_ProfessorSintese.DataType = DbType.Int32
				colvarFk_ProfessorSintese.MaxLength = 0
				colvarFk_ProfessorSintese.AutoIncrement = False
				colvarFk_ProfessorSintese.IsNullable = True
				colvarFk_ProfessorSintese.IsPrimaryKey = False
				colvarFk_ProfessorSintese.IsForeignKey = True
				colvarFk_ProfessorSintese.IsReadOnly = False
				colvarFk_ProfessorSintese.ForeignKeyTableName = "P_ProfessorSinteses"
				schema.Columns.Add(colvarFk_ProfessorSintese)

				' Declared with IsForeignKey False and no ForeignKeyTableName, so the schema
				' treats it as a plain integer column.
				Dim colvarFk_TipoFalta As New TableSchema.TableColumn(schema)
				colvarFk_TipoFalta.ColumnName = "FK_TipoFalta"
				colvarFk_TipoFalta.DataType = DbType.Int32
				colvarFk_TipoFalta.MaxLength = 0
				colvarFk_TipoFalta.AutoIncrement = False
				colvarFk_TipoFalta.IsNullable = True
				colvarFk_TipoFalta.IsPrimaryKey = False
				colvarFk_TipoFalta.IsForeignKey = False
				colvarFk_TipoFalta.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoFalta)

				Dim colvarPeriodo As New TableSchema.TableColumn(schema)
				colvarPeriodo.ColumnName = "Periodo"
				colvarPeriodo.DataType = DbType.Int32
				colvarPeriodo.MaxLength = 0
				colvarPeriodo.AutoIncrement = False
				colvarPeriodo.IsNullable = True
				colvarPeriodo.IsPrimaryKey = False
				colvarPeriodo.IsForeignKey = False
				colvarPeriodo.IsReadOnly = False
				schema.Columns.Add(colvarPeriodo)

				Dim colvarTotalDias As New TableSchema.TableColumn(schema)
				colvarTotalDias.ColumnName = "TotalDias"
				colvarTotalDias.DataType = DbType.Int32
				colvarTotalDias.MaxLength = 0
				colvarTotalDias.AutoIncrement = False
				colvarTotalDias.IsNullable = True
				colvarTotalDias.IsPrimaryKey = False
				colvarTotalDias.IsForeignKey = False
				colvarTotalDias.IsReadOnly = False
				schema.Columns.Add(colvarTotalDias)

				' Assigned only after all five columns are added, so the Schema getter never
				' returns a partly filled column list.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("P_ProfessorSintesesFaltas", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query bound to this table. Reading Schema builds the table description
		''' first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The primary key is read as a plain Integer, with no Nothing handling, unlike the
		''' nullable columns below.
		''' </summary>
		<XmlAttribute("Pk_ProfessorSinteseFalta")> _
		Public Property Pk_ProfessorSinteseFalta() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorSinteseFalta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorSinteseFalta, value)
			End Set
		End Property

		''' <summary>
		''' A database NULL reads as 0, so 0 cannot tell a missing link from a stored 0; use
		''' Fk_ProfessorSinteseHasValue to tell them apart. Assigning through this setter always
		''' stores a non-null value.
		''' </summary>
		<XmlAttribute("Fk_ProfessorSintese")> _
		Public Property Fk_ProfessorSintese() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSintese)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorSintese, value)
			End Set
		End Property

		''' <summary>
		''' The getter is True when the column is not NULL. Setting False writes NULL. Setting True
		''' writes 0 only when the column is currently NULL; otherwise the stored value stays, so a
		''' stored 7 remains 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorSinteseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSintese) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSintese)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorSintese, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorSintese, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same mapping as Fk_ProfessorSintese: NULL reads as 0, and writes are never NULL.
		''' </summary>
		<XmlAttribute("Fk_TipoFalta")> _
		Public Property Fk_TipoFalta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoFalta, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears FK_TipoFalta to NULL, after which Fk_TipoFalta reads 0. Setting
		''' True fills in 0 only when the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TipoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoFalta, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. Check PeriodoHasValue before treating 0 as a real period.
		''' </summary>
		<XmlAttribute("Periodo")> _
		Public Property Periodo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Periodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Periodo, value)
			End Set
		End Property

		''' <summary>
		''' For example, with Periodo at 3, setting True keeps 3, while setting False stores NULL
		''' and Periodo then reads 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Periodo)
				If Not value Then
					SetColumnValue(Columns.Periodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Periodo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, so an unset total and a zero total look the same here.
		''' </summary>
		<XmlAttribute("TotalDias")> _
		Public Property TotalDias() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TotalDias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TotalDias, value)
			End Set
		End Property

		''' <summary>
		''' Setting True never overwrites an existing TotalDias; it only turns NULL into 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalDiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TotalDias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TotalDias)
				If Not value Then
					SetColumnValue(Columns.TotalDias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalDias, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookup: index 0 is the first column added in GetTableSchema, and indexes 1 to
		''' 4 follow the same Add order. Reordering those calls changes what each of these
		''' properties returns.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorSinteseFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorSinteseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property TotalDiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name keys passed to GetColumnValue and SetColumnValue. Each string must equal the
		''' ColumnName given in GetTableSchema, or the lookup addresses a column that is not in the
		''' schema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure needs at least one instance member, and this field supplies
			''' it; every name below is Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ProfessorSinteseFalta As String = "PK_ProfessorSinteseFalta"
			Public Shared Fk_ProfessorSintese As String = "FK_ProfessorSintese"
			Public Shared Fk_TipoFalta As String = "FK_TipoFalta"
			Public Shared Periodo As String = "Periodo"
			Public Shared TotalDias As String = "TotalDias"
		End Structure
#End Region
	End Class
End Namespace
