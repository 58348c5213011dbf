Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_SinistroLocalAcindente table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SinistroLocalAcindente
		Inherits ActiveRecord(Of SinistroLocalAcindente)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved record: the schema is ensured, SetDefaults is applied, and
		''' MarkNew is called last.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is never called on this path. ForceDefaults runs only when
		''' useDatabaseDefaults is True.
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
		''' Loads an existing row by primary key value. MarkNew is not called here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be one of the Columns values so that it matches the registered schema.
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
		''' Builds the schema on demand when BaseSchema is still Nothing.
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
		''' Built once under the IsSchemaInitialized guard. The key column is spelled
		''' "PK_SinistroLocalAcindente" and the data column "LocalAcidente"; each spelling must be
		''' matched exactly by the Columns structure.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_SinistroLocalAcindente", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_SinistroLocalAcindente As New TableSchema.TableColumn(schema)
				colvarPk_SinistroLocalAcindente.ColumnName = "PK_SinistroLocalAcindente"
				colvarPk_SinistroLocalAcindente.DataType = DbType.Int32
				colvarPk_SinistroLocalAcindente.MaxLength = 0
				colvarPk_SinistroLocalAcindente.AutoIncrement = True
				colvarPk_SinistroLocalAcindente.IsNullable = False
				colvarPk_SinistroLocalAcindente.IsPrimaryKey = True
				colvarPk_SinistroLocalAcindente.IsForeignKey = False
				colvarPk_SinistroLocalAcindente.IsReadOnly = False
				schema.Columns.Add(colvarPk_SinistroLocalAcindente)

				Dim colvarLocalAcidente As New TableSchema.TableColumn(schema)
				colvarLocalAcidente.ColumnName = "LocalAcidente"
				colvarLocalAcidente.DataType = DbType.String
				colvarLocalAcidente.MaxLength = 0
				colvarLocalAcidente.AutoIncrement = False
				colvarLocalAcidente.IsNullable = True
				colvarLocalAcidente.IsPrimaryKey = False
				colvarLocalAcidente.IsForeignKey = False
				colvarLocalAcidente.IsReadOnly = False
				schema.Columns.Add(colvarLocalAcidente)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_SinistroLocalAcindente", schema)
			End If
		End Sub

		''' <summary>
		''' Going through Schema means the schema is built before the query is created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Non-nullable, auto-increment key, read as a plain Integer.
		''' </summary>
		<XmlAttribute("Pk_SinistroLocalAcindente")> _
		Public Property Pk_SinistroLocalAcindente() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_SinistroLocalAcindente)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SinistroLocalAcindente, value)
			End Set
		End Property

		''' <summary>
		''' String column with no null substitute or HasValue companion.
		''' </summary>
		<XmlAttribute("LocalAcidente")> _
		Public Property LocalAcidente() As String
			Get
				Return GetColumnValue(Of String)(Columns.LocalAcidente)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.LocalAcidente, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 must remain the key column added first.
		''' </summary>
		Public Shared ReadOnly Property Pk_SinistroLocalAcindenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property LocalAcidenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each value must equal a ColumnName in GetTableSchema. The field x satisfies the rule
		''' that a Visual Basic Structure needs an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_SinistroLocalAcindente As String = "PK_SinistroLocalAcindente"
			Public Shared LocalAcidente As String = "LocalAcidente"
		End Structure
#End Region
	End Class
End Namespace
