Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMiretec
	''' <summary>
	''' This is an ActiveRecord class which wraps the Ident_Vacina table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Ident_Vacina
		Inherits ActiveRecord(Of Ident_Vacina)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps rows of dbo.Ident_Vacina, reached through the SubSonicProviderMiretec provider,
		''' onto an ActiveRecord object whose only described column is the auto-increment key
		''' ID_Vacina. Constructors call SetSQLProps first, so the one-column schema is built and
		''' registered once per type. The property, the typed accessor at index 0 and the Columns
		''' entry all refer to that same column.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False no defaults routine runs, unlike the parameterless
		''' constructor; both paths mark the record new.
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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Skipped once IsSchemaInitialized reports True, so the schema is registered with the
			' Miretec provider only once per type.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("Ident_Vacina", TableType.Table, DataService.GetInstance("SubSonicProviderMiretec"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarId_Vacina As New TableSchema.TableColumn(schema)
				colvarId_Vacina.ColumnName = "ID_Vacina"
				colvarId_Vacina.DataType = DbType.Int32
				colvarId_Vacina.MaxLength = 0
				colvarId_Vacina.AutoIncrement = True
				colvarId_Vacina.IsNullable = False
				colvarId_Vacina.IsPrimaryKey = True
				colvarId_Vacina.IsForeignKey = False
				colvarId_Vacina.IsReadOnly = False
				schema.Columns.Add(colvarId_Vacina)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderMiretec").AddSchema("Ident_Vacina", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Id_Vacina")> _
		Public Property Id_Vacina() As Integer
			Get
				' Read as a plain Integer because the key column is declared non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Id_Vacina)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Vacina, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Id_VacinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Present only because a Visual Basic structure must declare at least one instance
			''' field.
			''' </summary>
			Dim x As Integer
			Public Shared Id_Vacina As String = "ID_Vacina"
		End Structure
#End Region
	End Class
End Namespace
