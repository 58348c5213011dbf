Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the H_Sala table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Sala
		Inherits ActiveRecord(Of Sala)

#Region ".ctors and Default Settings"
		''' <summary>
		''' New-record path: schema first, then defaults, then MarkNew.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False skips both default routines. True uses ForceDefaults in place of SetDefaults.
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
		''' Defaults come before LoadByKey. This path does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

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
		''' Lazily builds the schema when BaseSchema is Nothing.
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
		''' Runs its body only while IsSchemaInitialized is False. It defines two columns, PK_Sala
		''' at index 0 and Abreviatura at index 1.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("H_Sala", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Sala As New TableSchema.TableColumn(schema)
				colvarPk_Sala.ColumnName = "PK_Sala"
				colvarPk_Sala.DataType = DbType.Int32
				colvarPk_Sala.MaxLength = 0
				colvarPk_Sala.AutoIncrement = True
				colvarPk_Sala.IsNullable = False
				colvarPk_Sala.IsPrimaryKey = True
				colvarPk_Sala.IsForeignKey = False
				colvarPk_Sala.IsReadOnly = False
				schema.Columns.Add(colvarPk_Sala)

				Dim colvarAbreviatura As New TableSchema.TableColumn(schema)
				colvarAbreviatura.ColumnName = "Abreviatura"
				colvarAbreviatura.DataType = DbType.String
				' Abreviatura is given a MaxLength of 50, unlike the zero used for the other
				' columns in this table.
				colvarAbreviatura.MaxLength = 50
				colvarAbreviatura.AutoIncrement = False
				colvarAbreviatura.IsNullable = True
				colvarAbreviatura.IsPrimaryKey = False
				colvarAbreviatura.IsForeignKey = False
				colvarAbreviatura.IsReadOnly = False
				schema.Columns.Add(colvarAbreviatura)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("H_Sala", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Sala")> _
		Public Property Pk_Sala() As Integer
			Get
				' The key is non-nullable, so it is read without a placeholder.
				Return GetColumnValue(Of Integer)(Columns.Pk_Sala)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Sala, value)
			End Set
		End Property

		<XmlAttribute("Abreviatura")> _
		Public Property Abreviatura() As String
			Get
				' Nullable string with no HasValue companion: the getter returns whatever
				' GetColumnValue yields.
				Return GetColumnValue(Of String)(Columns.Abreviatura)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Abreviatura, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 and index 1 follow the order in which GetTableSchema adds the columns.
		''' </summary>
		Public Shared ReadOnly Property Pk_SalaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AbreviaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names used by the properties. They must match ColumnName in GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Sala As String = "PK_Sala"
			Public Shared Abreviatura As String = "Abreviatura"
		End Structure
#End Region
	End Class
End Namespace
