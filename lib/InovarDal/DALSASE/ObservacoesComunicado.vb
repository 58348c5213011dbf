Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_ObservacoesComunicados table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ObservacoesComunicado
		Inherits ActiveRecord(Of ObservacoesComunicado)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds or reuses the shared table description first, because SetDefaults and the column
		''' lookups behind the properties need the column list. MarkNew then flags the instance as
		''' new, so it is treated as a row not yet in the database.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With True, ForceDefaults runs in place of the SetDefaults path used by the other
		''' constructors. With False, neither runs, so this constructor applies no defaults before
		''' marking the record new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Every defaulting constructor calls SetDefaults through this one private method.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value. The schema must be set up first, because
		''' loading maps result columns onto the names in Columns.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column to one value. columnName should be one of the names in
		''' Columns, for example Columns.Fk_AnoLectivo.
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
		''' Builds the description on first access, so shared callers such as CreateQuery or the
		''' typed column properties work before any instance exists.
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
		''' Guarded by IsSchemaInitialized, so the four columns are described once per type. The
		''' result is stored in BaseSchema and registered with the SubSonicProviderSase provider
		''' under the table name. The order of the Add calls matters: the typed column properties
		''' read Schema.Columns by position (0 primary key, 1 Descricao, 2 Fk_AnoLectivo, 3 Titulo).
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_ObservacoesComunicados", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is auto-increment and not nullable, so the database assigns it on insert
				' and the property reads it as a plain Integer.
				Dim colvarPk_ObservacoesComunicado As New TableSchema.TableColumn(schema)
				colvarPk_ObservacoesComunicado.ColumnName = "PK_ObservacoesComunicado"
				colvarPk_ObservacoesComunicado.DataType = DbType.Int32
				colvarPk_ObservacoesComunicado.MaxLength = 0
				colvarPk_ObservacoesComunicado.AutoIncrement = True
				colvarPk_ObservacoesComunicado.IsNullable = False
				colvarPk_ObservacoesComunicado.IsPrimaryKey = True
				colvarPk_ObservacoesComunicado.IsForeignKey = False
				colvarPk_ObservacoesComunicado.IsReadOnly = False
				schema.Columns.Add(colvarPk_ObservacoesComunicado)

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

				' A nullable foreign key to D_AnoLectivo. Because it is nullable, its property has
				' a companion HasValue flag.
				Dim colvarFk_AnoLectivo As New TableSchema.TableColumn(schema)
				colvarFk_AnoLectivo.ColumnName = "FK_AnoLectivo"
				colvarFk_AnoLectivo.DataType = DbType.Int32
				colvarFk_AnoLectivo.MaxLength = 0
				colvarFk_AnoLectivo.AutoIncrement = False
				colvarFk_AnoLectivo.IsNullable = True
				colvarFk_AnoLectivo.IsPrimaryKey = False
				colvarFk_AnoLectivo.IsForeignKey = True
				colvarFk_AnoLectivo.IsReadOnly = False
				colvarFk_AnoLectivo.ForeignKeyTableName = "D_AnoLectivo"
				schema.Columns.Add(colvarFk_AnoLectivo)

				Dim colvarTitulo As New TableSchema.TableColumn(schema)
				colvarTitulo.ColumnName = "Titulo"
				colvarTitulo.DataType = DbType.String
				colvarTitulo.MaxLength = 0
				colvarTitulo.AutoIncrement = False
				colvarTitulo.IsNullable = True
				colvarTitulo.IsPrimaryKey = False
				colvarTitulo.IsForeignKey = False
				colvarTitulo.IsReadOnly = False
				schema.Columns.Add(colvarTitulo)

				' Once BaseSchema is set, the Schema property stops calling SetSQLProps.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_ObservacoesComunicados", schema)
			End If
		End Sub

		''' <summary>
		''' Going through Schema guarantees the table description exists before the Query is built
		''' over it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read directly as Integer, with no null handling, because the column is declared not
		''' nullable.
		''' </summary>
		<XmlAttribute("Pk_ObservacoesComunicado")> _
		Public Property Pk_ObservacoesComunicado() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ObservacoesComunicado)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ObservacoesComunicado, value)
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

		''' <summary>
		''' A null column reads as 0, so 0 and null look the same here; use Fk_AnoLectivoHasValue to
		''' tell them apart. Setting any Integer makes the column non-null.
		''' </summary>
		<XmlAttribute("Fk_AnoLectivo")> _
		Public Property Fk_AnoLectivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML, so serialized output carries only the plain value. Setting False writes
		''' null. Setting True writes 0 only if the column is null, and leaves an existing value
		''' alone. For example, a null column set True reads 0, while a column holding 7 set True
		''' still reads 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.Fk_AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Titulo")> _
		Public Property Titulo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Titulo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Titulo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These index-based accessors must stay in step with the Add order in GetTableSchema.
		''' Adding a column in the middle shifts every later index.
		''' </summary>
		Public Shared ReadOnly Property Pk_ObservacoesComunicadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property TituloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings are the keys the property getters and setters pass to GetColumnValue and
		''' SetColumnValue. They must match the ColumnName values in GetTableSchema exactly.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure needs at least one instance member. x meets that rule,
			''' while the shared names carry the data.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ObservacoesComunicado As String = "PK_ObservacoesComunicado"
			Public Shared Descricao As String = "Descricao"
			Public Shared Fk_AnoLectivo As String = "FK_AnoLectivo"
			Public Shared Titulo As String = "Titulo"
		End Structure
#End Region
	End Class
End Namespace
