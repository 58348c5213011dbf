Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Recurso table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Recurso
		Inherits ActiveRecord(Of Recurso)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Schema first, then SetDefaults, then MarkNew, so the new instance holds defaults and
		''' counts as unsaved.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Takes the ForceDefaults path when True and applies no defaults when False. SetDefaults
		''' is not called.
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
		''' Loads by primary key and does not mark the record new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a named column and value instead of the key.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Runs before any column work because the accessors depend on the schema being registered.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema lazily for shared callers that come before any instance.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Guards against rebuilding or re-registering the two-column schema.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_Recurso", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Recurso As New TableSchema.TableColumn(schema)
				colvarPk_Recurso.ColumnName = "PK_Recurso"
				colvarPk_Recurso.DataType = DbType.Int32
				colvarPk_Recurso.MaxLength = 0
				' Identity, non-nullable key supplied by the database on insert.
				colvarPk_Recurso.AutoIncrement = True
				colvarPk_Recurso.IsNullable = False
				colvarPk_Recurso.IsPrimaryKey = True
				colvarPk_Recurso.IsForeignKey = False
				colvarPk_Recurso.IsReadOnly = False
				schema.Columns.Add(colvarPk_Recurso)

				Dim colvarDescricaoRecurso As New TableSchema.TableColumn(schema)
				colvarDescricaoRecurso.ColumnName = "DescricaoRecurso"
				colvarDescricaoRecurso.DataType = DbType.String
				colvarDescricaoRecurso.MaxLength = 0
				colvarDescricaoRecurso.AutoIncrement = False
				' Nullable string. DescricaoRecurso returns it as the record holds it, with no
				' substitution.
				colvarDescricaoRecurso.IsNullable = True
				colvarDescricaoRecurso.IsPrimaryKey = False
				colvarDescricaoRecurso.IsForeignKey = False
				colvarDescricaoRecurso.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoRecurso)

				BaseSchema = schema
				' Registered under the table name so the provider can resolve this schema by name.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_Recurso", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Recurso")> _
		Public Property Pk_Recurso() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Recurso)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Recurso, value)
			End Set
		End Property

		<XmlAttribute("DescricaoRecurso")> _
		Public Property DescricaoRecurso() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoRecurso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoRecurso, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_RecursoColumn() As TableSchema.TableColumn
			Get
				' Index 0 is the key and index 1 is the description, matching the Add order above.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoRecursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Present because a VB structure requires an instance member. The shared strings are
			''' the column names the properties use.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Recurso As String = "PK_Recurso"
			Public Shared DescricaoRecurso As String = "DescricaoRecurso"
		End Structure
#End Region
	End Class
End Namespace
