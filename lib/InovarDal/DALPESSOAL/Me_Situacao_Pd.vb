Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_Situacao_PD table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_Situacao_Pd
		Inherits ActiveRecord(Of Me_Situacao_Pd)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Order matters: the schema is built before SetDefaults touches columns, and MarkNew last
		''' makes a save insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False leaves columns unset with no default step; True applies ForceDefaults instead of
		''' SetDefaults.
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
		''' Loads the existing row whose PK_SituacaoPD equals keyID.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a named column such as Columns.CodSitD; the name must match the database
		''' spelling.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared by all constructors so the schema exists before instance work begins.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Creates the schema on first access if no constructor has run yet.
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
		''' Runs once per type while IsSchemaInitialized is false. Columns are added as Situacao,
		''' PK_SituacaoPD, CodSitD, which is why the key is at index 1 and CodSitD at index 2.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ME_Situacao_PD", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarSituacao As New TableSchema.TableColumn(schema)
				colvarSituacao.ColumnName = "Situacao"
				colvarSituacao.DataType = DbType.String
				colvarSituacao.MaxLength = 0
				colvarSituacao.AutoIncrement = False
				colvarSituacao.IsNullable = True
				colvarSituacao.IsPrimaryKey = False
				colvarSituacao.IsForeignKey = False
				colvarSituacao.IsReadOnly = False
				schema.Columns.Add(colvarSituacao)

				Dim colvarPk_SituacaoPD As New TableSchema.TableColumn(schema)
				colvarPk_SituacaoPD.ColumnName = "PK_SituacaoPD"
				colvarPk_SituacaoPD.DataType = DbType.Int32
				colvarPk_SituacaoPD.MaxLength = 0
				' The database assigns this on insert; new records hold the Integer default until
				' saved.
				colvarPk_SituacaoPD.AutoIncrement = True
				colvarPk_SituacaoPD.IsNullable = False
				colvarPk_SituacaoPD.IsPrimaryKey = True
				colvarPk_SituacaoPD.IsForeignKey = False
				colvarPk_SituacaoPD.IsReadOnly = False
				schema.Columns.Add(colvarPk_SituacaoPD)

				Dim colvarCodSitD As New TableSchema.TableColumn(schema)
				colvarCodSitD.ColumnName = "CodSitD"
				colvarCodSitD.DataType = DbType.String
				colvarCodSitD.MaxLength = 0
				colvarCodSitD.AutoIncrement = False
				colvarCodSitD.IsNullable = True
				colvarCodSitD.IsPrimaryKey = False
				colvarCodSitD.IsForeignKey = False
				colvarCodSitD.IsReadOnly = False
				schema.Columns.Add(colvarCodSitD)

				' Registers the schema with the "SubSonicProviderPessoal" provider so lookups by
				' the table name resolve to these columns.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ME_Situacao_PD", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a fresh query bound to this table's schema on each call.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Situacao")> _
		Public Property Situacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Situacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Situacao, value)
			End Set
		End Property

		<XmlAttribute("Pk_SituacaoPD")> _
		Public Property Pk_SituacaoPD() As Integer
			Get
				' The key column is not nullable, so this reads it directly as Integer with no
				' NULL handling.
				Return GetColumnValue(Of Integer)(Columns.Pk_SituacaoPD)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SituacaoPD, value)
			End Set
		End Property

		<XmlAttribute("CodSitD")> _
		Public Property CodSitD() As String
			Get
				' CodSitD is declared as a nullable string, so it may be empty on loaded rows.
				Return GetColumnValue(Of String)(Columns.CodSitD)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodSitD, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property SituacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 relies on the key being added second in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_SituacaoPDColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 is CodSitD, the last column added; adding a column before it would shift this.
		''' </summary>
		Public Shared ReadOnly Property CodSitDColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names, including the "PK_SituacaoPD" casing that differs from the
		''' property Pk_SituacaoPD.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Situacao As String = "Situacao"
			Public Shared Pk_SituacaoPD As String = "PK_SituacaoPD"
			Public Shared CodSitD As String = "CodSitD"
		End Structure
#End Region
	End Class
End Namespace
