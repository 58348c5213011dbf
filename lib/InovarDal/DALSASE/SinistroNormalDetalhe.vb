Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_SinistroNormalDetalhe table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SinistroNormalDetalhe
		Inherits ActiveRecord(Of SinistroNormalDetalhe)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The shared schema is built first so that SetDefaults works
		''' against known columns. MarkNew then flags the instance so that saving it inserts a row
		''' rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is True, ForceDefaults applies the database defaults. When it
		''' is False, no defaults are applied at all, because this path never calls InitSetDefaults.
		''' In both cases the record ends up marked new.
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
		''' Builds the schema, applies the defaults and then loads the row whose key equals keyID.
		''' Because the defaults come first, the loaded column values overwrite them.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Works like the key constructor, but selects the row by any column name and value. The
		''' names in the Columns structure, such as Columns.LocalTratamento, suit the columnName
		''' argument.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property pass through here, so the schema is built in
		''' only one place.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand when BaseSchema is still empty. This lets CreateQuery and
		''' the typed column accessors work before any instance has been constructed.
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
			' The IsSchemaInitialized guard limits this to one build; later calls reuse
			' BaseSchema. The order of the Add calls below fixes the indexes that the typed column
			' accessors depend on.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_SinistroNormalDetalhe", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_SinistroNormalDetalhe As New TableSchema.TableColumn(schema)
				colvarPk_SinistroNormalDetalhe.ColumnName = "PK_SinistroNormalDetalhe"
				colvarPk_SinistroNormalDetalhe.DataType = DbType.Int32
				colvarPk_SinistroNormalDetalhe.MaxLength = 0
				' The key is marked auto-increment and non-nullable, so the database supplies its
				' value on insert.
				colvarPk_SinistroNormalDetalhe.AutoIncrement = True
				colvarPk_SinistroNormalDetalhe.IsNullable = False
				colvarPk_SinistroNormalDetalhe.IsPrimaryKey = True
				colvarPk_SinistroNormalDetalhe.IsForeignKey = False
				colvarPk_SinistroNormalDetalhe.IsReadOnly = False
				schema.Columns.Add(colvarPk_SinistroNormalDetalhe)

				Dim colvarLocalTratamento As New TableSchema.TableColumn(schema)
				colvarLocalTratamento.ColumnName = "LocalTratamento"
				colvarLocalTratamento.DataType = DbType.String
				colvarLocalTratamento.MaxLength = 0
				colvarLocalTratamento.AutoIncrement = False
				colvarLocalTratamento.IsNullable = True
				colvarLocalTratamento.IsPrimaryKey = False
				colvarLocalTratamento.IsForeignKey = False
				colvarLocalTratamento.IsReadOnly = False
				schema.Columns.Add(colvarLocalTratamento)

				' Keeps the schema for this type and registers it with the SubSonicProviderSase
				' provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_SinistroNormalDetalhe", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_SinistroNormalDetalhe")> _
		Public Property Pk_SinistroNormalDetalhe() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_SinistroNormalDetalhe)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SinistroNormalDetalhe, value)
			End Set
		End Property

		<XmlAttribute("LocalTratamento")> _
		Public Property LocalTratamento() As String
			Get
				Return GetColumnValue(Of String)(Columns.LocalTratamento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.LocalTratamento, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the first column added in GetTableSchema. Reordering those Add calls would
		''' change what this returns.
		''' </summary>
		Public Shared ReadOnly Property Pk_SinistroNormalDetalheColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property LocalTratamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Maps property names to the stored column names; note that the key column is spelled with
		''' an upper-case PK_ prefix. A VB Structure must declare at least one instance member,
		''' which the Integer field provides.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_SinistroNormalDetalhe As String = "PK_SinistroNormalDetalhe"
			Public Shared LocalTratamento As String = "LocalTratamento"
		End Structure
#End Region
	End Class
End Namespace
