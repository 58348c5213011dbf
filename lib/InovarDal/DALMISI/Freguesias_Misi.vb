Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the Freguesias_MISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Freguesias_Misi
		Inherits ActiveRecord(Of Freguesias_Misi)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved record: the schema is prepared, defaults are set, and MarkNew
		''' makes the next Save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing True applies database defaults through ForceDefaults. Passing False leaves the
		''' record without defaults, because InitSetDefaults is not called on this path.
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
		''' Sets defaults and then loads the row whose PK_FreguesiasMISI equals keyID. The record is
		''' not marked as new here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a chosen column, for example Columns.CodFreg with a code value, after the same
		''' schema and default setup as the other constructors.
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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Builds the three-column description once and registers it with SubSonicProviderMISI. The
		''' add order fixes indexes 0 to 2 used by the typed column properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("Freguesias_MISI", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The auto-increment primary key, and the only non-null column in this table.
				Dim colvarPk_FreguesiasMISI As New TableSchema.TableColumn(schema)
				colvarPk_FreguesiasMISI.ColumnName = "PK_FreguesiasMISI"
				colvarPk_FreguesiasMISI.DataType = DbType.Int32
				colvarPk_FreguesiasMISI.MaxLength = 0
				colvarPk_FreguesiasMISI.AutoIncrement = True
				colvarPk_FreguesiasMISI.IsNullable = False
				colvarPk_FreguesiasMISI.IsPrimaryKey = True
				colvarPk_FreguesiasMISI.IsForeignKey = False
				colvarPk_FreguesiasMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_FreguesiasMISI)

				Dim colvarCodFreg As New TableSchema.TableColumn(schema)
				colvarCodFreg.ColumnName = "CodFreg"
				colvarCodFreg.DataType = DbType.String
				colvarCodFreg.MaxLength = 0
				colvarCodFreg.AutoIncrement = False
				colvarCodFreg.IsNullable = True
				colvarCodFreg.IsPrimaryKey = False
				colvarCodFreg.IsForeignKey = False
				colvarCodFreg.IsReadOnly = False
				schema.Columns.Add(colvarCodFreg)

				Dim colvarFreguesia As New TableSchema.TableColumn(schema)
				colvarFreguesia.ColumnName = "Freguesia"
				colvarFreguesia.DataType = DbType.String
				colvarFreguesia.MaxLength = 0
				colvarFreguesia.AutoIncrement = False
				colvarFreguesia.IsNullable = True
				colvarFreguesia.IsPrimaryKey = False
				colvarFreguesia.IsForeignKey = False
				colvarFreguesia.IsReadOnly = False
				schema.Columns.Add(colvarFreguesia)

				' Storing the schema in BaseSchema before registering it lets Schema return it
				' without rebuilding.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("Freguesias_MISI", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over Freguesias_MISI on every call.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Plain Integer because the key column cannot be NULL.
		''' </summary>
		<XmlAttribute("Pk_FreguesiasMISI")> _
		Public Property Pk_FreguesiasMISI() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FreguesiasMISI)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FreguesiasMISI, value)
			End Set
		End Property

		<XmlAttribute("CodFreg")> _
		Public Property CodFreg() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodFreg)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodFreg, value)
			End Set
		End Property

		<XmlAttribute("Freguesia")> _
		Public Property Freguesia() As String
			Get
				Return GetColumnValue(Of String)(Columns.Freguesia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Freguesia, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Looked up by position, so it depends on the column order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_FreguesiasMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodFregColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property FreguesiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Name strings passed to GetColumnValue and SetColumnValue. Each must match a ColumnName
		''' set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present only because a VB Structure needs an instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_FreguesiasMISI As String = "PK_FreguesiasMISI"
			Public Shared CodFreg As String = "CodFreg"
			Public Shared Freguesia As String = "Freguesia"
		End Structure
#End Region
	End Class
End Namespace
