Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the EscolaParalelismoPedagogico table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EscolaParalelismoPedagogico
		Inherits ActiveRecord(Of EscolaParalelismoPedagogico)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Schema first, then defaults, then MarkNew, so the first save inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Bypasses SetDefaults. True applies ForceDefaults, False applies nothing, and the record
		''' ends marked new either way.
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
		''' Loads the row whose Id matches keyID; marking the record new is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must name a table column, such as Columns.DataParalelismo.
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
		''' Builds the schema on demand so CreateQuery and the typed accessors work without an
		''' instance.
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
		''' Built and registered with SubSonicProviderVencimentos only while IsSchemaInitialized is
		''' false. The Add order sets the indices 0 to 2 used by the typed accessors.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("EscolaParalelismoPedagogico", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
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

				Dim colvarIDPararelismo As New TableSchema.TableColumn(schema)
				' The column name is taken as written, IDPararelismo. Columns.IDPararelismo must
				' carry the identical string for reads and writes to find it.
				colvarIDPararelismo.ColumnName = "IDPararelismo"
				colvarIDPararelismo.DataType = DbType.Int32
				colvarIDPararelismo.MaxLength = 0
				colvarIDPararelismo.AutoIncrement = False
				colvarIDPararelismo.IsNullable = True
				colvarIDPararelismo.IsPrimaryKey = False
				colvarIDPararelismo.IsForeignKey = False
				colvarIDPararelismo.IsReadOnly = False
				schema.Columns.Add(colvarIDPararelismo)

				' Nullable date at index 2; it is read back as 1900-01-01 when null.
				Dim colvarDataParalelismo As New TableSchema.TableColumn(schema)
				colvarDataParalelismo.ColumnName = "DataParalelismo"
				colvarDataParalelismo.DataType = DbType.DateTime
				colvarDataParalelismo.MaxLength = 0
				colvarDataParalelismo.AutoIncrement = False
				colvarDataParalelismo.IsNullable = True
				colvarDataParalelismo.IsPrimaryKey = False
				colvarDataParalelismo.IsForeignKey = False
				colvarDataParalelismo.IsReadOnly = False
				schema.Columns.Add(colvarDataParalelismo)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("EscolaParalelismoPedagogico", schema)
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

		<XmlAttribute("IDPararelismo")> _
		Public Property IDPararelismo() As Integer
			Get
				' Null becomes 0, indistinguishable from a stored 0; check IDPararelismoHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDPararelismo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDPararelismo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDPararelismoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDPararelismo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes Nothing. True writes 0 only for a null column, so a present value
				' like 3 is preserved.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDPararelismo)
				If Not value Then
					SetColumnValue(Columns.IDPararelismo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDPararelismo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataParalelismo")> _
		Public Property DataParalelismo() As DateTime
			Get
				' A null date returns 1 January 1900, so check DataParalelismoHasValue before
				' treating that date as real.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataParalelismo)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataParalelismo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataParalelismoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataParalelismo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Switching the flag on for a null date stores 1900-01-01, matching what the
				' getter reports for null. Existing dates are untouched.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataParalelismo)
				If Not value Then
					SetColumnValue(Columns.DataParalelismo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataParalelismo, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indices follow GetTableSchema: 0 is Id, 1 is IDPararelismo, 2 is DataParalelismo.
		''' </summary>
		Public Shared ReadOnly Property IdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property IDPararelismoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataParalelismoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x is the instance member a Visual Basic structure requires. The shared strings are the
		''' lookup names and must match each ColumnName.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Id As String = "Id"
			Public Shared IDPararelismo As String = "IDPararelismo"
			Public Shared DataParalelismo As String = "DataParalelismo"
		End Structure
#End Region
	End Class
End Namespace
