Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the FolhasVencimentosDescricaoRubricas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FolhasVencimentosDescricaoRubrica
		Inherits ActiveRecord(Of FolhasVencimentosDescricaoRubrica)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Default constructor for a new row. The shared schema is built first so that column
		''' lookups resolve. Class defaults are applied next. MarkNew then flags the instance as
		''' unsaved, so persisting it takes the insert path rather than an update.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Alternative constructor for a new row. When useDatabaseDefaults is True, ForceDefaults
		''' applies the defaults taken from the column schema. When it is False, neither
		''' ForceDefaults nor SetDefaults runs, so every column starts unset, unlike the
		''' parameterless constructor, which always calls InitSetDefaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Thin wrapper over the inherited SetDefaults. The parameterless, key and column
		''' constructors all call it, so they apply defaults the same way before loading or marking
		''' the row new.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key, PK_FolhasVencimentosDescricaoRubricas.
		''' Defaults are applied before LoadByKey runs, and the instance is not marked new here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by matching one column against a value. columnName is a database column name
		''' such as Columns.Fk_Rubrica, which holds the string FK_Rubrica, rather than a property
		''' name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. It only forwards to GetTableSchema, which does
		''' nothing once the schema has been built, so repeated calls are cheap.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Shared entry point for the table description. If BaseSchema is still Nothing, it
		''' triggers the build, so CreateQuery and the typed column accessors work without an
		''' instance being constructed first.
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
		''' Builds the column metadata and stores it in the shared BaseSchema, so all instances use
		''' the same Table object.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' Guard that lets the build run only while the schema is uninitialized. Once the
			' schema exists, later calls skip the whole block.
			If Not IsSchemaInitialized Then
				' The table is bound to the provider registered as SubSonicProviderPessoal, so
				' reads and writes for this class go through that provider rather than the default
				' one.
				Dim schema As New TableSchema.Table("FolhasVencimentosDescricaoRubricas", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order: the two integer FK columns, the primary key,
				' eight Double value columns, and then the description. The typed column accessors
				' below read Schema.Columns by position, so inserting or reordering a column here
				' shifts every index after it.
				Dim colvarFk_FolhaVencimentosDescricao As New TableSchema.TableColumn(schema)
				colvarFk_FolhaVencimentosDescricao.ColumnName = "FK_FolhaVencimentosDescricao"
				colvarFk_FolhaVencimentosDescricao.DataType = DbType.Int32
				colvarFk_FolhaVencimentosDescricao.MaxLength = 0
				colvarFk_FolhaVencimentosDescricao.AutoIncrement = False
				colvarFk_FolhaVencimentosDescricao.IsNullable = True
				colvarFk_FolhaVencimentosDescricao.IsPrimaryKey = False
				colvarFk_FolhaVencimentosDescricao.IsForeignKey = False
				colvarFk_FolhaVencimentosDescricao.IsReadOnly = False
				schema.Columns.Add(colvarFk_FolhaVencimentosDescricao)

				Dim colvarFk_Rubrica As New TableSchema.TableColumn(schema)
				colvarFk_Rubrica.ColumnName = "FK_Rubrica"
				colvarFk_Rubrica.DataType = DbType.Int32
				colvarFk_Rubrica.MaxLength = 0
				colvarFk_Rubrica.AutoIncrement = False
				colvarFk_Rubrica.IsNullable = True
				colvarFk_Rubrica.IsPrimaryKey = False
				colvarFk_Rubrica.IsForeignKey = False
				colvarFk_Rubrica.IsReadOnly = False
				schema.Columns.Add(colvarFk_Rubrica)

				' The primary key is not nullable and auto-increments, so the database assigns it
				' when a new row is inserted.
				Dim colvarPk_FolhasVencimentosDescricaoRubricas As New TableSchema.TableColumn(schema)
				colvarPk_FolhasVencimentosDescricaoRubricas.ColumnName = "PK_FolhasVencimentosDescricaoRubricas"
				colvarPk_FolhasVencimentosDescricaoRubricas.DataType = DbType.Int32
				colvarPk_FolhasVencimentosDescricaoRubricas.MaxLength = 0
				colvarPk_FolhasVencimentosDescricaoRubricas.AutoIncrement = True
				colvarPk_FolhasVencimentosDescricaoRubricas.IsNullable = False
				colvarPk_FolhasVencimentosDescricaoRubricas.IsPrimaryKey = True
				colvarPk_FolhasVencimentosDescricaoRubricas.IsForeignKey = False
				colvarPk_FolhasVencimentosDescricaoRubricas.IsReadOnly = False
				schema.Columns.Add(colvarPk_FolhasVencimentosDescricaoRubricas)

				' The eight Activ...Valor columns share one shape: a nullable Double with
				' MaxLength 0. Each one gets a value property and a matching HasValue flag below.
				Dim colvarActiv190Valor As New TableSchema.TableColumn(schema)
				colvarActiv190Valor.ColumnName = "Activ190Valor"
				colvarActiv190Valor.DataType = DbType.Double
				colvarActiv190Valor.MaxLength = 0
				colvarActiv190Valor.AutoIncrement = False
				colvarActiv190Valor.IsNullable = True
				colvarActiv190Valor.IsPrimaryKey = False
				colvarActiv190Valor.IsForeignKey = False
				colvarActiv190Valor.IsReadOnly = False
				schema.Columns.Add(colvarActiv190Valor)

				Dim colvarActiv191Valor As New TableSchema.TableColumn(schema)
				colvarActiv191Valor.ColumnName = "Activ191Valor"
				colvarActiv191Valor.DataType = DbType.Double
				colvarActiv191Valor.MaxLength = 0
				colvarActiv191Valor.AutoIncrement = False
				colvarActiv191Valor.IsNullable = True
				colvarActiv191Valor.IsPrimaryKey = False
				colvarActiv191Valor.IsForeignKey = False
				colvarActiv191Valor.IsReadOnly = False
				schema.Columns.Add(colvarActiv191Valor)

				Dim colvarActiv192Valor As New TableSchema.TableColumn(schema)
				colvarActiv192Valor.ColumnName = "Activ192Valor"
				colvarActiv192Valor.DataType = DbType.Double
				colvarActiv192Valor.MaxLength = 0
				colvarActiv192Valor.AutoIncrement = False
				colvarActiv192Valor.IsNullable = True
				colvarActiv192Valor.IsPrimaryKey = False
				colvarActiv192Valor.IsForeignKey = False
				colvarActiv192Valor.IsReadOnly = False
				schema.Columns.Add(colvarActiv192Valor)

				Dim colvarActiv197Valor As New TableSchema.TableColumn(schema)
				colvarActiv197Valor.ColumnName = "Activ197Valor"
				colvarActiv197Valor.DataType = DbType.Double
				colvarActiv197Valor.MaxLength = 0
				colvarActiv197Valor.AutoIncrement = False
				colvarActiv197Valor.IsNullable = True
				colvarActiv197Valor.IsPrimaryKey = False
				colvarActiv197Valor.IsForeignKey = False
				colvarActiv197Valor.IsReadOnly = False
				schema.Columns.Add(colvarActiv197Valor)

				Dim colvarActiv198Valor As New TableSchema.TableColumn(schema)
				colvarActiv198Valor.ColumnName = "Activ198Valor"
				colvarActiv198Valor.DataType = DbType.Double
				colvarActiv198Valor.MaxLength = 0
				colvarActiv198Valor.AutoIncrement = False
				colvarActiv198Valor.IsNullable = True
				colvarActiv198Valor.IsPrimaryKey = False
				colvarActiv198Valor.IsForeignKey = False
				colvarActiv198Valor.IsReadOnly = False
				schema.Columns.Add(colvarActiv198Valor)

				Dim colvarActiv199Valor As New TableSchema.TableColumn(schema)
				colvarActiv199Valor.ColumnName = "Activ199Valor"
				colvarActiv199Valor.DataType = DbType.Double
				colvarActiv199Valor.MaxLength = 0
				colvarActiv199Valor.AutoIncrement = False
				colvarActiv199Valor.IsNullable = True
				colvarActiv199Valor.IsPrimaryKey = False
				colvarActiv199Valor.IsForeignKey = False
				colvarActiv199Valor.IsReadOnly = False
				schema.Columns.Add(colvarActiv199Valor)

				Dim colvarActiv957Valor As New TableSchema.TableColumn(schema)
				colvarActiv957Valor.ColumnName = "Activ957Valor"
				colvarActiv957Valor.DataType = DbType.Double
				colvarActiv957Valor.MaxLength = 0
				colvarActiv957Valor.AutoIncrement = False
				colvarActiv957Valor.IsNullable = True
				colvarActiv957Valor.IsPrimaryKey = False
				colvarActiv957Valor.IsForeignKey = False
				colvarActiv957Valor.IsReadOnly = False
				schema.Columns.Add(colvarActiv957Valor)

				Dim colvarActiv519Valor As New TableSchema.TableColumn(schema)
				colvarActiv519Valor.ColumnName = "Activ519Valor"
				colvarActiv519Valor.DataType = DbType.Double
				colvarActiv519Valor.MaxLength = 0
				colvarActiv519Valor.AutoIncrement = False
				colvarActiv519Valor.IsNullable = True
				colvarActiv519Valor.IsPrimaryKey = False
				colvarActiv519Valor.IsForeignKey = False
				colvarActiv519Valor.IsReadOnly = False
				schema.Columns.Add(colvarActiv519Valor)

				' The only text column. It is nullable, and MaxLength 0 is kept as declared for
				' the other columns.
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

				' BaseSchema is assigned only after every column has been added, so the Schema
				' property never hands out a partly built column list.
				BaseSchema = schema
				' Registers the finished schema with the same provider under the table name, so
				' provider-level lookups by that name find this definition.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("FolhasVencimentosDescricaoRubricas", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a SubSonic Query bound to this table. Going through Schema ensures the metadata
		''' exists even if no instance has been created yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A nullable integer column exposed as a plain Integer. A NULL column reads back as 0, so
		''' this value alone cannot tell NULL from a stored 0; Fk_FolhaVencimentosDescricaoHasValue
		''' can. Because the property is an XML attribute, a NULL column is serialized as 0.
		''' </summary>
		<XmlAttribute("Fk_FolhaVencimentosDescricao")> _
		Public Property Fk_FolhaVencimentosDescricao() As Integer
			Get
				' Reading through Nullable(Of Integer) turns a NULL column into Nothing, which the
				' check below maps to 0 instead of failing the conversion to Integer.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaVencimentosDescricao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FolhaVencimentosDescricao, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so only the value property is serialized. Reading it returns True
		''' only when the column holds a non-NULL value.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FolhaVencimentosDescricaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaVencimentosDescricao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setter rules, for example: False always writes NULL. True on a NULL column
				' writes 0. True on a column already holding 7 leaves the 7 untouched, so setting
				' True never overwrites real data.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaVencimentosDescricao)
				If Not value Then
					SetColumnValue(Columns.Fk_FolhaVencimentosDescricao, Nothing)
				ElseIf columnValue Is Nothing Then
					' 0 is also what the Fk_FolhaVencimentosDescricao getter reports for NULL, so
					' that property reads 0 both before and after this set; only the HasValue
					' result changes.
					SetColumnValue(Columns.Fk_FolhaVencimentosDescricao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 mapping as the other integer FK property. Pair it with Fk_RubricaHasValue
		''' to tell NULL apart from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_Rubrica")> _
		Public Property Fk_Rubrica() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Rubrica)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Rubrica, value)
			End Set
		End Property

		''' <summary>
		''' Applies the same True and False rules as Fk_FolhaVencimentosDescricaoHasValue, here to
		''' the FK_Rubrica column.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_RubricaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Rubrica) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Rubrica)
				If Not value Then
					SetColumnValue(Columns.Fk_Rubrica, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Rubrica, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer with no Nullable wrapper, matching the schema's not-nullable
		''' declaration. The database supplies the value on insert through AutoIncrement.
		''' </summary>
		<XmlAttribute("Pk_FolhasVencimentosDescricaoRubricas")> _
		Public Property Pk_FolhasVencimentosDescricaoRubricas() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FolhasVencimentosDescricaoRubricas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FolhasVencimentosDescricaoRubricas, value)
			End Set
		End Property

		''' <summary>
		''' A nullable Double exposed as a Double, so a NULL column reads as 0. Example: a row with
		''' NULL Activ190Valor gives Activ190Valor = 0 and Activ190ValorHasValue = False. After
		''' assigning 3.5, they read 3.5 and True.
		''' </summary>
		<XmlAttribute("Activ190Valor")> _
		Public Property Activ190Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ190Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Activ190Valor, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. Setting it to False clears the column to NULL; setting it to True
		''' writes 0 only if the column is currently NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Activ190ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Activ190Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ190Valor)
				If Not value Then
					SetColumnValue(Columns.Activ190Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activ190Valor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same pattern as Activ190Valor. Each Activ...Valor property that follows differs only in
		''' the column it reads and writes.
		''' </summary>
		<XmlAttribute("Activ191Valor")> _
		Public Property Activ191Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ191Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Activ191Valor, value)
			End Set
		End Property

		''' <summary>
		''' Applies the same rules as Activ190ValorHasValue, here to the Activ191Valor column.
		''' </summary>
		<XmlIgnore()> _
		Public Property Activ191ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Activ191Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ191Valor)
				If Not value Then
					SetColumnValue(Columns.Activ191Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activ191Valor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Activ192Valor")> _
		Public Property Activ192Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ192Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Activ192Valor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Activ192ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Activ192Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ192Valor)
				If Not value Then
					SetColumnValue(Columns.Activ192Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activ192Valor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Activ197Valor")> _
		Public Property Activ197Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ197Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Activ197Valor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Activ197ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Activ197Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ197Valor)
				If Not value Then
					SetColumnValue(Columns.Activ197Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activ197Valor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Activ198Valor")> _
		Public Property Activ198Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ198Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Activ198Valor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Activ198ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Activ198Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ198Valor)
				If Not value Then
					SetColumnValue(Columns.Activ198Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activ198Valor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Activ199Valor")> _
		Public Property Activ199Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ199Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Activ199Valor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Activ199ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Activ199Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ199Valor)
				If Not value Then
					SetColumnValue(Columns.Activ199Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activ199Valor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Activ957Valor")> _
		Public Property Activ957Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ957Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Activ957Valor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Activ957ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Activ957Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ957Valor)
				If Not value Then
					SetColumnValue(Columns.Activ957Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activ957Valor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Last of the Double value columns. Its position in the schema, index 10, follows the
		''' order of the Add calls in GetTableSchema, not any numeric order in the column names.
		''' </summary>
		<XmlAttribute("Activ519Valor")> _
		Public Property Activ519Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ519Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Activ519Valor, value)
			End Set
		End Property

		''' <summary>
		''' Applies the same rules as the other HasValue flags. Clearing it with False is the only
		''' way to write NULL here, because the Double setter always stores a number.
		''' </summary>
		<XmlIgnore()> _
		Public Property Activ519ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Activ519Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ519Valor)
				If Not value Then
					SetColumnValue(Columns.Activ519Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activ519Valor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Descricao has no HasValue companion. It is also the only value property here whose
		''' getter does not replace NULL with 0; it returns whatever GetColumnValue(Of String)
		''' yields.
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
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed accessors return column metadata by position. Index 0 matches the first column
		''' added in GetTableSchema. They are useful when a query needs a column object rather than
		''' a name string.
		''' </summary>
		Public Shared ReadOnly Property Fk_FolhaVencimentosDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RubricaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 depends on the primary key being the third column added. Moving that column in
		''' GetTableSchema means updating this index and every later one.
		''' </summary>
		Public Shared ReadOnly Property Pk_FolhasVencimentosDescricaoRubricasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Activ190ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Activ191ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Activ192ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Activ197ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Activ198ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Activ199ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Activ957ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Activ519ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Index 11 is the last column: Schema.Columns holds twelve entries, numbered 0 through 11.
		''' </summary>
		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names as strings for GetColumnValue, SetColumnValue,
		''' LoadByParam and queries. Several differ in case from the property names; for example,
		''' the property Fk_Rubrica maps to the column FK_Rubrica.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member. Every other
			''' member here is Shared, so this field is what makes the structure legal.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Each value must match the ColumnName set in GetTableSchema exactly, because the
			''' properties look up their columns by these strings.
			''' </summary>
			Public Shared Fk_FolhaVencimentosDescricao As String = "FK_FolhaVencimentosDescricao"
			Public Shared Fk_Rubrica As String = "FK_Rubrica"
			Public Shared Pk_FolhasVencimentosDescricaoRubricas As String = "PK_FolhasVencimentosDescricaoRubricas"
			Public Shared Activ190Valor As String = "Activ190Valor"
			Public Shared Activ191Valor As String = "Activ191Valor"
			Public Shared Activ192Valor As String = "Activ192Valor"
			Public Shared Activ197Valor As String = "Activ197Valor"
			Public Shared Activ198Valor As String = "Activ198Valor"
			Public Shared Activ199Valor As String = "Activ199Valor"
			Public Shared Activ957Valor As String = "Activ957Valor"
			Public Shared Activ519Valor As String = "Activ519Valor"
			Public Shared Descricao As String = "Descricao"
		End Structure
#End Region
	End Class
End Namespace
