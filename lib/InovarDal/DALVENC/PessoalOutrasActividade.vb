Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalOutrasActividades table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalOutrasActividade
		Inherits ActiveRecord(Of PessoalOutrasActividade)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record: the shared schema is created if needed, SetDefaults fills the
		''' class defaults, and MarkNew flags the instance so a later save inserts rather than
		''' updates.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless form, this never runs SetDefaults. With useDatabaseDefaults
		''' False every column starts unset, and with True only ForceDefaults is applied.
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
		''' Loads an existing row by its primary key value. MarkNew is not called here, so the
		''' instance stands for the stored row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose columnName equals columnValue. The name should be one of the Columns
		''' strings so that it matches a ColumnName registered in GetTableSchema.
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
		''' Builds the schema on first use, so CreateQuery and the typed column accessors work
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

		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("PessoalOutrasActividades", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarNomeacao As New TableSchema.TableColumn(schema)
				colvarNomeacao.ColumnName = "Nomeacao"
				colvarNomeacao.DataType = DbType.String
				colvarNomeacao.MaxLength = 0
				colvarNomeacao.AutoIncrement = False
				colvarNomeacao.IsNullable = True
				colvarNomeacao.IsPrimaryKey = False
				colvarNomeacao.IsForeignKey = False
				colvarNomeacao.IsReadOnly = False
				schema.Columns.Add(colvarNomeacao)

				' Added second, so Pk_PessoalOutrasActividadeColumn reads index 1, and reordering
				' these Add calls shifts the typed accessors. AutoIncrement leaves the key value
				' to the database on insert.
				Dim colvarPk_PessoalOutrasActividade As New TableSchema.TableColumn(schema)
				colvarPk_PessoalOutrasActividade.ColumnName = "PK_PessoalOutrasActividade"
				colvarPk_PessoalOutrasActividade.DataType = DbType.Int32
				colvarPk_PessoalOutrasActividade.MaxLength = 0
				colvarPk_PessoalOutrasActividade.AutoIncrement = True
				colvarPk_PessoalOutrasActividade.IsNullable = False
				colvarPk_PessoalOutrasActividade.IsPrimaryKey = True
				colvarPk_PessoalOutrasActividade.IsForeignKey = False
				colvarPk_PessoalOutrasActividade.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalOutrasActividade)

				BaseSchema = schema
				' Registering the schema under the table name lets the named provider resolve this
				' table to the same schema object used here.
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("PessoalOutrasActividades", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Nomeacao")> _
		Public Property Nomeacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nomeacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nomeacao, value)
			End Set
		End Property

		''' <summary>
		''' The XML attribute is spelled Pk_ while Columns holds the database spelling PK_, so the
		''' XML name and the SQL name differ only in case.
		''' </summary>
		<XmlAttribute("Pk_PessoalOutrasActividade")> _
		Public Property Pk_PessoalOutrasActividade() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalOutrasActividade)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalOutrasActividade, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property NomeacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_PessoalOutrasActividadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, so this field
			''' exists only to let the Shared name constants compile.
			''' </summary>
			Dim x As Integer
			Public Shared Nomeacao As String = "Nomeacao"
			Public Shared Pk_PessoalOutrasActividade As String = "PK_PessoalOutrasActividade"
		End Structure
#End Region
	End Class
End Namespace
