Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosDescontos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosDesconto
		Inherits ActiveRecord(Of VencimentosDesconto)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema before anything touches a column, applies defaults, then MarkNew so
		''' that a save inserts a new VencimentosDescontos row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Bypasses SetDefaults. Only True triggers ForceDefaults, and MarkNew runs in both cases.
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
		''' Defaults are applied, then LoadByKey matches keyID against PK_VencimentoDesconto, the
		''' key declared in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be a Columns string, such as Columns.Fk_Vencimento, so it names a
		''' column the schema declares.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called by every constructor, but the table is built only once because GetTableSchema
		''' checks IsSchemaInitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use, so the thirteen typed-column properties and CreateQuery
		''' work without an instance.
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
		''' Describes dbo.VencimentosDescontos once and registers it with SubSonicProviderPessoal.
		''' Thirteen columns are added, and the key is the sixth, at index 5, not the last. The
		''' typed-column properties read by these positions, so a new column added anywhere but the
		''' end shifts every later index. For example, inserting one before Valor would make
		''' ValorColumn return FK_Vencimento.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("VencimentosDescontos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Position 0, nullable Int32.
				Dim colvarFk_Desconto As New TableSchema.TableColumn(schema)
				colvarFk_Desconto.ColumnName = "FK_Desconto"
				colvarFk_Desconto.DataType = DbType.Int32
				colvarFk_Desconto.MaxLength = 0
				colvarFk_Desconto.AutoIncrement = False
				colvarFk_Desconto.IsNullable = True
				colvarFk_Desconto.IsPrimaryKey = False
				colvarFk_Desconto.IsForeignKey = False
				colvarFk_Desconto.IsReadOnly = False
				schema.Columns.Add(colvarFk_Desconto)

				' Position 1, nullable Double, surfaced as Valor with ValorHasValue.
				Dim colvarValor As New TableSchema.TableColumn(schema)
				colvarValor.ColumnName = "Valor"
				colvarValor.DataType = DbType.Double
				colvarValor.MaxLength = 0
				colvarValor.AutoIncrement = False
				colvarValor.IsNullable = True
				colvarValor.IsPrimaryKey = False
				colvarValor.IsForeignKey = False
				colvarValor.IsReadOnly = False
				schema.Columns.Add(colvarValor)

				' Position 2. The same FK_Vencimento name is used by the other Vencimentos tables
				' shown.
				Dim colvarFk_Vencimento As New TableSchema.TableColumn(schema)
				colvarFk_Vencimento.ColumnName = "FK_Vencimento"
				colvarFk_Vencimento.DataType = DbType.Int32
				colvarFk_Vencimento.MaxLength = 0
				colvarFk_Vencimento.AutoIncrement = False
				colvarFk_Vencimento.IsNullable = True
				colvarFk_Vencimento.IsPrimaryKey = False
				colvarFk_Vencimento.IsForeignKey = False
				colvarFk_Vencimento.IsReadOnly = False
				schema.Columns.Add(colvarFk_Vencimento)

				' Position 3, a nullable Double.
				Dim colvarIncidenciaVB_Pt As New TableSchema.TableColumn(schema)
				colvarIncidenciaVB_Pt.ColumnName = "IncidenciaVB_Pt"
				colvarIncidenciaVB_Pt.DataType = DbType.Double
				colvarIncidenciaVB_Pt.MaxLength = 0
				colvarIncidenciaVB_Pt.AutoIncrement = False
				colvarIncidenciaVB_Pt.IsNullable = True
				colvarIncidenciaVB_Pt.IsPrimaryKey = False
				colvarIncidenciaVB_Pt.IsForeignKey = False
				colvarIncidenciaVB_Pt.IsReadOnly = False
				schema.Columns.Add(colvarIncidenciaVB_Pt)

				' Position 4, the last column before the key.
				Dim colvarDescontoEntidadeVB_Pt As New TableSchema.TableColumn(schema)
				colvarDescontoEntidadeVB_Pt.ColumnName = "DescontoEntidadeVB_Pt"
				colvarDescontoEntidadeVB_Pt.DataType = DbType.Double
				colvarDescontoEntidadeVB_Pt.MaxLength = 0
				colvarDescontoEntidadeVB_Pt.AutoIncrement = False
				colvarDescontoEntidadeVB_Pt.IsNullable = True
				colvarDescontoEntidadeVB_Pt.IsPrimaryKey = False
				colvarDescontoEntidadeVB_Pt.IsForeignKey = False
				colvarDescontoEntidadeVB_Pt.IsReadOnly = False
				schema.Columns.Add(colvarDescontoEntidadeVB_Pt)

				' Position 5 and the only key: auto-incremented and non-nullable. The name is
				' singular, PK_VencimentoDesconto, unlike the table name, and
				' Columns.Pk_VencimentoDesconto must keep this spelling.
				Dim colvarPk_VencimentoDesconto As New TableSchema.TableColumn(schema)
				colvarPk_VencimentoDesconto.ColumnName = "PK_VencimentoDesconto"
				colvarPk_VencimentoDesconto.DataType = DbType.Int32
				colvarPk_VencimentoDesconto.MaxLength = 0
				colvarPk_VencimentoDesconto.AutoIncrement = True
				colvarPk_VencimentoDesconto.IsNullable = False
				colvarPk_VencimentoDesconto.IsPrimaryKey = True
				colvarPk_VencimentoDesconto.IsForeignKey = False
				colvarPk_VencimentoDesconto.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentoDesconto)

				' Position 6. Columns added after the key still follow it in index order, so
				' DescontoVB_PtColumn reads Columns(6).
				Dim colvarDescontoVB_Pt As New TableSchema.TableColumn(schema)
				colvarDescontoVB_Pt.ColumnName = "DescontoVB_Pt"
				colvarDescontoVB_Pt.DataType = DbType.Double
				colvarDescontoVB_Pt.MaxLength = 0
				colvarDescontoVB_Pt.AutoIncrement = False
				colvarDescontoVB_Pt.IsNullable = True
				colvarDescontoVB_Pt.IsPrimaryKey = False
				colvarDescontoVB_Pt.IsForeignKey = False
				colvarDescontoVB_Pt.IsReadOnly = False
				schema.Columns.Add(colvarDescontoVB_Pt)

				' Position 7, a nullable Int32.
				Dim colvarFk_PessoalDesconto As New TableSchema.TableColumn(schema)
				colvarFk_PessoalDesconto.ColumnName = "FK_PessoalDesconto"
				colvarFk_PessoalDesconto.DataType = DbType.Int32
				colvarFk_PessoalDesconto.MaxLength = 0
				colvarFk_PessoalDesconto.AutoIncrement = False
				colvarFk_PessoalDesconto.IsNullable = True
				colvarFk_PessoalDesconto.IsPrimaryKey = False
				colvarFk_PessoalDesconto.IsForeignKey = False
				colvarFk_PessoalDesconto.IsReadOnly = False
				schema.Columns.Add(colvarFk_PessoalDesconto)

				' Position 8, a nullable Double.
				Dim colvarTaxa_Pt As New TableSchema.TableColumn(schema)
				colvarTaxa_Pt.ColumnName = "Taxa_Pt"
				colvarTaxa_Pt.DataType = DbType.Double
				colvarTaxa_Pt.MaxLength = 0
				colvarTaxa_Pt.AutoIncrement = False
				colvarTaxa_Pt.IsNullable = True
				colvarTaxa_Pt.IsPrimaryKey = False
				colvarTaxa_Pt.IsForeignKey = False
				colvarTaxa_Pt.IsReadOnly = False
				schema.Columns.Add(colvarTaxa_Pt)

				' Position 9, the only String column. It is nullable and gets no 0-style fallback
				' or HasValue companion.
				Dim colvarObsVencDesconto As New TableSchema.TableColumn(schema)
				colvarObsVencDesconto.ColumnName = "ObsVencDesconto"
				colvarObsVencDesconto.DataType = DbType.String
				colvarObsVencDesconto.MaxLength = 0
				colvarObsVencDesconto.AutoIncrement = False
				colvarObsVencDesconto.IsNullable = True
				colvarObsVencDesconto.IsPrimaryKey = False
				colvarObsVencDesconto.IsForeignKey = False
				colvarObsVencDesconto.IsReadOnly = False
				schema.Columns.Add(colvarObsVencDesconto)

				' Positions 10 to 12 are the last three additions. Appending new columns after
				' them leaves every existing index unchanged.
				Dim colvarValorDesc_MultiMoeda As New TableSchema.TableColumn(schema)
				colvarValorDesc_MultiMoeda.ColumnName = "ValorDesc_MultiMoeda"
				colvarValorDesc_MultiMoeda.DataType = DbType.Double
				colvarValorDesc_MultiMoeda.MaxLength = 0
				colvarValorDesc_MultiMoeda.AutoIncrement = False
				colvarValorDesc_MultiMoeda.IsNullable = True
				colvarValorDesc_MultiMoeda.IsPrimaryKey = False
				colvarValorDesc_MultiMoeda.IsForeignKey = False
				colvarValorDesc_MultiMoeda.IsReadOnly = False
				schema.Columns.Add(colvarValorDesc_MultiMoeda)

				Dim colvarValorIncidenciaDoDesconto As New TableSchema.TableColumn(schema)
				colvarValorIncidenciaDoDesconto.ColumnName = "ValorIncidenciaDoDesconto"
				colvarValorIncidenciaDoDesconto.DataType = DbType.Double
				colvarValorIncidenciaDoDesconto.MaxLength = 0
				colvarValorIncidenciaDoDesconto.AutoIncrement = False
				colvarValorIncidenciaDoDesconto.IsNullable = True
				colvarValorIncidenciaDoDesconto.IsPrimaryKey = False
				colvarValorIncidenciaDoDesconto.IsForeignKey = False
				colvarValorIncidenciaDoDesconto.IsReadOnly = False
				schema.Columns.Add(colvarValorIncidenciaDoDesconto)

				Dim colvarValorDescontoDaEntidade As New TableSchema.TableColumn(schema)
				colvarValorDescontoDaEntidade.ColumnName = "ValorDescontoDaEntidade"
				colvarValorDescontoDaEntidade.DataType = DbType.Double
				colvarValorDescontoDaEntidade.MaxLength = 0
				colvarValorDescontoDaEntidade.AutoIncrement = False
				colvarValorDescontoDaEntidade.IsNullable = True
				colvarValorDescontoDaEntidade.IsPrimaryKey = False
				colvarValorDescontoDaEntidade.IsForeignKey = False
				colvarValorDescontoDaEntidade.IsReadOnly = False
				schema.Columns.Add(colvarValorDescontoDaEntidade)

				' After this, the Schema property no longer rebuilds. The same table object is
				' registered with the provider under the table's name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosDescontos", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query on each call, built on the shared schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A NULL column reads as 0, indistinguishable from a stored 0; check Fk_DescontoHasValue
		''' instead. Any assignment, including 0, makes the column non-null, and XML output writes 0
		''' for NULL.
		''' </summary>
		<XmlAttribute("Fk_Desconto")> _
		Public Property Fk_Desconto() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Desconto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Desconto, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. Writing False stores NULL. Writing True stores 0 only over NULL, so
		''' an existing 9 stays 9.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DescontoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Desconto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Desconto)
				If Not value Then
					SetColumnValue(Columns.Fk_Desconto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Desconto, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double column. NULL reads as 0.0, so an empty amount and a zero amount look alike
		''' through this property.
		''' </summary>
		<XmlAttribute("Valor")> _
		Public Property Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor, value)
			End Set
		End Property

		''' <summary>
		''' With Valor at 150.75, setting True keeps 150.75 and setting False clears it to NULL,
		''' after which Valor reads 0.0.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor)
				If Not value Then
					SetColumnValue(Columns.Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. Assigning a value stores it and makes Fk_VencimentoHasValue True.
		''' </summary>
		<XmlAttribute("Fk_Vencimento")> _
		Public Property Fk_Vencimento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Vencimento, value)
			End Set
		End Property

		''' <summary>
		''' True only turns a NULL into 0. False always stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_VencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If Not value Then
					SetColumnValue(Columns.Fk_Vencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Vencimento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double column at index 3. NULL reads as 0.0.
		''' </summary>
		<XmlAttribute("IncidenciaVB_Pt")> _
		Public Property IncidenciaVB_Pt() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.IncidenciaVB_Pt)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.IncidenciaVB_Pt, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores 0.0. On a present value such as 11 it changes
		''' nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property IncidenciaVB_PtHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.IncidenciaVB_Pt) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.IncidenciaVB_Pt)
				If Not value Then
					SetColumnValue(Columns.IncidenciaVB_Pt, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IncidenciaVB_Pt, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0.0. Use DescontoEntidadeVB_PtHasValue to tell a stored 0 from a missing
		''' one.
		''' </summary>
		<XmlAttribute("DescontoEntidadeVB_Pt")> _
		Public Property DescontoEntidadeVB_Pt() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoEntidadeVB_Pt)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DescontoEntidadeVB_Pt, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to NULL, and True fills only a NULL with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property DescontoEntidadeVB_PtHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DescontoEntidadeVB_Pt) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoEntidadeVB_Pt)
				If Not value Then
					SetColumnValue(Columns.DescontoEntidadeVB_Pt, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontoEntidadeVB_Pt, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The key is non-nullable, so it is read directly as Integer with no NULL branch and no
		''' HasValue companion.
		''' </summary>
		<XmlAttribute("Pk_VencimentoDesconto")> _
		Public Property Pk_VencimentoDesconto() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentoDesconto)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentoDesconto, value)
			End Set
		End Property

		''' <summary>
		''' Double column at index 6, after the key. NULL reads as 0.0.
		''' </summary>
		<XmlAttribute("DescontoVB_Pt")> _
		Public Property DescontoVB_Pt() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoVB_Pt)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DescontoVB_Pt, value)
			End Set
		End Property

		''' <summary>
		''' True leaves a present value alone and turns NULL into 0. False stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property DescontoVB_PtHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DescontoVB_Pt) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoVB_Pt)
				If Not value Then
					SetColumnValue(Columns.DescontoVB_Pt, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontoVB_Pt, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Int32 column. NULL reads as 0, the same as a stored 0.
		''' </summary>
		<XmlAttribute("Fk_PessoalDesconto")> _
		Public Property Fk_PessoalDesconto() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalDesconto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_PessoalDesconto, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. Setting True on NULL gives 0, setting False gives NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalDescontoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalDesconto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalDesconto)
				If Not value Then
					SetColumnValue(Columns.Fk_PessoalDesconto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_PessoalDesconto, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0.0. Assigning 23.5 stores 23.5 and makes Taxa_PtHasValue True.
		''' </summary>
		<XmlAttribute("Taxa_Pt")> _
		Public Property Taxa_Pt() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Taxa_Pt)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Taxa_Pt, value)
			End Set
		End Property

		''' <summary>
		''' With Taxa_Pt at 23.5, setting True keeps 23.5. Setting False stores NULL, after which
		''' Taxa_Pt reads 0.0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Taxa_PtHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Taxa_Pt) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Taxa_Pt)
				If Not value Then
					SetColumnValue(Columns.Taxa_Pt, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Taxa_Pt, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Unlike the numeric properties, this passes GetColumnValue's result through unchanged,
		''' with no substitute value, and has no HasValue companion.
		''' </summary>
		<XmlAttribute("ObsVencDesconto")> _
		Public Property ObsVencDesconto() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObsVencDesconto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObsVencDesconto, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0.0. XML output reads this getter, so a NULL appears as 0.
		''' </summary>
		<XmlAttribute("ValorDesc_MultiMoeda")> _
		Public Property ValorDesc_MultiMoeda() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDesc_MultiMoeda)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDesc_MultiMoeda, value)
			End Set
		End Property

		''' <summary>
		''' True fills only a NULL with 0. False stores NULL regardless of the current value.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorDesc_MultiMoedaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDesc_MultiMoeda) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDesc_MultiMoeda)
				If Not value Then
					SetColumnValue(Columns.ValorDesc_MultiMoeda, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDesc_MultiMoeda, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double column at index 11. NULL reads as 0.0.
		''' </summary>
		<XmlAttribute("ValorIncidenciaDoDesconto")> _
		Public Property ValorIncidenciaDoDesconto() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorIncidenciaDoDesconto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorIncidenciaDoDesconto, value)
			End Set
		End Property

		''' <summary>
		''' Setting True keeps a present value and turns NULL into 0. Setting False clears the
		''' column.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorIncidenciaDoDescontoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorIncidenciaDoDesconto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorIncidenciaDoDesconto)
				If Not value Then
					SetColumnValue(Columns.ValorIncidenciaDoDesconto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorIncidenciaDoDesconto, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Last column in the schema, at index 12. NULL reads as 0.0.
		''' </summary>
		<XmlAttribute("ValorDescontoDaEntidade")> _
		Public Property ValorDescontoDaEntidade() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoDaEntidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDescontoDaEntidade, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. False stores NULL, and True stores 0 only where the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorDescontoDaEntidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoDaEntidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoDaEntidade)
				If Not value Then
					SetColumnValue(Columns.ValorDescontoDaEntidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDescontoDaEntidade, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 must remain the first Columns.Add in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_DescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property IncidenciaVB_PtColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DescontoEntidadeVB_PtColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 is the key because it is the sixth column added, between DescontoEntidadeVB_Pt
		''' and DescontoVB_Pt.
		''' </summary>
		Public Shared ReadOnly Property Pk_VencimentoDescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property DescontoVB_PtColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalDescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Taxa_PtColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 is the only String column.
		''' </summary>
		Public Shared ReadOnly Property ObsVencDescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property ValorDesc_MultiMoedaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property ValorIncidenciaDoDescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Index 12, the thirteenth and last column added.
		''' </summary>
		Public Shared ReadOnly Property ValorDescontoDaEntidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings used by every property accessor. Each must equal the matching
		''' ColumnName in GetTableSchema, or reads and writes go to a column the schema does not
		''' declare.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must have at least one instance member; every other field
			''' here is Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_Desconto As String = "FK_Desconto"
			Public Shared Valor As String = "Valor"
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared IncidenciaVB_Pt As String = "IncidenciaVB_Pt"
			Public Shared DescontoEntidadeVB_Pt As String = "DescontoEntidadeVB_Pt"
			''' <summary>
			''' Spelled with the singular Vencimento, exactly as in the schema's key column.
			''' </summary>
			Public Shared Pk_VencimentoDesconto As String = "PK_VencimentoDesconto"
			Public Shared DescontoVB_Pt As String = "DescontoVB_Pt"
			Public Shared Fk_PessoalDesconto As String = "FK_PessoalDesconto"
			Public Shared Taxa_Pt As String = "Taxa_Pt"
			''' <summary>
			''' The only entry that names a String column.
			''' </summary>
			Public Shared ObsVencDesconto As String = "ObsVencDesconto"
			Public Shared ValorDesc_MultiMoeda As String = "ValorDesc_MultiMoeda"
			Public Shared ValorIncidenciaDoDesconto As String = "ValorIncidenciaDoDesconto"
			Public Shared ValorDescontoDaEntidade As String = "ValorDescontoDaEntidade"
		End Structure
#End Region
	End Class
End Namespace
