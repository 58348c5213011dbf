Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_TipoAbonoFamilia table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TipoAbonoFamilium
		Inherits ActiveRecord(Of TipoAbonoFamilium)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared table schema before anything else, then applies defaults and marks the
		''' instance as a new, unsaved record.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults, and
		''' ForceDefaults runs only when useDatabaseDefaults is True, so passing False skips every
		''' default step.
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
		''' Loads an existing row by its primary key after setting defaults; unlike the first two
		''' constructors, the record is not marked as new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Selects the row by any column name and value instead of the key; callers can pass names
		''' from the Columns structure, such as Columns.Descricao.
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
		''' Builds the schema lazily on first access, so shared members such as CreateQuery and the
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

		Private Shared Sub GetTableSchema()
			' The IsSchemaInitialized check means the columns are built and registered once, not
			' on every constructor call.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_TipoAbonoFamilia", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The primary key is added first, so it sits at index 0, which
				' Pk_TipoAbonoFamiliaColumn relies on.
				Dim colvarPk_TipoAbonoFamilia As New TableSchema.TableColumn(schema)
				colvarPk_TipoAbonoFamilia.ColumnName = "PK_TipoAbonoFamilia"
				colvarPk_TipoAbonoFamilia.DataType = DbType.Int32
				colvarPk_TipoAbonoFamilia.MaxLength = 0
				colvarPk_TipoAbonoFamilia.AutoIncrement = True
				colvarPk_TipoAbonoFamilia.IsNullable = False
				colvarPk_TipoAbonoFamilia.IsPrimaryKey = True
				colvarPk_TipoAbonoFamilia.IsForeignKey = False
				colvarPk_TipoAbonoFamilia.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoAbonoFamilia)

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

				' The table is stored on the class and also registered with the named provider
				' under the same table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("D_TipoAbonoFamilia", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Each property reads and writes through a name in the Columns structure, which must match
		''' the ColumnName set in GetTableSchema.
		''' </summary>
		<XmlAttribute("Pk_TipoAbonoFamilia")> _
		Public Property Pk_TipoAbonoFamilia() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TipoAbonoFamilia)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoAbonoFamilia, value)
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
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_TipoAbonoFamiliaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to declare at least one instance member, so this
			''' field only lets the shared name constants live here.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_TipoAbonoFamilia As String = "PK_TipoAbonoFamilia"
			Public Shared Descricao As String = "Descricao"
		End Structure
#End Region
	End Class
End Namespace
