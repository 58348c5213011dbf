Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_SinistroAcompanhamentoAluno table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SinistroAcompanhamentoAluno
		Inherits ActiveRecord(Of SinistroAcompanhamentoAluno)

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
		''' columnName should be a Columns value such as "AcompanhamentoAluno" so that it matches
		''' the registered schema.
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
		''' Builds the schema on demand when BaseSchema is still Nothing, so static use works before
		''' any instance exists.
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
		''' Builds the two-column description once, guarded by IsSchemaInitialized, and registers it
		''' with SubSonicProviderSase. The add order fixes indexes 0 and 1, which the typed column
		''' accessors rely on.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_SinistroAcompanhamentoAluno", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_SinistroAcompanhamentoAluno As New TableSchema.TableColumn(schema)
				colvarPk_SinistroAcompanhamentoAluno.ColumnName = "PK_SinistroAcompanhamentoAluno"
				colvarPk_SinistroAcompanhamentoAluno.DataType = DbType.Int32
				colvarPk_SinistroAcompanhamentoAluno.MaxLength = 0
				colvarPk_SinistroAcompanhamentoAluno.AutoIncrement = True
				colvarPk_SinistroAcompanhamentoAluno.IsNullable = False
				colvarPk_SinistroAcompanhamentoAluno.IsPrimaryKey = True
				colvarPk_SinistroAcompanhamentoAluno.IsForeignKey = False
				colvarPk_SinistroAcompanhamentoAluno.IsReadOnly = False
				schema.Columns.Add(colvarPk_SinistroAcompanhamentoAluno)

				Dim colvarAcompanhamentoAluno As New TableSchema.TableColumn(schema)
				colvarAcompanhamentoAluno.ColumnName = "AcompanhamentoAluno"
				colvarAcompanhamentoAluno.DataType = DbType.String
				colvarAcompanhamentoAluno.MaxLength = 0
				colvarAcompanhamentoAluno.AutoIncrement = False
				colvarAcompanhamentoAluno.IsNullable = True
				colvarAcompanhamentoAluno.IsPrimaryKey = False
				colvarAcompanhamentoAluno.IsForeignKey = False
				colvarAcompanhamentoAluno.IsReadOnly = False
				schema.Columns.Add(colvarAcompanhamentoAluno)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_SinistroAcompanhamentoAluno", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Non-nullable, auto-increment key, read as a plain Integer with no null handling.
		''' </summary>
		<XmlAttribute("Pk_SinistroAcompanhamentoAluno")> _
		Public Property Pk_SinistroAcompanhamentoAluno() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_SinistroAcompanhamentoAluno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SinistroAcompanhamentoAluno, value)
			End Set
		End Property

		''' <summary>
		''' String column with no HasValue companion and no null substitute.
		''' </summary>
		<XmlAttribute("AcompanhamentoAluno")> _
		Public Property AcompanhamentoAluno() As String
			Get
				Return GetColumnValue(Of String)(Columns.AcompanhamentoAluno)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AcompanhamentoAluno, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 must remain the primary key added first in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_SinistroAcompanhamentoAlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AcompanhamentoAlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each value must equal a ColumnName in GetTableSchema. The instance field x exists
		''' because a Visual Basic Structure needs at least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_SinistroAcompanhamentoAluno As String = "PK_SinistroAcompanhamentoAluno"
			Public Shared AcompanhamentoAluno As String = "AcompanhamentoAluno"
		End Structure
#End Region
	End Class
End Namespace
