Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_HabilitacaoPrimario table.
	''' </summary>
	<Serializable()> _
	Public Partial Class HabilitacaoPrimario
		Inherits ActiveRecord(Of HabilitacaoPrimario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema before anything else, because the defaults step and every
		''' column read look columns up by name in it; MarkNew then flags the blank record so a save
		''' inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False no defaults are applied at all, unlike the parameterless
		''' constructor; with True, ForceDefaults runs in place of SetDefaults.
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
		''' Fills the record by primary key; unlike the blank constructors it does not call MarkNew,
		''' so the record's state comes from LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be one of the Columns strings, which carry the database spelling
		''' "PK_…" rather than the property spelling.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared and cheap to repeat: GetTableSchema does real work only on the first call for
		''' this type.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Rebuilds on demand when BaseSchema is empty, so CreateQuery and the typed column work
		''' before any instance exists.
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
		''' Describes D_HabilitacaoPrimario as a single identity key column on the
		''' SubSonicProviderIdentificacao provider, keeps it in BaseSchema and registers it with
		''' that provider under the table name.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_HabilitacaoPrimario", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_HabilitacaoPrimario As New TableSchema.TableColumn(schema)
				colvarPk_HabilitacaoPrimario.ColumnName = "PK_HabilitacaoPrimario"
				colvarPk_HabilitacaoPrimario.DataType = DbType.Int32
				colvarPk_HabilitacaoPrimario.MaxLength = 0
				' The database generates this key on insert.
				colvarPk_HabilitacaoPrimario.AutoIncrement = True
				colvarPk_HabilitacaoPrimario.IsNullable = False
				colvarPk_HabilitacaoPrimario.IsPrimaryKey = True
				colvarPk_HabilitacaoPrimario.IsForeignKey = False
				colvarPk_HabilitacaoPrimario.IsReadOnly = False
				schema.Columns.Add(colvarPk_HabilitacaoPrimario)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_HabilitacaoPrimario", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' Uses Schema rather than BaseSchema so the query is never built over an empty
			' description.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_HabilitacaoPrimario")> _
		Public Property Pk_HabilitacaoPrimario() As Integer
			Get
				' The column is non-nullable, so it is read as a plain Integer with no null
				' fallback.
				Return GetColumnValue(Of Integer)(Columns.Pk_HabilitacaoPrimario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_HabilitacaoPrimario, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_HabilitacaoPrimarioColumn() As TableSchema.TableColumn
			Get
				' Index 0 is correct only while the key stays the first column added in
				' GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A VB structure must declare at least one instance member; x exists only for that,
			''' and the shared strings are what the property accessors pass as column names.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_HabilitacaoPrimario As String = "PK_HabilitacaoPrimario"
		End Structure
#End Region
	End Class
End Namespace
