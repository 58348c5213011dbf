Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_CursosENES table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CursosENE
		Inherits ActiveRecord(Of CursosENE)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a record for a new row: it makes sure the table schema exists, applies the
		''' schema's column defaults, then calls MarkNew so a later save inserts rather than
		''' updates.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. When useDatabaseDefaults is True, ForceDefaults fills the columns
		''' instead; when False, no defaulting step runs before MarkNew.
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
		''' Loads an existing row by primary key. MarkNew is not called, so the record's state comes
		''' from the load rather than being marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column match, for example (Columns.Fk_Curso, 7); columnName is a database
		''' column name such as those held in Columns.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the schema exists before any column value is read
		''' or set.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily when a shared member is used before any instance has been
		''' constructed.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The guard stops the schema from being built and registered again each time a record
			' is constructed.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_CursosENES", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_CursoENES As New TableSchema.TableColumn(schema)
				colvarPk_CursoENES.ColumnName = "PK_CursoENES"
				colvarPk_CursoENES.DataType = DbType.Int32
				colvarPk_CursoENES.MaxLength = 0
				colvarPk_CursoENES.AutoIncrement = True
				colvarPk_CursoENES.IsNullable = False
				colvarPk_CursoENES.IsPrimaryKey = True
				colvarPk_CursoENES.IsForeignKey = False
				colvarPk_CursoENES.IsReadOnly = False
				schema.Columns.Add(colvarPk_CursoENES)

				Dim colvarCodigoENES As New TableSchema.TableColumn(schema)
				colvarCodigoENES.ColumnName = "CodigoENES"
				colvarCodigoENES.DataType = DbType.String
				colvarCodigoENES.MaxLength = 50
				colvarCodigoENES.AutoIncrement = False
				colvarCodigoENES.IsNullable = True
				colvarCodigoENES.IsPrimaryKey = False
				colvarCodigoENES.IsForeignKey = False
				colvarCodigoENES.IsReadOnly = False
				schema.Columns.Add(colvarCodigoENES)

				Dim colvarFk_Curso As New TableSchema.TableColumn(schema)
				colvarFk_Curso.ColumnName = "FK_Curso"
				colvarFk_Curso.DataType = DbType.Int32
				colvarFk_Curso.MaxLength = 0
				colvarFk_Curso.AutoIncrement = False
				colvarFk_Curso.IsNullable = True
				colvarFk_Curso.IsPrimaryKey = False
				colvarFk_Curso.IsForeignKey = True
				colvarFk_Curso.IsReadOnly = False
				' Links FK_Curso to C_Curso; because the column is nullable, a row may have no
				' course.
				colvarFk_Curso.ForeignKeyTableName = "C_Curso"
				schema.Columns.Add(colvarFk_Curso)

				' Registering the schema with the provider under the table name lets
				' provider-level queries resolve "D_CursosENES" to these three columns.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_CursosENES", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_CursoENES")> _
		Public Property Pk_CursoENES() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_CursoENES)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CursoENES, value)
			End Set
		End Property

		<XmlAttribute("CodigoENES")> _
		Public Property CodigoENES() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoENES)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoENES, value)
			End Set
		End Property

		<XmlAttribute("Fk_Curso")> _
		Public Property Fk_Curso() As Integer
			Get
				' A database NULL reads as 0, so 0 cannot be told apart from a missing course; use
				' Fk_CursoHasValue for that. XML serialization also goes through this getter, so
				' NULL is written as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Curso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_CursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores NULL. Setting True stores 0 only when the column is NULL,
				' so an existing value such as 12 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				If Not value Then
					SetColumnValue(Columns.Fk_Curso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Curso, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_CursoENESColumn() As TableSchema.TableColumn
			Get
				' Each index follows the order of the Add calls in GetTableSchema; reordering
				' those calls changes which column each accessor returns.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoENESColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure needs at least one instance member, and this field is it.
			''' The shared strings are the exact database column names the properties use.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_CursoENES As String = "PK_CursoENES"
			Public Shared CodigoENES As String = "CodigoENES"
			Public Shared Fk_Curso As String = "FK_Curso"
		End Structure
#End Region
	End Class
End Namespace
