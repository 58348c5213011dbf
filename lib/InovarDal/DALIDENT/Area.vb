Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Area table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Area
		Inherits ActiveRecord(Of Area)

#Region ".ctors and Default Settings"
		''' <summary>
		''' New record for insertion. The schema is ensured, defaults are applied, then MarkNew
		''' makes Save insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True uses the base ForceDefaults. False skips defaults entirely before MarkNew.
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
		''' Loads an existing area by primary key. No MarkNew here, so the record's state comes from
		''' LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching a Columns name, such as Columns.CodigoArea, against columnValue.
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
		''' Builds the schema on first use so shared members work without an instance.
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
		''' Three columns in fixed order: PK_Area at 0, CodigoArea at 1 and Nome at 2, which the
		''' typed column properties read by index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' Stops each constructor call from rebuilding and re-registering D_Area.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_Area", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Area As New TableSchema.TableColumn(schema)
				colvarPk_Area.ColumnName = "PK_Area"
				colvarPk_Area.DataType = DbType.Int32
				colvarPk_Area.MaxLength = 0
				' The key is auto-increment and comes from the database on insert.
				colvarPk_Area.AutoIncrement = True
				colvarPk_Area.IsNullable = False
				colvarPk_Area.IsPrimaryKey = True
				colvarPk_Area.IsForeignKey = False
				colvarPk_Area.IsReadOnly = False
				schema.Columns.Add(colvarPk_Area)

				Dim colvarCodigoArea As New TableSchema.TableColumn(schema)
				colvarCodigoArea.ColumnName = "CodigoArea"
				' CodigoArea is a string, so codes are kept as text rather than numbers.
				colvarCodigoArea.DataType = DbType.String
				colvarCodigoArea.MaxLength = 0
				colvarCodigoArea.AutoIncrement = False
				colvarCodigoArea.IsNullable = True
				colvarCodigoArea.IsPrimaryKey = False
				colvarCodigoArea.IsForeignKey = False
				colvarCodigoArea.IsReadOnly = False
				schema.Columns.Add(colvarCodigoArea)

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

				BaseSchema = schema
				' Registers D_Area with the same provider it was built against.
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_Area", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Area")> _
		Public Property Pk_Area() As Integer
			Get
				' Non-nullable read, matching the key's declaration.
				Return GetColumnValue(Of Integer)(Columns.Pk_Area)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Area, value)
			End Set
		End Property

		<XmlAttribute("CodigoArea")> _
		Public Property CodigoArea() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoArea)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoArea, value)
			End Set
		End Property

		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_AreaColumn() As TableSchema.TableColumn
			Get
				' Indexes follow the Add order in GetTableSchema and shift if columns are
				' reordered there.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoAreaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name constants for the accessors. Each must equal a ColumnName in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure needs one instance member; this field provides it.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Area As String = "PK_Area"
			Public Shared CodigoArea As String = "CodigoArea"
			Public Shared Nome As String = "Nome"
		End Structure
#End Region
	End Class
End Namespace
