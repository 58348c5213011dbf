Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_QZP2024 table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_QZP2024
		Inherits ActiveRecord(Of Me_QZP2024)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Runs the schema step first, then defaults, then MarkNew, so the first save inserts a
		''' row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False skips every default step. True runs ForceDefaults in place of SetDefaults.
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
		''' Loads the row whose PK_QZP2024 equals keyID instead of creating a new record.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Matches on any column, for example Columns.QZPNovo. The column name must use the
		''' database spelling kept in Columns.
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
		''' Builds the schema lazily, so static callers never see Nothing.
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
		''' Does its work only while IsSchemaInitialized is false. The key is added second here, so
		''' it sits at index 1, not 0.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ME_QZP2024", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarQZPNovo As New TableSchema.TableColumn(schema)
				colvarQZPNovo.ColumnName = "QZPNovo"
				colvarQZPNovo.DataType = DbType.String
				colvarQZPNovo.MaxLength = 0
				colvarQZPNovo.AutoIncrement = False
				colvarQZPNovo.IsNullable = True
				colvarQZPNovo.IsPrimaryKey = False
				colvarQZPNovo.IsForeignKey = False
				colvarQZPNovo.IsReadOnly = False
				schema.Columns.Add(colvarQZPNovo)

				Dim colvarPk_QZP2024 As New TableSchema.TableColumn(schema)
				colvarPk_QZP2024.ColumnName = "PK_QZP2024"
				colvarPk_QZP2024.DataType = DbType.Int32
				colvarPk_QZP2024.MaxLength = 0
				' The key is generated by the database on insert, so it carries no meaningful
				' value before the first save.
				colvarPk_QZP2024.AutoIncrement = True
				colvarPk_QZP2024.IsNullable = False
				colvarPk_QZP2024.IsPrimaryKey = True
				colvarPk_QZP2024.IsForeignKey = False
				colvarPk_QZP2024.IsReadOnly = False
				schema.Columns.Add(colvarPk_QZP2024)

				' Stores the schema on the class and registers it with the
				' "SubSonicProviderPessoal" provider under the table name, so lookups by that name
				' resolve to these columns.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ME_QZP2024", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("QZPNovo")> _
		Public Property QZPNovo() As String
			Get
				' The column is declared nullable, so a loaded row may hold no value here.
				Return GetColumnValue(Of String)(Columns.QZPNovo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.QZPNovo, value)
			End Set
		End Property

		<XmlAttribute("Pk_QZP2024")> _
		Public Property Pk_QZP2024() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_QZP2024)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_QZP2024, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is QZPNovo only because of the order in which GetTableSchema adds columns.
		''' </summary>
		Public Shared ReadOnly Property QZPNovoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 follows from the key being added second; keep this in step with GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_QZP2024Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds database column names. The key is "PK_QZP2024" here but Pk_QZP2024 as a property.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared QZPNovo As String = "QZPNovo"
			Public Shared Pk_QZP2024 As String = "PK_QZP2024"
		End Structure
#End Region
	End Class
End Namespace
