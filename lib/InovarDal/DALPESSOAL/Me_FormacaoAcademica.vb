Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_FormacaoAcademica table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_FormacaoAcademica
		Inherits ActiveRecord(Of Me_FormacaoAcademica)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Prepares a new, unsaved row. The schema is built first, then defaults are set, then the
		''' record is marked new, because defaults and the new-state flag both rely on the column
		''' definitions.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This is the only constructor that skips InitSetDefaults. True applies defaults through
		''' ForceDefaults, while False leaves the columns without any default, and the record is
		''' still marked new either way.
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
		''' Fetches the row whose PK_FormacaoAcademica equals keyID. The record is not marked new,
		''' so it is treated as an existing row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fetches a row by matching one column. Pass a name from the Columns structure, such as
		''' Columns.CodFormacao, so the spelling matches the database column.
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
		''' If BaseSchema has not been set yet, this property builds it first. That lets the shared
		''' members be used without creating an instance.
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
			' The table is defined once per type. Later calls skip the whole block and reuse the
			' stored schema.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ME_FormacaoAcademica", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarCodFormacao As New TableSchema.TableColumn(schema)
				colvarCodFormacao.ColumnName = "CodFormacao"
				colvarCodFormacao.DataType = DbType.String
				colvarCodFormacao.MaxLength = 0
				colvarCodFormacao.AutoIncrement = False
				colvarCodFormacao.IsNullable = True
				colvarCodFormacao.IsPrimaryKey = False
				colvarCodFormacao.IsForeignKey = False
				colvarCodFormacao.IsReadOnly = False
				schema.Columns.Add(colvarCodFormacao)

				' In this table the key column is added second, between CodFormacao and
				' FormacaoAcademica. It is auto-increment and not nullable.
				Dim colvarPk_FormacaoAcademica As New TableSchema.TableColumn(schema)
				colvarPk_FormacaoAcademica.ColumnName = "PK_FormacaoAcademica"
				colvarPk_FormacaoAcademica.DataType = DbType.Int32
				colvarPk_FormacaoAcademica.MaxLength = 0
				colvarPk_FormacaoAcademica.AutoIncrement = True
				colvarPk_FormacaoAcademica.IsNullable = False
				colvarPk_FormacaoAcademica.IsPrimaryKey = True
				colvarPk_FormacaoAcademica.IsForeignKey = False
				colvarPk_FormacaoAcademica.IsReadOnly = False
				schema.Columns.Add(colvarPk_FormacaoAcademica)

				Dim colvarFormacaoAcademica As New TableSchema.TableColumn(schema)
				colvarFormacaoAcademica.ColumnName = "FormacaoAcademica"
				colvarFormacaoAcademica.DataType = DbType.String
				colvarFormacaoAcademica.MaxLength = 0
				colvarFormacaoAcademica.AutoIncrement = False
				colvarFormacaoAcademica.IsNullable = True
				colvarFormacaoAcademica.IsPrimaryKey = False
				colvarFormacaoAcademica.IsForeignKey = False
				colvarFormacaoAcademica.IsReadOnly = False
				schema.Columns.Add(colvarFormacaoAcademica)

				' Setting BaseSchema and registering with the "SubSonicProviderPessoal" provider
				' both use the same schema object, so the record class and the provider agree on
				' the columns.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ME_FormacaoAcademica", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a query against this table's schema. Reading Schema here creates the table
		''' definition if nothing has done so yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("CodFormacao")> _
		Public Property CodFormacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodFormacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodFormacao, value)
			End Set
		End Property

		''' <summary>
		''' The XML attribute uses the property spelling "Pk_FormacaoAcademica", which differs in
		''' case from the database column "PK_FormacaoAcademica" stored in the Columns structure.
		''' </summary>
		<XmlAttribute("Pk_FormacaoAcademica")> _
		Public Property Pk_FormacaoAcademica() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FormacaoAcademica)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FormacaoAcademica, value)
			End Set
		End Property

		<XmlAttribute("FormacaoAcademica")> _
		Public Property FormacaoAcademica() As String
			Get
				Return GetColumnValue(Of String)(Columns.FormacaoAcademica)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FormacaoAcademica, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property CodFormacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 matches the key being the second column added in GetTableSchema. These
		''' positional accessors break if the order of the Columns.Add calls changes.
		''' </summary>
		Public Shared ReadOnly Property Pk_FormacaoAcademicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property FormacaoAcademicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These shared strings are the database column names used by the property accessors. The
		''' otherwise unused field x satisfies the language rule that a structure needs an instance
		''' member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared CodFormacao As String = "CodFormacao"
			Public Shared Pk_FormacaoAcademica As String = "PK_FormacaoAcademica"
			Public Shared FormacaoAcademica As String = "FormacaoAcademica"
		End Structure
#End Region
	End Class
End Namespace
