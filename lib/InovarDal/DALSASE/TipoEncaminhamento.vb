Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_TipoEncaminhamento table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TipoEncaminhamento
		Inherits ActiveRecord(Of TipoEncaminhamento)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built before SetDefaults, and MarkNew causes
		''' the next save to insert a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True forces the database defaults. False sets no defaults at all, because
		''' InitSetDefaults is never called here. The record is marked new in both cases.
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
		''' Sets the defaults and then loads the row with key keyID. The loaded values replace the
		''' defaults.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column and value, for example Columns.DescricaoEncaminhamento with the text
		''' to match.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Central trigger for building the schema, reached from every constructor and from the
		''' Schema property.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily when BaseSchema is empty, so CreateQuery and the typed column
		''' accessors work without an instance.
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
			' Builds the definition only once per type. The key is added first and
			' DescricaoEncaminhamento second, which matches indexes 0 and 1 below.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_TipoEncaminhamento", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_TipoEncaminhamento As New TableSchema.TableColumn(schema)
				colvarPk_TipoEncaminhamento.ColumnName = "PK_TipoEncaminhamento"
				colvarPk_TipoEncaminhamento.DataType = DbType.Int32
				colvarPk_TipoEncaminhamento.MaxLength = 0
				' The key is auto-increment and non-nullable, so its value comes from the database
				' on insert.
				colvarPk_TipoEncaminhamento.AutoIncrement = True
				colvarPk_TipoEncaminhamento.IsNullable = False
				colvarPk_TipoEncaminhamento.IsPrimaryKey = True
				colvarPk_TipoEncaminhamento.IsForeignKey = False
				colvarPk_TipoEncaminhamento.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoEncaminhamento)

				Dim colvarDescricaoEncaminhamento As New TableSchema.TableColumn(schema)
				colvarDescricaoEncaminhamento.ColumnName = "DescricaoEncaminhamento"
				colvarDescricaoEncaminhamento.DataType = DbType.String
				colvarDescricaoEncaminhamento.MaxLength = 0
				colvarDescricaoEncaminhamento.AutoIncrement = False
				colvarDescricaoEncaminhamento.IsNullable = True
				colvarDescricaoEncaminhamento.IsPrimaryKey = False
				colvarDescricaoEncaminhamento.IsForeignKey = False
				colvarDescricaoEncaminhamento.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoEncaminhamento)

				' Caches the schema and registers it with the SubSonicProviderSase provider under
				' S_TipoEncaminhamento.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_TipoEncaminhamento", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to S_TipoEncaminhamento, obtaining the schema through the Schema
		''' property so that it exists first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_TipoEncaminhamento")> _
		Public Property Pk_TipoEncaminhamento() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TipoEncaminhamento)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoEncaminhamento, value)
			End Set
		End Property

		<XmlAttribute("DescricaoEncaminhamento")> _
		Public Property DescricaoEncaminhamento() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoEncaminhamento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoEncaminhamento, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the key column and index 1 is DescricaoEncaminhamento. Reordering the Add
		''' calls in GetTableSchema would change these.
		''' </summary>
		Public Shared ReadOnly Property Pk_TipoEncaminhamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoEncaminhamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the stored column names, including the upper-case PK_ spelling of the key. The
		''' Integer instance field meets the VB rule that a Structure must declare at least one
		''' instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_TipoEncaminhamento As String = "PK_TipoEncaminhamento"
			Public Shared DescricaoEncaminhamento As String = "DescricaoEncaminhamento"
		End Structure
#End Region
	End Class
End Namespace
