Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALContab
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Escola table.
	''' </summary>
	<Serializable()> _
	Public Partial Class D_Escola
		Inherits ActiveRecord(Of D_Escola)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Same sequence as the other wrappers. It registers the schema, applies SetDefaults, then
		''' calls MarkNew so that saving inserts a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. With True it uses ForceDefaults, and with False the record starts
		''' with no defaults but is still marked new.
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
		''' Loads the row whose PK_Escola equals keyID. MarkNew is not called, so the new/loaded
		''' state is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should come from the Columns structure, which holds the exact database names.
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

		Private Shared Sub GetTableSchema()
			' Runs the build once, then registers "D_Escola" with the same provider the table is
			' bound to.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_Escola", TableType.Table, DataService.GetInstance("SubSonicProviderContabilidade"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key that the database fills on insert.
				Dim colvarPk_Escola As New TableSchema.TableColumn(schema)
				colvarPk_Escola.ColumnName = "PK_Escola"
				colvarPk_Escola.DataType = DbType.Int32
				colvarPk_Escola.MaxLength = 0
				colvarPk_Escola.AutoIncrement = True
				colvarPk_Escola.IsNullable = False
				colvarPk_Escola.IsPrimaryKey = True
				colvarPk_Escola.IsForeignKey = False
				colvarPk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarPk_Escola)

				' Email is the only data column. It is a nullable string, so the Email property
				' can return Nothing.
				Dim colvarEmail As New TableSchema.TableColumn(schema)
				colvarEmail.ColumnName = "Email"
				colvarEmail.DataType = DbType.String
				colvarEmail.MaxLength = 0
				colvarEmail.AutoIncrement = False
				colvarEmail.IsNullable = True
				colvarEmail.IsPrimaryKey = False
				colvarEmail.IsForeignKey = False
				colvarEmail.IsReadOnly = False
				schema.Columns.Add(colvarEmail)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderContabilidade").AddSchema("D_Escola", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Escola")> _
		Public Property Pk_Escola() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Escola)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Escola, value)
			End Set
		End Property

		<XmlAttribute("Email")> _
		Public Property Email() As String
			Get
				Return GetColumnValue(Of String)(Columns.Email)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Email, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes follow the add order in GetTableSchema: 0 is the key and 1 is Email.
		''' </summary>
		Public Shared ReadOnly Property Pk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x exists only because a VB structure needs an instance member. Pk_Escola maps to the
		''' column "PK_Escola".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Escola As String = "PK_Escola"
			Public Shared Email As String = "Email"
		End Structure
#End Region
	End Class
End Namespace
