Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_SituacaoMatricula table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SituacaoMatricula
		Inherits ActiveRecord(Of SituacaoMatricula)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema first, because SetDefaults and MarkNew both work against the
		''' table definition. It then applies the column defaults and flags the instance as a new,
		''' not-yet-stored row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When False, no defaults are applied at all and every column starts empty. When True,
		''' ForceDefaults runs in place of the usual SetDefaults. In both cases the record is marked
		''' new.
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
		''' Fills the record from the row whose primary key equals keyID. Unlike the two
		''' constructors above, it never calls MarkNew, so the instance's state is whatever
		''' LoadByKey leaves.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must be a database column name such as Columns.Descricao, not a property
		''' name. Only the first matching row can populate this single record.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor can call this cheaply, because GetTableSchema does its work only on
		''' the first call.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily, so shared members like CreateQuery and the typed column
		''' accessors work before any instance has been constructed.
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
			' The IsSchemaInitialized guard makes this block run once per class. Later calls reuse
			' the stored BaseSchema.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_SituacaoMatricula", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in the order PK_SituacaoMatricula, Abreviatura, Descricao. The
				' typed column accessors below read them back by position 0, 1 and 2, so
				' reordering these blocks silently changes what those accessors return.
				Dim colvarPk_SituacaoMatricula As New TableSchema.TableColumn(schema)
				colvarPk_SituacaoMatricula.ColumnName = "PK_SituacaoMatricula"
				colvarPk_SituacaoMatricula.DataType = DbType.Int32
				colvarPk_SituacaoMatricula.MaxLength = 0
				colvarPk_SituacaoMatricula.AutoIncrement = True
				colvarPk_SituacaoMatricula.IsNullable = False
				colvarPk_SituacaoMatricula.IsPrimaryKey = True
				colvarPk_SituacaoMatricula.IsForeignKey = False
				colvarPk_SituacaoMatricula.IsReadOnly = False
				schema.Columns.Add(colvarPk_SituacaoMatricula)

				Dim colvarAbreviatura As New TableSchema.TableColumn(schema)
				colvarAbreviatura.ColumnName = "Abreviatura"
				colvarAbreviatura.DataType = DbType.String
				colvarAbreviatura.MaxLength = 0
				colvarAbreviatura.AutoIncrement = False
				colvarAbreviatura.IsNullable = True
				colvarAbreviatura.IsPrimaryKey = False
				colvarAbreviatura.IsForeignKey = False
				colvarAbreviatura.IsReadOnly = False
				schema.Columns.Add(colvarAbreviatura)

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				' The schema is kept in two places: on the class for local access, and in the
				' named provider's registry under the same table name used when constructing it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("D_SituacaoMatricula", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new Query bound to this table's schema, so conditions added to one
		''' query do not leak into another.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Reads and writes go through the string in Columns, which carries the column's upper-case
		''' PK_ prefix, while the property itself is spelled Pk_.
		''' </summary>
		<XmlAttribute("Pk_SituacaoMatricula")> _
		Public Property Pk_SituacaoMatricula() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_SituacaoMatricula)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SituacaoMatricula, value)
			End Set
		End Property

		<XmlAttribute("Abreviatura")> _
		Public Property Abreviatura() As String
			Get
				Return GetColumnValue(Of String)(Columns.Abreviatura)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Abreviatura, value)
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Returns the column at index 0 of the schema. This depends on the key column being added
		''' first in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_SituacaoMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AbreviaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' VB requires a Structure to declare at least one instance member, which is the only role
		''' of x. The shared strings are the database column names passed to GetColumnValue,
		''' SetColumnValue and LoadByParam.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_SituacaoMatricula As String = "PK_SituacaoMatricula"
			Public Shared Abreviatura As String = "Abreviatura"
			Public Shared Descricao As String = "Descricao"
		End Structure
#End Region
	End Class
End Namespace
