Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the RequisicaoFundosRubricas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RequisicaoFundosRubrica
		Inherits ActiveRecord(Of RequisicaoFundosRubrica)

#Region ".ctors and Default Settings"
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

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

		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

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
				Dim schema As New TableSchema.Table("RequisicaoFundosRubricas", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarFk_Rubrica As New TableSchema.TableColumn(schema)
				colvarFk_Rubrica.ColumnName = "FK_Rubrica"
				colvarFk_Rubrica.DataType = DbType.Int32
				colvarFk_Rubrica.MaxLength = 0
				colvarFk_Rubrica.AutoIncrement = False
				colvarFk_Rubrica.IsNullable = True
				colvarFk_Rubrica.IsPrimaryKey = False
				colvarFk_Rubrica.IsForeignKey = False
				colvarFk_Rubrica.IsReadOnly = False
				schema.Columns.Add(colvarFk_Rubrica)

				Dim colvarActiv190Valor As New TableSchema.TableColumn(schema)
				colvarActiv190Valor.ColumnName = "Activ190Valor"
				colvarActiv190Valor.DataType = DbType.Double
				colvarActiv190Valor.MaxLength = 0
				colvarActiv190Valor.AutoIncrement = False
				colvarActiv190Valor.IsNullable = True
				colvarActiv190Valor.IsPrimaryKey = False
				colvarActiv190Valor.IsForeignKey = False
				colvarActiv190Valor.IsReadOnly = False
				schema.Columns.Add(colvarActiv190Valor)

				Dim colvarActiv197Valor As New TableSchema.TableColumn(schema)
				colvarActiv197Valor.ColumnName = "Activ197Valor"
				colvarActiv197Valor.DataType = DbType.Double
				colvarActiv197Valor.MaxLength = 0
				colvarActiv197Valor.AutoIncrement = False
				colvarActiv197Valor.IsNullable = True
				colvarActiv197Valor.IsPrimaryKey = False
				colvarActiv197Valor.IsForeignKey = False
				colvarActiv197Valor.IsReadOnly = False
				schema.Columns.Add(colvarActiv197Valor)

				Dim colvarActiv199Valor As New TableSchema.TableColumn(schema)
				colvarActiv199Valor.ColumnName = "Activ199Valor"
				colvarActiv199Valor.DataType = DbType.Double
				colvarActiv199Valor.MaxLength = 0
				colvarActiv199Valor.AutoIncrement = False
				colvarActiv199Valor.IsNullable = True
				colvarActiv199Valor.IsPrimaryKey = False
				colvarActiv199Valor.IsForeignKey = False
				colvarActiv199Valor.IsReadOnly = False
				schema.Columns.Add(colvarActiv199Valor)

				Dim colvarFk_RequisicaoFundos As New TableSchema.TableColumn(schema)
				colvarFk_RequisicaoFundos.ColumnName = "FK_RequisicaoFundos"
				colvarFk_RequisicaoFundos.DataType = DbType.Int32
				colvarFk_RequisicaoFundos.MaxLength = 0
				colvarFk_RequisicaoFundos.AutoIncrement = False
				colvarFk_RequisicaoFundos.IsNullable = True
				colvarFk_RequisicaoFundos.IsPrimaryKey = False
				colvarFk_RequisicaoFundos.IsForeignKey = False
				colvarFk_RequisicaoFundos.IsReadOnly = False
				schema.Columns.Add(colvarFk_RequisicaoFundos)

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

				Dim colvarPk_RequisicaoFundosRubrica As New TableSchema.TableColumn(schema)
				colvarPk_RequisicaoFundosRubrica.ColumnName = "PK_RequisicaoFundosRubrica"
				colvarPk_RequisicaoFundosRubrica.DataType = DbType.Int32
				colvarPk_RequisicaoFundosRubrica.MaxLength = 0
				colvarPk_RequisicaoFundosRubrica.AutoIncrement = True
				colvarPk_RequisicaoFundosRubrica.IsNullable = False
				colvarPk_RequisicaoFundosRubrica.IsPrimaryKey = True
				colvarPk_RequisicaoFundosRubrica.IsForeignKey = False
				colvarPk_RequisicaoFundosRubrica.IsReadOnly = False
				schema.Columns.Add(colvarPk_RequisicaoFundosRubrica)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("RequisicaoFundosRubricas", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Fk_Rubrica")> _
		Public Property Fk_Rubrica() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Rubrica)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Rubrica, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_RubricaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Rubrica) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Rubrica)
				If Not value Then
					SetColumnValue(Columns.Fk_Rubrica, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Rubrica, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Activ190Valor")> _
		Public Property Activ190Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ190Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Activ190Valor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Activ190ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Activ190Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ190Valor)
				If Not value Then
					SetColumnValue(Columns.Activ190Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activ190Valor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Activ197Valor")> _
		Public Property Activ197Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ197Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Activ197Valor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Activ197ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Activ197Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ197Valor)
				If Not value Then
					SetColumnValue(Columns.Activ197Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activ197Valor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Activ199Valor")> _
		Public Property Activ199Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ199Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Activ199Valor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Activ199ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Activ199Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Activ199Valor)
				If Not value Then
					SetColumnValue(Columns.Activ199Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activ199Valor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_RequisicaoFundos")> _
		Public Property Fk_RequisicaoFundos() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RequisicaoFundos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_RequisicaoFundos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_RequisicaoFundosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RequisicaoFundos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RequisicaoFundos)
				If Not value Then
					SetColumnValue(Columns.Fk_RequisicaoFundos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_RequisicaoFundos, 0)
				End If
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

		<XmlAttribute("Pk_RequisicaoFundosRubrica")> _
		Public Property Pk_RequisicaoFundosRubrica() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_RequisicaoFundosRubrica)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RequisicaoFundosRubrica, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Fk_RubricaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Activ190ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Activ197ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Activ199ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RequisicaoFundosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_RequisicaoFundosRubricaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			Dim x As Integer
			Public Shared Fk_Rubrica As String = "FK_Rubrica"
			Public Shared Activ190Valor As String = "Activ190Valor"
			Public Shared Activ197Valor As String = "Activ197Valor"
			Public Shared Activ199Valor As String = "Activ199Valor"
			Public Shared Fk_RequisicaoFundos As String = "FK_RequisicaoFundos"
			Public Shared Descricao As String = "Descricao"
			Public Shared Pk_RequisicaoFundosRubrica As String = "PK_RequisicaoFundosRubrica"
		End Structure
#End Region
	End Class
End Namespace
