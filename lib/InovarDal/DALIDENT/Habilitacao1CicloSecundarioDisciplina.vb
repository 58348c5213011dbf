Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Habilitacao1CicloSecundarioDisciplina table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Habilitacao1CicloSecundarioDisciplina
		Inherits ActiveRecord(Of Habilitacao1CicloSecundarioDisciplina)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Prepares the shared schema, applies the column defaults, and then marks the record new
		''' so that saving it inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Leaves SetDefaults out. When useDatabaseDefaults is True, ForceDefaults supplies the
		''' database defaults instead; otherwise the columns stay as they start.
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
		''' Reads the row whose PK_Habilitacao1CicloSecundarioDisciplina equals keyID. Defaults set
		''' beforehand are overwritten by the loaded values.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row matching columnValue in the named database column. The only name defined
		''' for this table is its key, "PK_Habilitacao1CicloSecundarioDisciplina".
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
		''' The first access while BaseSchema is Nothing triggers SetSQLProps, so callers always
		''' receive a built schema.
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
		''' Guarded by IsSchemaInitialized, so the schema is created and added to the
		''' SubSonicProviderIdentificacao provider only once. Only the key column is described.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_Habilitacao1CicloSecundarioDisciplina", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Habilitacao1CicloSecundarioDisciplina As New TableSchema.TableColumn(schema)
				colvarPk_Habilitacao1CicloSecundarioDisciplina.ColumnName = "PK_Habilitacao1CicloSecundarioDisciplina"
				colvarPk_Habilitacao1CicloSecundarioDisciplina.DataType = DbType.Int32
				colvarPk_Habilitacao1CicloSecundarioDisciplina.MaxLength = 0
				' The key is generated by the database on insert and may never be null.
				colvarPk_Habilitacao1CicloSecundarioDisciplina.AutoIncrement = True
				colvarPk_Habilitacao1CicloSecundarioDisciplina.IsNullable = False
				colvarPk_Habilitacao1CicloSecundarioDisciplina.IsPrimaryKey = True
				colvarPk_Habilitacao1CicloSecundarioDisciplina.IsForeignKey = False
				colvarPk_Habilitacao1CicloSecundarioDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarPk_Habilitacao1CicloSecundarioDisciplina)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_Habilitacao1CicloSecundarioDisciplina", schema)
			End If
		End Sub

		''' <summary>
		''' Creates a query from Schema, which also builds the schema on first use.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Habilitacao1CicloSecundarioDisciplina")> _
		Public Property Pk_Habilitacao1CicloSecundarioDisciplina() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Habilitacao1CicloSecundarioDisciplina)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Habilitacao1CicloSecundarioDisciplina, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 matches the single Columns.Add in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_Habilitacao1CicloSecundarioDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database name of the key column, which the property accessors pass in. The x
		''' field satisfies the Visual Basic rule that a structure must have an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Habilitacao1CicloSecundarioDisciplina As String = "PK_Habilitacao1CicloSecundarioDisciplina"
		End Structure
#End Region
	End Class
End Namespace
