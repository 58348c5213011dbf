Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the RequisicaoFundosResumo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RequisicaoFundosResumo
		Inherits ActiveRecord(Of RequisicaoFundosResumo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Follows the same order as RequisicaoFundo: schema first, then defaults, then MarkNew.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. ForceDefaults runs only when useDatabaseDefaults is True, and MarkNew
		''' runs either way.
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
		''' Loads by the PK_RequisicaoFundosResumo value. MarkNew is not called here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Pass a name from Columns, for example Columns.ValorEntradaFC, as columnName.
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
		''' Builds the schema lazily when BaseSchema is Nothing, so CreateQuery and the typed
		''' accessors need no instance.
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
		''' Columns are added with ValorEntradaFC at index 0 and the key at index 1, the reverse of
		''' RequisicaoFundo, and the typed accessors depend on this order.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Registered on the same SubSonicProviderPessoal provider as RequisicaoFundo,
				' under the table name also passed to AddSchema below.
				Dim schema As New TableSchema.Table("RequisicaoFundosResumo", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarValorEntradaFC As New TableSchema.TableColumn(schema)
				colvarValorEntradaFC.ColumnName = "ValorEntradaFC"
				colvarValorEntradaFC.DataType = DbType.Int32
				colvarValorEntradaFC.MaxLength = 0
				colvarValorEntradaFC.AutoIncrement = False
				colvarValorEntradaFC.IsNullable = True
				colvarValorEntradaFC.IsPrimaryKey = False
				colvarValorEntradaFC.IsForeignKey = False
				colvarValorEntradaFC.IsReadOnly = False
				schema.Columns.Add(colvarValorEntradaFC)

				Dim colvarPk_RequisicaoFundosResumo As New TableSchema.TableColumn(schema)
				colvarPk_RequisicaoFundosResumo.ColumnName = "PK_RequisicaoFundosResumo"
				colvarPk_RequisicaoFundosResumo.DataType = DbType.Int32
				colvarPk_RequisicaoFundosResumo.MaxLength = 0
				' The key is auto-increment, so its value is meant to come from the database.
				colvarPk_RequisicaoFundosResumo.AutoIncrement = True
				colvarPk_RequisicaoFundosResumo.IsNullable = False
				colvarPk_RequisicaoFundosResumo.IsPrimaryKey = True
				colvarPk_RequisicaoFundosResumo.IsForeignKey = False
				colvarPk_RequisicaoFundosResumo.IsReadOnly = False
				schema.Columns.Add(colvarPk_RequisicaoFundosResumo)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("RequisicaoFundosResumo", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("ValorEntradaFC")> _
		Public Property ValorEntradaFC() As Integer
			Get
				' A null ValorEntradaFC reads as 0. ValorEntradaFCHasValue returns False in that
				' case, which distinguishes it from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ValorEntradaFC)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ValorEntradaFC, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so a null value round-trips through serialization as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorEntradaFCHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ValorEntradaFC) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column. True fills a null with 0 but keeps an existing value,
				' so 250 stays 250.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ValorEntradaFC)
				If Not value Then
					SetColumnValue(Columns.ValorEntradaFC, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorEntradaFC, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_RequisicaoFundosResumo")> _
		Public Property Pk_RequisicaoFundosResumo() As Integer
			Get
				' Read as a plain Integer because the key column is non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_RequisicaoFundosResumo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RequisicaoFundosResumo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property ValorEntradaFCColumn() As TableSchema.TableColumn
			Get
				' Index 0 is the value column, not the key.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_RequisicaoFundosResumoColumn() As TableSchema.TableColumn
			Get
				' The key sits at index 1 because it was added second in GetTableSchema.
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each string equals the ColumnName set in GetTableSchema, including the PK_ capitals that
		''' the property name drops.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared ValorEntradaFC As String = "ValorEntradaFC"
			Public Shared Pk_RequisicaoFundosResumo As String = "PK_RequisicaoFundosResumo"
		End Structure
#End Region
	End Class
End Namespace
