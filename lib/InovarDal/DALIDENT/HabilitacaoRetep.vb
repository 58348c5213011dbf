Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_HabilitacaoRetep table.
	''' </summary>
	<Serializable()> _
	Public Partial Class HabilitacaoRetep
		Inherits ActiveRecord(Of HabilitacaoRetep)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Order matters: the schema must exist before defaults are set, and MarkNew afterwards
		''' makes the blank record save as an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False no defaults are applied; when True, ForceDefaults
		''' replaces the usual SetDefaults step.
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
		''' Loads by primary key and leaves out MarkNew, so the record's state comes from the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must match a database column name; the Columns strings give the exact
		''' spelling.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Wrapper so constructors can ensure the schema; repeat calls do nothing once it is
		''' initialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the schema so shared callers work before any record is made.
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
		''' Describes D_HabilitacaoRetep as one identity key column on the
		''' SubSonicProviderIdentificacao provider in dbo, keeps it in BaseSchema and registers it
		''' under the table name.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_HabilitacaoRetep", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_HabilitacaoRetep As New TableSchema.TableColumn(schema)
				colvarPk_HabilitacaoRetep.ColumnName = "PK_HabilitacaoRetep"
				colvarPk_HabilitacaoRetep.DataType = DbType.Int32
				colvarPk_HabilitacaoRetep.MaxLength = 0
				' The database assigns this key on insert.
				colvarPk_HabilitacaoRetep.AutoIncrement = True
				colvarPk_HabilitacaoRetep.IsNullable = False
				colvarPk_HabilitacaoRetep.IsPrimaryKey = True
				colvarPk_HabilitacaoRetep.IsForeignKey = False
				colvarPk_HabilitacaoRetep.IsReadOnly = False
				schema.Columns.Add(colvarPk_HabilitacaoRetep)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_HabilitacaoRetep", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' Goes through Schema so the query never sees an empty description.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_HabilitacaoRetep")> _
		Public Property Pk_HabilitacaoRetep() As Integer
			Get
				' Key is non-nullable, so no null fallback is needed.
				Return GetColumnValue(Of Integer)(Columns.Pk_HabilitacaoRetep)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_HabilitacaoRetep, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_HabilitacaoRetepColumn() As TableSchema.TableColumn
			Get
				' Index 0 depends on the key being the first column added.
				Return Schema.Columns(0)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' x exists because a VB structure needs an instance member; the shared strings hold
			''' the database column names.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_HabilitacaoRetep As String = "PK_HabilitacaoRetep"
		End Structure
#End Region
	End Class
End Namespace
