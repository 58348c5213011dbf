Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProfessorTesteNota table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorTesteNotum
		Inherits ActiveRecord(Of ProfessorTesteNotum)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Same construction order as the other record classes: build the schema, apply defaults,
		''' then MarkNew so the object is handled as a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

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
		''' Loads a row through LoadByKey, after the schema and defaults are in place.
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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Builds the schema once, guarded by IsSchemaInitialized. It defines a single column, the
		''' auto-incremented primary key, so that column sits at position 0.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name here must stay identical to the one used in the AddSchema
				' registration at the end of this method.
				Dim schema As New TableSchema.Table("P_ProfessorTesteNota", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ProfessorTesteNota As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorTesteNota.ColumnName = "PK_ProfessorTesteNota"
				colvarPk_ProfessorTesteNota.DataType = DbType.Int32
				colvarPk_ProfessorTesteNota.MaxLength = 0
				colvarPk_ProfessorTesteNota.AutoIncrement = True
				colvarPk_ProfessorTesteNota.IsNullable = False
				colvarPk_ProfessorTesteNota.IsPrimaryKey = True
				colvarPk_ProfessorTesteNota.IsForeignKey = False
				colvarPk_ProfessorTesteNota.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorTesteNota)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_ProfessorTesteNota", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The only mapped property. It reads a plain Integer because the key column is not
		''' nullable.
		''' </summary>
		<XmlAttribute("Pk_ProfessorTesteNota")> _
		Public Property Pk_ProfessorTesteNota() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorTesteNota)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorTesteNota, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 is valid because GetTableSchema adds exactly one column.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorTesteNotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' Holds the database spelling "PK_", which differs in case from the property name.
			''' </summary>
			Public Shared Pk_ProfessorTesteNota As String = "PK_ProfessorTesteNota"
		End Structure
#End Region
	End Class
End Namespace
