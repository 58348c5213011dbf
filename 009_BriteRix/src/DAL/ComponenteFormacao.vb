Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_ComponenteFormacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ComponenteFormacao
		Inherits ActiveRecord(Of ComponenteFormacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built first so that SetDefaults and MarkNew
		''' work on a known column set. Defaults are then applied, and the record is flagged as new
		''' for a later insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. ForceDefaults
		''' runs only when useDatabaseDefaults is True, so New(False) gives a new record with no
		''' defaults applied at all.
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
		''' Loads the row whose PK_ComponenteFormacao equals keyID. Defaults are set first and are
		''' then overwritten by the loaded values. MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column against a value, for example New(Columns.Designacao,
		''' someText). The column name should be one of the strings held in Columns.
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
		''' Builds the shared schema lazily on first access. Shared callers such as CreateQuery and
		''' the typed column properties therefore work before any instance has been constructed.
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
		''' The build runs only while IsSchemaInitialized is False. The order of the Add calls fixes
		''' the indexes used by the typed column properties: 0 is the key and 1 is Designacao.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("C_ComponenteFormacao", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ComponenteFormacao As New TableSchema.TableColumn(schema)
				colvarPk_ComponenteFormacao.ColumnName = "PK_ComponenteFormacao"
				colvarPk_ComponenteFormacao.DataType = DbType.Int32
				colvarPk_ComponenteFormacao.MaxLength = 0
				colvarPk_ComponenteFormacao.AutoIncrement = True
				colvarPk_ComponenteFormacao.IsNullable = False
				colvarPk_ComponenteFormacao.IsPrimaryKey = True
				colvarPk_ComponenteFormacao.IsForeignKey = False
				colvarPk_ComponenteFormacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_ComponenteFormacao)

				Dim colvarDesignacao As New TableSchema.TableColumn(schema)
				colvarDesignacao.ColumnName = "Designacao"
				colvarDesignacao.DataType = DbType.String
				colvarDesignacao.MaxLength = 0
				colvarDesignacao.AutoIncrement = False
				colvarDesignacao.IsNullable = True
				colvarDesignacao.IsPrimaryKey = False
				colvarDesignacao.IsForeignKey = False
				colvarDesignacao.IsReadOnly = False
				schema.Columns.Add(colvarDesignacao)

				' BaseSchema is assigned, and the table is registered with the "SubSonicProvider"
				' provider under the same name passed to the TableSchema.Table constructor.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("C_ComponenteFormacao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ComponenteFormacao")> _
		Public Property Pk_ComponenteFormacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ComponenteFormacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ComponenteFormacao, value)
			End Set
		End Property

		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ComponenteFormacaoColumn() As TableSchema.TableColumn
			Get
				' This is a positional lookup, so reordering the Add calls in GetTableSchema would
				' silently change which column it returns.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that the property accessors pass to GetColumnValue and
		''' SetColumnValue. Each string must match a ColumnName set in GetTableSchema, including the
		''' upper-case "PK_" prefix that differs from the property name.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure must declare at least one instance member. This field lets the type
			''' compile, while its real content is the shared name strings.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ComponenteFormacao As String = "PK_ComponenteFormacao"
			Public Shared Designacao As String = "Designacao"
		End Structure
#End Region
	End Class
End Namespace
