Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the EscolaAutonomiaPedagogico table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EscolaAutonomiaPedagogico
		Inherits ActiveRecord(Of EscolaAutonomiaPedagogico)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new unsaved row: schema, then defaults, then MarkNew, so saving inserts.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' There is no SetDefaults here. ForceDefaults runs only for True, and the record is marked
		''' new in both cases.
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
		''' Fetches the row whose Id equals keyID. This constructor does not mark the record new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Pass a name from Columns, for example Columns.IDAutonomia, so it matches a column in the
		''' schema.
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
		''' Builds the schema on demand so shared members work before any instance exists.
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
		''' Building and provider registration happen only while IsSchemaInitialized is false. The
		''' Add order fixes the indices the typed column accessors read.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("EscolaAutonomiaPedagogico", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarId As New TableSchema.TableColumn(schema)
				colvarId.ColumnName = "Id"
				colvarId.DataType = DbType.Int32
				colvarId.MaxLength = 0
				colvarId.AutoIncrement = True
				colvarId.IsNullable = False
				colvarId.IsPrimaryKey = True
				colvarId.IsForeignKey = False
				colvarId.IsReadOnly = False
				schema.Columns.Add(colvarId)

				' Nullable integer at index 1; its property maps null to 0.
				Dim colvarIDAutonomia As New TableSchema.TableColumn(schema)
				colvarIDAutonomia.ColumnName = "IDAutonomia"
				colvarIDAutonomia.DataType = DbType.Int32
				colvarIDAutonomia.MaxLength = 0
				colvarIDAutonomia.AutoIncrement = False
				colvarIDAutonomia.IsNullable = True
				colvarIDAutonomia.IsPrimaryKey = False
				colvarIDAutonomia.IsForeignKey = False
				colvarIDAutonomia.IsReadOnly = False
				schema.Columns.Add(colvarIDAutonomia)

				' Nullable DateTime at index 2; its property maps null to 1 January 1900.
				Dim colvarDataAutonomia As New TableSchema.TableColumn(schema)
				colvarDataAutonomia.ColumnName = "DataAutonomia"
				colvarDataAutonomia.DataType = DbType.DateTime
				colvarDataAutonomia.MaxLength = 0
				colvarDataAutonomia.AutoIncrement = False
				colvarDataAutonomia.IsNullable = True
				colvarDataAutonomia.IsPrimaryKey = False
				colvarDataAutonomia.IsForeignKey = False
				colvarDataAutonomia.IsReadOnly = False
				schema.Columns.Add(colvarDataAutonomia)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("EscolaAutonomiaPedagogico", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Id")> _
		Public Property Id() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Id)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id, value)
			End Set
		End Property

		<XmlAttribute("IDAutonomia")> _
		Public Property IDAutonomia() As Integer
			Get
				' Null reads as 0, the same as a stored 0. Use IDAutonomiaHasValue to tell them
				' apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDAutonomia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDAutonomia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDAutonomiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDAutonomia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to Nothing. True writes 0 only if the column is null, so
				' an existing 12 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDAutonomia)
				If Not value Then
					SetColumnValue(Columns.IDAutonomia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDAutonomia, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataAutonomia")> _
		Public Property DataAutonomia() As DateTime
			Get
				' A null date is reported as 1900-01-01 rather than DateTime.MinValue. A stored
				' 1900-01-01 and a null therefore look the same through this getter.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAutonomia)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataAutonomia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataAutonomiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAutonomia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Turning the flag on for a null date stores 1900-01-01, the same value the getter
				' reports for null. A date already set is left alone.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAutonomia)
				If Not value Then
					SetColumnValue(Columns.DataAutonomia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataAutonomia, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indices 0, 1 and 2 follow the Add order in GetTableSchema: Id, IDAutonomia,
		''' DataAutonomia.
		''' </summary>
		Public Shared ReadOnly Property IdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property IDAutonomiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataAutonomiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x satisfies the Visual Basic rule that a structure must declare an instance member. The
		''' shared strings must match the ColumnName values exactly.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Id As String = "Id"
			Public Shared IDAutonomia As String = "IDAutonomia"
			Public Shared DataAutonomia As String = "DataAutonomia"
		End Structure
#End Region
	End Class
End Namespace
