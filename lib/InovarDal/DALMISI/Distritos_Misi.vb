Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the Distritos_MISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Distritos_Misi
		Inherits ActiveRecord(Of Distritos_Misi)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds or reuses the shared table schema first, so that the defaults and the new-record
		''' mark that follow act on a record that already knows its three columns; the result is a
		''' blank record meant for insertion.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, neither SetDefaults nor ForceDefaults runs, so the
		''' columns start unset; when True, ForceDefaults is applied in place of the in-code
		''' defaults that the other constructors use.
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
		''' Fetches an existing row by its primary key value after defaults are set; unlike the
		''' parameterless constructor, this one does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row where columnName equals columnValue; pass one of the Columns strings, for
		''' example Columns.CodDist with a district code.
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
		''' Builds the schema lazily on first access, so static callers such as CreateQuery and the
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
		''' The IsSchemaInitialized guard makes this run once per type; on that first run the
		''' finished table is stored in BaseSchema and registered with the SubSonicProviderMISI
		''' provider under the name Distritos_MISI, which is what later queries resolve against.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("Distritos_MISI", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, with the key at index 0, CodDist at 1 and
				' Distrito at 2; the typed column properties read them by these positions, so
				' reordering the additions here changes what those properties return.
				Dim colvarPk_Distritos_Misi As New TableSchema.TableColumn(schema)
				colvarPk_Distritos_Misi.ColumnName = "PK_Distritos_Misi"
				colvarPk_Distritos_Misi.DataType = DbType.Int32
				colvarPk_Distritos_Misi.MaxLength = 0
				' The key is AutoIncrement and not nullable, so its value comes from the database
				' on insert rather than from the caller.
				colvarPk_Distritos_Misi.AutoIncrement = True
				colvarPk_Distritos_Misi.IsNullable = False
				colvarPk_Distritos_Misi.IsPrimaryKey = True
				colvarPk_Distritos_Misi.IsForeignKey = False
				colvarPk_Distritos_Misi.IsReadOnly = False
				schema.Columns.Add(colvarPk_Distritos_Misi)

				Dim colvarCodDist As New TableSchema.TableColumn(schema)
				colvarCodDist.ColumnName = "CodDist"
				colvarCodDist.DataType = DbType.String
				colvarCodDist.MaxLength = 0
				colvarCodDist.AutoIncrement = False
				colvarCodDist.IsNullable = True
				colvarCodDist.IsPrimaryKey = False
				colvarCodDist.IsForeignKey = False
				colvarCodDist.IsReadOnly = False
				schema.Columns.Add(colvarCodDist)

				Dim colvarDistrito As New TableSchema.TableColumn(schema)
				colvarDistrito.ColumnName = "Distrito"
				colvarDistrito.DataType = DbType.String
				colvarDistrito.MaxLength = 0
				colvarDistrito.AutoIncrement = False
				colvarDistrito.IsNullable = True
				colvarDistrito.IsPrimaryKey = False
				colvarDistrito.IsForeignKey = False
				colvarDistrito.IsReadOnly = False
				schema.Columns.Add(colvarDistrito)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("Distritos_MISI", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute is spelled Pk_Distritos_Misi, while the database column it reads is
		''' PK_Distritos_Misi, as given in Columns.
		''' </summary>
		<XmlAttribute("Pk_Distritos_Misi")> _
		Public Property Pk_Distritos_Misi() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Distritos_Misi)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Distritos_Misi, value)
			End Set
		End Property

		<XmlAttribute("CodDist")> _
		Public Property CodDist() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodDist)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodDist, value)
			End Set
		End Property

		<XmlAttribute("Distrito")> _
		Public Property Distrito() As String
			Get
				Return GetColumnValue(Of String)(Columns.Distrito)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Distrito, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 holds because the key column is the first one added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_Distritos_MisiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodDistColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DistritoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' A Visual Basic Structure must declare at least one instance member, and x fills that
		''' role; the shared strings are the real content and must match the ColumnName values set
		''' in GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Distritos_Misi As String = "PK_Distritos_Misi"
			Public Shared CodDist As String = "CodDist"
			Public Shared Distrito As String = "Distrito"
		End Structure
#End Region
	End Class
End Namespace
