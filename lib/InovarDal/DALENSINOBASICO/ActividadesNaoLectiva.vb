Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_ActividadesNaoLectivas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ActividadesNaoLectiva
		Inherits ActiveRecord(Of ActividadesNaoLectiva)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record. The schema is ensured first so that BaseSchema exists before any
		''' default is set. SetDefaults then fills the defaults, and MarkNew flags the object as a
		''' new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Does not call SetDefaults. With False the record starts without defaults; with True,
		''' ForceDefaults supplies them instead. Both paths end in MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The single route to SetDefaults, taken by the parameterless, key and column
		''' constructors. The useDatabaseDefaults constructor bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its PK_ActividadeNaoLectiva value. Defaults are set first, so
		''' whatever the load fills replaces them. MarkNew is not called here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by the value of one column. columnName is a database column name such as those
		''' held in Columns.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared so that both the constructors and Schema can reach it. GetTableSchema's guard
		''' makes a second call do nothing.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access, so the typed column accessors and CreateQuery work
		''' before any instance exists.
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
			' The guard makes the build and the provider registration happen once. Later calls
			' keep the schema already in place.
			If Not IsSchemaInitialized Then
				' The table is bound to the SubSonicProviderEnsinoBasico provider. Columns are
				' added in the order that the typed column accessors later index by position.
				Dim schema As New TableSchema.Table("D_ActividadesNaoLectivas", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Column 0 is the auto-increment integer key. It is not nullable, so its property
				' reads it as a plain Integer with no HasValue companion.
				Dim colvarPk_ActividadeNaoLectiva As New TableSchema.TableColumn(schema)
				colvarPk_ActividadeNaoLectiva.ColumnName = "PK_ActividadeNaoLectiva"
				colvarPk_ActividadeNaoLectiva.DataType = DbType.Int32
				colvarPk_ActividadeNaoLectiva.MaxLength = 0
				colvarPk_ActividadeNaoLectiva.AutoIncrement = True
				colvarPk_ActividadeNaoLectiva.IsNullable = False
				colvarPk_ActividadeNaoLectiva.IsPrimaryKey = True
				colvarPk_ActividadeNaoLectiva.IsForeignKey = False
				colvarPk_ActividadeNaoLectiva.IsReadOnly = False
				schema.Columns.Add(colvarPk_ActividadeNaoLectiva)

				' Column 1, nullable text.
				Dim colvarActividade As New TableSchema.TableColumn(schema)
				colvarActividade.ColumnName = "Actividade"
				colvarActividade.DataType = DbType.String
				colvarActividade.MaxLength = 0
				colvarActividade.AutoIncrement = False
				colvarActividade.IsNullable = True
				colvarActividade.IsPrimaryKey = False
				colvarActividade.IsForeignKey = False
				colvarActividade.IsReadOnly = False
				schema.Columns.Add(colvarActividade)

				' Column 2, nullable text. It is spelled CorrespondeciaOficial in the table, and
				' the property and the Columns field use the same spelling.
				Dim colvarCorrespondeciaOficial As New TableSchema.TableColumn(schema)
				colvarCorrespondeciaOficial.ColumnName = "CorrespondeciaOficial"
				colvarCorrespondeciaOficial.DataType = DbType.String
				colvarCorrespondeciaOficial.MaxLength = 0
				colvarCorrespondeciaOficial.AutoIncrement = False
				colvarCorrespondeciaOficial.IsNullable = True
				colvarCorrespondeciaOficial.IsPrimaryKey = False
				colvarCorrespondeciaOficial.IsForeignKey = False
				colvarCorrespondeciaOficial.IsReadOnly = False
				schema.Columns.Add(colvarCorrespondeciaOficial)

				' Schema checks BaseSchema, so setting it here ends the lazy build.
				BaseSchema = schema
				' Registered under the same table name and provider that the schema was
				' constructed with.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_ActividadesNaoLectivas", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table on each call. Schema builds the description first if
		''' needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Written as an XML attribute. The getter and setter reach the column through its database
		''' name in Columns.
		''' </summary>
		<XmlAttribute("Pk_ActividadeNaoLectiva")> _
		Public Property Pk_ActividadeNaoLectiva() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ActividadeNaoLectiva)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ActividadeNaoLectiva, value)
			End Set
		End Property

		<XmlAttribute("Actividade")> _
		Public Property Actividade() As String
			Get
				Return GetColumnValue(Of String)(Columns.Actividade)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Actividade, value)
			End Set
		End Property

		<XmlAttribute("CorrespondeciaOficial")> _
		Public Property CorrespondeciaOficial() As String
			Get
				Return GetColumnValue(Of String)(Columns.CorrespondeciaOficial)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CorrespondeciaOficial, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 matches the first Add in GetTableSchema. These accessors pick columns by
		''' position, not by name, so reordering the Add calls shifts them.
		''' </summary>
		Public Shared ReadOnly Property Pk_ActividadeNaoLectivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ActividadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CorrespondeciaOficialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that the properties pass to GetColumnValue and
		''' SetColumnValue.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to have at least one instance member, and this
			''' field meets that requirement. Nothing else uses it.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The string is "PK_" in upper case, as in the table, while the field name is Pk_. The
			''' string must match the schema's ColumnName.
			''' </summary>
			Public Shared Pk_ActividadeNaoLectiva As String = "PK_ActividadeNaoLectiva"
			Public Shared Actividade As String = "Actividade"
			Public Shared CorrespondeciaOficial As String = "CorrespondeciaOficial"
		End Structure
#End Region
	End Class
End Namespace
