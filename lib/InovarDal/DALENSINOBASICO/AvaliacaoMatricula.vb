Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_AvaliacaoMatricula table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AvaliacaoMatricula
		Inherits ActiveRecord(Of AvaliacaoMatricula)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new unsaved row: the schema is built first, then defaults are applied, then
		''' MarkNew makes a later save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, defaults are skipped entirely. With True, ForceDefaults runs instead of
		''' SetDefaults before the row is marked new.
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
		''' Loads the row whose PK_AvaliacaoMatricula equals keyID. MarkNew is not called here, so
		''' the row's new or loaded state is left to LoadByKey.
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
		''' Builds the schema on first use while BaseSchema is still Nothing, so CreateQuery and the
		''' column accessors work without an instance.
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
		''' Describes a two-column table and registers it with the SubSonicProviderEnsinoBasico
		''' provider, only when IsSchemaInitialized is false. The add order gives the key index 0
		''' and Avaliacao index 1 for the typed accessors.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_AvaliacaoMatricula", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_AvaliacaoMatricula As New TableSchema.TableColumn(schema)
				colvarPk_AvaliacaoMatricula.ColumnName = "PK_AvaliacaoMatricula"
				colvarPk_AvaliacaoMatricula.DataType = DbType.Int32
				colvarPk_AvaliacaoMatricula.MaxLength = 0
				colvarPk_AvaliacaoMatricula.AutoIncrement = True
				colvarPk_AvaliacaoMatricula.IsNullable = False
				colvarPk_AvaliacaoMatricula.IsPrimaryKey = True
				colvarPk_AvaliacaoMatricula.IsForeignKey = False
				colvarPk_AvaliacaoMatricula.IsReadOnly = False
				schema.Columns.Add(colvarPk_AvaliacaoMatricula)

				Dim colvarAvaliacao As New TableSchema.TableColumn(schema)
				colvarAvaliacao.ColumnName = "Avaliacao"
				colvarAvaliacao.DataType = DbType.String
				colvarAvaliacao.MaxLength = 0
				colvarAvaliacao.AutoIncrement = False
				colvarAvaliacao.IsNullable = True
				colvarAvaliacao.IsPrimaryKey = False
				colvarAvaliacao.IsForeignKey = False
				colvarAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarAvaliacao)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_AvaliacaoMatricula", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer because the column is non-nullable and
		''' auto-incremented.
		''' </summary>
		<XmlAttribute("Pk_AvaliacaoMatricula")> _
		Public Property Pk_AvaliacaoMatricula() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_AvaliacaoMatricula)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AvaliacaoMatricula, value)
			End Set
		End Property

		''' <summary>
		''' A nullable string column with no sentinel and no HasValue companion; the value from
		''' GetColumnValue is returned as is.
		''' </summary>
		<XmlAttribute("Avaliacao")> _
		Public Property Avaliacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Avaliacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Avaliacao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_AvaliacaoMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column names as they are stored in the table. The x field meets the Visual
		''' Basic rule that a structure declare at least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_AvaliacaoMatricula As String = "PK_AvaliacaoMatricula"
			Public Shared Avaliacao As String = "Avaliacao"
		End Structure
#End Region
	End Class
End Namespace
