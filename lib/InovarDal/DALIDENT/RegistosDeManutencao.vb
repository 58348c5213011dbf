Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_RegistosDeManutencao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RegistosDeManutencao
		Inherits ActiveRecord(Of RegistosDeManutencao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record. The shared schema is ensured first so the defaults step has the
		''' column list to work from, and MarkNew then flags the instance as not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, no defaults are applied at all. When it is True,
		''' ForceDefaults is used instead of SetDefaults. In both cases the record is marked new.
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
		''' Loads an existing row by its primary key value. Defaults are set before the load, so
		''' values read by the load replace them.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the record whose column named columnName equals columnValue. Take the name from
		''' the Columns structure so the string matches a schema column.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property call this shared entry point, so the table
		''' description exists before any instance touches its columns.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access, so CreateQuery and the typed column properties
		''' work even before any instance has been constructed.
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
		''' Runs once per class, guarded by IsSchemaInitialized. The order in which columns are
		''' added fixes the indexes used by the typed column properties below, so a new column must
		''' be appended or those indexes updated.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Binds the table to the provider named SubSonicProviderIdentificacao. The schema
				' is registered under the same provider name at the end, and the two names must
				' stay in step.
				Dim schema As New TableSchema.Table("D_RegistosDeManutencao", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_RegistosDeManutencao As New TableSchema.TableColumn(schema)
				colvarPk_RegistosDeManutencao.ColumnName = "PK_RegistosDeManutencao"
				colvarPk_RegistosDeManutencao.DataType = DbType.Int32
				colvarPk_RegistosDeManutencao.MaxLength = 0
				' Marked auto-increment, so the database supplies the key value when a new row is
				' inserted.
				colvarPk_RegistosDeManutencao.AutoIncrement = True
				colvarPk_RegistosDeManutencao.IsNullable = False
				colvarPk_RegistosDeManutencao.IsPrimaryKey = True
				colvarPk_RegistosDeManutencao.IsForeignKey = False
				colvarPk_RegistosDeManutencao.IsReadOnly = False
				schema.Columns.Add(colvarPk_RegistosDeManutencao)

				Dim colvarAplicacao As New TableSchema.TableColumn(schema)
				colvarAplicacao.ColumnName = "Aplicacao"
				colvarAplicacao.DataType = DbType.String
				colvarAplicacao.MaxLength = 0
				colvarAplicacao.AutoIncrement = False
				colvarAplicacao.IsNullable = True
				colvarAplicacao.IsPrimaryKey = False
				colvarAplicacao.IsForeignKey = False
				colvarAplicacao.IsReadOnly = False
				schema.Columns.Add(colvarAplicacao)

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

				Dim colvarId_Tarefa As New TableSchema.TableColumn(schema)
				colvarId_Tarefa.ColumnName = "Id_Tarefa"
				colvarId_Tarefa.DataType = DbType.String
				colvarId_Tarefa.MaxLength = 0
				colvarId_Tarefa.AutoIncrement = False
				colvarId_Tarefa.IsNullable = True
				colvarId_Tarefa.IsPrimaryKey = False
				colvarId_Tarefa.IsForeignKey = False
				colvarId_Tarefa.IsReadOnly = False
				schema.Columns.Add(colvarId_Tarefa)

				' Publishes the finished schema as the shared base schema and registers it with
				' the provider under the table name, so lookups by that name resolve to this same
				' column list.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_RegistosDeManutencao", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new query over this table, built from the shared schema that Schema
		''' creates first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_RegistosDeManutencao")> _
		Public Property Pk_RegistosDeManutencao() As Integer
			Get
				' Goes through the name held in Columns rather than a literal, so the property and
				' the schema share one spelling.
				Return GetColumnValue(Of Integer)(Columns.Pk_RegistosDeManutencao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RegistosDeManutencao, value)
			End Set
		End Property

		<XmlAttribute("Aplicacao")> _
		Public Property Aplicacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Aplicacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Aplicacao, value)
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

		<XmlAttribute("Id_Tarefa")> _
		Public Property Id_Tarefa() As String
			Get
				Return GetColumnValue(Of String)(Columns.Id_Tarefa)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Id_Tarefa, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 must match the position at which the key column is added in GetTableSchema. The
		''' other typed column properties follow the same rule.
		''' </summary>
		Public Shared ReadOnly Property Pk_RegistosDeManutencaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AplicacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Id_TarefaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names as shared strings for GetColumnValue, SetColumnValue and
		''' LoadByParam. A Visual Basic structure must declare at least one instance member, which x
		''' provides.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' Keeps the uppercase PK prefix of the database column, unlike the property name, so
			''' it matches the ColumnName set in GetTableSchema.
			''' </summary>
			Public Shared Pk_RegistosDeManutencao As String = "PK_RegistosDeManutencao"
			Public Shared Aplicacao As String = "Aplicacao"
			Public Shared Descricao As String = "Descricao"
			Public Shared Id_Tarefa As String = "Id_Tarefa"
		End Structure
#End Region
	End Class
End Namespace
