Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_ParametroAvaliacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ParametroAvaliacao
		Inherits ActiveRecord(Of ParametroAvaliacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema, applies defaults and then marks the record new, so that a save
		''' inserts it. The schema must exist first because the defaults are applied to its columns.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips InitSetDefaults. With True, the database defaults are forced; with False, nothing
		''' is applied before MarkNew.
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
		''' Loads an existing row by its PK_ParametroAvaliacao value and leaves the record unmarked
		''' as new, so a save updates that row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be a name from the Columns structure so that it matches the Parametro
		''' or key column defined below.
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
		''' Triggers schema construction on first use if no constructor has run yet.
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
		''' Defines only two columns: the auto-incremented key at index 0 and the nullable string
		''' Parametro at index 1. The guard makes the body run once; the result is stored in
		''' BaseSchema and registered under C_ParametroAvaliacao with the same provider used to
		''' create it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("C_ParametroAvaliacao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ParametroAvaliacao As New TableSchema.TableColumn(schema)
				colvarPk_ParametroAvaliacao.ColumnName = "PK_ParametroAvaliacao"
				colvarPk_ParametroAvaliacao.DataType = DbType.Int32
				colvarPk_ParametroAvaliacao.MaxLength = 0
				colvarPk_ParametroAvaliacao.AutoIncrement = True
				colvarPk_ParametroAvaliacao.IsNullable = False
				colvarPk_ParametroAvaliacao.IsPrimaryKey = True
				colvarPk_ParametroAvaliacao.IsForeignKey = False
				colvarPk_ParametroAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_ParametroAvaliacao)

				Dim colvarParametro As New TableSchema.TableColumn(schema)
				colvarParametro.ColumnName = "Parametro"
				colvarParametro.DataType = DbType.String
				colvarParametro.MaxLength = 0
				colvarParametro.AutoIncrement = False
				colvarParametro.IsNullable = True
				colvarParametro.IsPrimaryKey = False
				colvarParametro.IsForeignKey = False
				colvarParametro.IsReadOnly = False
				schema.Columns.Add(colvarParametro)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("C_ParametroAvaliacao", schema)
			End If
		End Sub

		''' <summary>
		''' Uses the Schema property so the table description is built before the query object is
		''' created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ParametroAvaliacao")> _
		Public Property Pk_ParametroAvaliacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ParametroAvaliacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ParametroAvaliacao, value)
			End Set
		End Property

		''' <summary>
		''' Unlike the nullable integer properties in this namespace, no substitute value is applied
		''' here, and there is no HasValue companion.
		''' </summary>
		<XmlAttribute("Parametro")> _
		Public Property Parametro() As String
			Get
				Return GetColumnValue(Of String)(Columns.Parametro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Parametro, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes 0 and 1 depend on the order in which the columns were added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ParametroAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ParametroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each name must match a ColumnName value set in GetTableSchema. The x field exists only
		''' because a Visual Basic structure needs an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ParametroAvaliacao As String = "PK_ParametroAvaliacao"
			Public Shared Parametro As String = "Parametro"
		End Structure
#End Region
	End Class
End Namespace
