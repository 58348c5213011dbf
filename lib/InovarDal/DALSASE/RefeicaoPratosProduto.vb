Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_RefeicaoPratosProduto table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RefeicaoPratosProduto
		Inherits ActiveRecord(Of RefeicaoPratosProduto)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record in three steps: build the schema, apply SetDefaults, then call
		''' MarkNew so that the first save inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' The True path uses ForceDefaults. The False path applies no defaults, because
		''' InitSetDefaults is not called here.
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
		''' keyID is matched against PK_RefeicaoPratosProduto, the only column the schema marks as
		''' primary key. PK_RefeicaoPratoProduto is an ordinary nullable column and plays no part
		''' here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should come from the Columns structure. For example, Columns.Fk_RefeicaoPrato
		''' loads by the FK_RefeicaoPrato column, which references S_RefeicaoPrato.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Runs on every construction, but GetTableSchema builds nothing once IsSchemaInitialized
		''' is true.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the table definition on demand whenever BaseSchema has not yet been set.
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
		''' Defines eight columns in a fixed order. It registers them with the same
		''' SubSonicProviderSase provider that RefeicaoPrato uses, so both tables are reached
		''' through one data service.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_RefeicaoPratosProduto", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Marked AutoIncrement, so on insert its value comes from the database rather than
				' from the caller.
				Dim colvarPk_RefeicaoPratosProduto As New TableSchema.TableColumn(schema)
				colvarPk_RefeicaoPratosProduto.ColumnName = "PK_RefeicaoPratosProduto"
				colvarPk_RefeicaoPratosProduto.DataType = DbType.Int32
				colvarPk_RefeicaoPratosProduto.MaxLength = 0
				colvarPk_RefeicaoPratosProduto.AutoIncrement = True
				colvarPk_RefeicaoPratosProduto.IsNullable = False
				colvarPk_RefeicaoPratosProduto.IsPrimaryKey = True
				colvarPk_RefeicaoPratosProduto.IsForeignKey = False
				colvarPk_RefeicaoPratosProduto.IsReadOnly = False
				schema.Columns.Add(colvarPk_RefeicaoPratosProduto)

				' Three foreign keys follow, to P_ProdutoConfiguracao, S_ProdutoSaida and
				' S_RefeicaoPrato. All are nullable, so a row may leave any of them empty.
				Dim colvarFk_ProdutoConfiguracao As New TableSchema.TableColumn(schema)
				colvarFk_ProdutoConfiguracao.ColumnName = "FK_ProdutoConfiguracao"
				colvarFk_ProdutoConfiguracao.DataType = DbType.Int32
				colvarFk_ProdutoConfiguracao.MaxLength = 0
				colvarFk_ProdutoConfiguracao.AutoIncrement = False
				colvarFk_ProdutoConfiguracao.IsNullable = True
				colvarFk_ProdutoConfiguracao.IsPrimaryKey = False
				colvarFk_ProdutoConfiguracao.IsForeignKey = True
				colvarFk_ProdutoConfiguracao.IsReadOnly = False
				colvarFk_ProdutoConfiguracao.ForeignKeyTableName = "P_ProdutoConfiguracao"
				schema.Columns.Add(colvarFk_ProdutoConfiguracao)

				Dim colvarFk_ProdutoSaida As New TableSchema.TableColumn(schema)
				colvarFk_ProdutoSaida.ColumnName = "FK_ProdutoSaida"
				colvarFk_ProdutoSaida.DataType = DbType.Int32
				colvarFk_ProdutoSaida.MaxLength = 0
				colvarFk_ProdutoSaida.AutoIncrement = False
				colvarFk_ProdutoSaida.IsNullable = True
				colvarFk_ProdutoSaida.IsPrimaryKey = False
				colvarFk_ProdutoSaida.IsForeignKey = True
				colvarFk_ProdutoSaida.IsReadOnly = False
				colvarFk_ProdutoSaida.ForeignKeyTableName = "S_ProdutoSaida"
				schema.Columns.Add(colvarFk_ProdutoSaida)

				' Links each row to a row of S_RefeicaoPrato, the table wrapped by the
				' RefeicaoPrato class.
				Dim colvarFk_RefeicaoPrato As New TableSchema.TableColumn(schema)
				colvarFk_RefeicaoPrato.ColumnName = "FK_RefeicaoPrato"
				colvarFk_RefeicaoPrato.DataType = DbType.Int32
				colvarFk_RefeicaoPrato.MaxLength = 0
				colvarFk_RefeicaoPrato.AutoIncrement = False
				colvarFk_RefeicaoPrato.IsNullable = True
				colvarFk_RefeicaoPrato.IsPrimaryKey = False
				colvarFk_RefeicaoPrato.IsForeignKey = True
				colvarFk_RefeicaoPrato.IsReadOnly = False
				colvarFk_RefeicaoPrato.ForeignKeyTableName = "S_RefeicaoPrato"
				schema.Columns.Add(colvarFk_RefeicaoPrato)

				' Despite its PK prefix, the schema declares this column nullable, not a primary
				' key, not a foreign key and not auto-incremented. Nothing in this class fills it
				' on its own.
				Dim colvarPk_RefeicaoPratoProduto As New TableSchema.TableColumn(schema)
				colvarPk_RefeicaoPratoProduto.ColumnName = "PK_RefeicaoPratoProduto"
				colvarPk_RefeicaoPratoProduto.DataType = DbType.Int32
				colvarPk_RefeicaoPratoProduto.MaxLength = 0
				colvarPk_RefeicaoPratoProduto.AutoIncrement = False
				colvarPk_RefeicaoPratoProduto.IsNullable = True
				colvarPk_RefeicaoPratoProduto.IsPrimaryKey = False
				colvarPk_RefeicaoPratoProduto.IsForeignKey = False
				colvarPk_RefeicaoPratoProduto.IsReadOnly = False
				schema.Columns.Add(colvarPk_RefeicaoPratoProduto)

				' The three decimal columns are stored independently. Nothing in this class
				' computes PrecoTotal from PrecoUnitario and QuantidadeUsada, so callers must keep
				' them consistent themselves.
				Dim colvarPrecoTotal As New TableSchema.TableColumn(schema)
				colvarPrecoTotal.ColumnName = "PrecoTotal"
				colvarPrecoTotal.DataType = DbType.Decimal
				colvarPrecoTotal.MaxLength = 0
				colvarPrecoTotal.AutoIncrement = False
				colvarPrecoTotal.IsNullable = True
				colvarPrecoTotal.IsPrimaryKey = False
				colvarPrecoTotal.IsForeignKey = False
				colvarPrecoTotal.IsReadOnly = False
				schema.Columns.Add(colvarPrecoTotal)

				Dim colvarPrecoUnitario As New TableSchema.TableColumn(schema)
				colvarPrecoUnitario.ColumnName = "PrecoUnitario"
				colvarPrecoUnitario.DataType = DbType.Decimal
				colvarPrecoUnitario.MaxLength = 0
				colvarPrecoUnitario.AutoIncrement = False
				colvarPrecoUnitario.IsNullable = True
				colvarPrecoUnitario.IsPrimaryKey = False
				colvarPrecoUnitario.IsForeignKey = False
				colvarPrecoUnitario.IsReadOnly = False
				schema.Columns.Add(colvarPrecoUnitario)

				Dim colvarQuantidadeUsada As New TableSchema.TableColumn(schema)
				colvarQuantidadeUsada.ColumnName = "QuantidadeUsada"
				colvarQuantidadeUsada.DataType = DbType.Decimal
				colvarQuantidadeUsada.MaxLength = 0
				colvarQuantidadeUsada.AutoIncrement = False
				colvarQuantidadeUsada.IsNullable = True
				colvarQuantidadeUsada.IsPrimaryKey = False
				colvarQuantidadeUsada.IsForeignKey = False
				colvarQuantidadeUsada.IsReadOnly = False
				schema.Columns.Add(colvarQuantidadeUsada)

				' Assigning BaseSchema stops the Schema property from rebuilding. The provider
				' registration uses the table name as its key.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_RefeicaoPratosProduto", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table on each call, with the schema initialised first
		''' through Schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_RefeicaoPratosProduto")> _
		Public Property Pk_RefeicaoPratosProduto() As Integer
			Get
				' Read as a plain Integer because the key column is declared not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_RefeicaoPratosProduto)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RefeicaoPratosProduto, value)
			End Set
		End Property

		<XmlAttribute("Fk_ProdutoConfiguracao")> _
		Public Property Fk_ProdutoConfiguracao() As Integer
			Get
				' A null FK_ProdutoConfiguracao reads as 0. Fk_ProdutoConfiguracaoHasValue is the
				' only way to tell it apart from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProdutoConfiguracao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProdutoConfiguracao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProdutoConfiguracaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProdutoConfiguracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes null. Setting True writes 0 only when the column is null
				' and otherwise leaves the current value: for example, 7 stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProdutoConfiguracao)
				If Not value Then
					SetColumnValue(Columns.Fk_ProdutoConfiguracao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProdutoConfiguracao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProdutoSaida")> _
		Public Property Fk_ProdutoSaida() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProdutoSaida)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProdutoSaida, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProdutoSaidaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProdutoSaida) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProdutoSaida)
				If Not value Then
					SetColumnValue(Columns.Fk_ProdutoSaida, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProdutoSaida, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads 0 when the link is null. Check Fk_RefeicaoPratoHasValue before comparing it with a
		''' RefeicaoPrato record's Pk_RefeicaoPrato.
		''' </summary>
		<XmlAttribute("Fk_RefeicaoPrato")> _
		Public Property Fk_RefeicaoPrato() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RefeicaoPrato)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_RefeicaoPrato, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_RefeicaoPratoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RefeicaoPrato) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RefeicaoPrato)
				If Not value Then
					SetColumnValue(Columns.Fk_RefeicaoPrato, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_RefeicaoPrato, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Behaves like the foreign key properties: nullable, read as 0 when null, and with its own
		''' HasValue flag. It is separate from Pk_RefeicaoPratosProduto, which is the row's key.
		''' </summary>
		<XmlAttribute("Pk_RefeicaoPratoProduto")> _
		Public Property Pk_RefeicaoPratoProduto() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_RefeicaoPratoProduto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RefeicaoPratoProduto, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Pk_RefeicaoPratoProdutoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_RefeicaoPratoProduto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_RefeicaoPratoProduto)
				If Not value Then
					SetColumnValue(Columns.Pk_RefeicaoPratoProduto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_RefeicaoPratoProduto, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads 0 when null, so without PrecoTotalHasValue a total of 0 and a missing total look
		''' the same.
		''' </summary>
		<XmlAttribute("PrecoTotal")> _
		Public Property PrecoTotal() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoTotal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.PrecoTotal, value)
			End Set
		End Property

		''' <summary>
		''' Every HasValue flag here is marked XmlIgnore. Serialized XML therefore keeps only the
		''' value attribute, and a null price is written as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property PrecoTotalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoTotal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoTotal)
				If Not value Then
					SetColumnValue(Columns.PrecoTotal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PrecoTotal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("PrecoUnitario")> _
		Public Property PrecoUnitario() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoUnitario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.PrecoUnitario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PrecoUnitarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoUnitario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoUnitario)
				If Not value Then
					SetColumnValue(Columns.PrecoUnitario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PrecoUnitario, 0)
				End If
			End Set
		End Property

		<XmlAttribute("QuantidadeUsada")> _
		Public Property QuantidadeUsada() As Decimal
			Get
				' The same null-to-0 rule applies: a stored quantity of 2.5 reads 2.5, and a null
				' quantity reads 0.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeUsada)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				' Storing 0 keeps a real zero in the column. To store null, set
				' QuantidadeUsadaHasValue to False.
				SetColumnValue(Columns.QuantidadeUsada, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property QuantidadeUsadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeUsada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeUsada)
				If Not value Then
					SetColumnValue(Columns.QuantidadeUsada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.QuantidadeUsada, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positions follow GetTableSchema's Add order: 0 is PK_RefeicaoPratosProduto, 4 is
		''' PK_RefeicaoPratoProduto and 7 is QuantidadeUsada. Adding or moving a column there shifts
		''' every index after it.
		''' </summary>
		Public Shared ReadOnly Property Pk_RefeicaoPratosProdutoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProdutoConfiguracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProdutoSaidaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RefeicaoPratoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_RefeicaoPratoProdutoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property PrecoTotalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property PrecoUnitarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property QuantidadeUsadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the exact column-name strings, keyed by property name. The two similar names,
		''' Pk_RefeicaoPratosProduto and Pk_RefeicaoPratoProduto, map to different columns, so pick
		''' carefully when calling LoadByParam.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Needed because a Visual Basic structure must have at least one instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_RefeicaoPratosProduto As String = "PK_RefeicaoPratosProduto"
			Public Shared Fk_ProdutoConfiguracao As String = "FK_ProdutoConfiguracao"
			Public Shared Fk_ProdutoSaida As String = "FK_ProdutoSaida"
			Public Shared Fk_RefeicaoPrato As String = "FK_RefeicaoPrato"
			Public Shared Pk_RefeicaoPratoProduto As String = "PK_RefeicaoPratoProduto"
			Public Shared PrecoTotal As String = "PrecoTotal"
			Public Shared PrecoUnitario As String = "PrecoUnitario"
			Public Shared QuantidadeUsada As String = "QuantidadeUsada"
		End Structure
#End Region
	End Class
End Namespace
