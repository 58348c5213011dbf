Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosDescontosADSE table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosDescontosADSE
		Inherits ActiveRecord(Of VencimentosDescontosADSE)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank row for insertion: the shared schema is built first so the column list
		''' exists, then the schema's defaults are applied, then MarkNew flags the object so a later
		''' save inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. Passing True
		''' applies database defaults through ForceDefaults. Passing False leaves every column
		''' without any default.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			' The branch is the only difference between the two creation paths. With False, each
			' nullable property reads back as 0 or False until it is assigned, and each HasValue
			' property reads False.
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps SetDefaults so that the three constructors that want schema defaults share one
		''' call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key, which is PK_VencimentosDescontosADSE, the only
		''' column marked IsPrimaryKey. MarkNew is not called here, so the object keeps whatever new
		''' or loaded state the load gives it.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. columnName should be one of the database names held in the
		''' Columns structure, such as "MesDesconto", rather than a property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching column values, because the getters and
		''' setters look columns up in the shared schema. It is cheap after the first time because
		''' GetTableSchema guards on IsSchemaInitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily. Shared code that has not yet constructed an instance, such as
		''' CreateQuery or the typed column properties, still gets a populated table definition.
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
		''' Builds the table definition once per type. It describes ten columns in a fixed order,
		''' stores the result in BaseSchema, and registers it with the provider so that lookups by
		''' the table name "VencimentosDescontosADSE" find it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named "SubSonicProviderPessoal", so reads and
				' saves for this type go through that provider's connection. The same name is used
				' again when the schema is registered below.
				Dim schema As New TableSchema.Table("VencimentosDescontosADSE", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				' Table references are qualified as dbo.VencimentosDescontosADSE.
				schema.SchemaName = "dbo"

				' Column order matters: the Add calls below fix the positions 0 to 9 that the
				' typed column properties later read by index. Inserting, removing or reordering a
				' column here shifts every index after it.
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

				' The nine non-key columns all share the same settings: nullable, not
				' auto-increment, not a key, and MaxLength 0 because they are numeric or boolean
				' rather than text.
				Dim colvarAnoDesconto As New TableSchema.TableColumn(schema)
				colvarAnoDesconto.ColumnName = "AnoDesconto"
				colvarAnoDesconto.DataType = DbType.Int32
				colvarAnoDesconto.MaxLength = 0
				colvarAnoDesconto.AutoIncrement = False
				colvarAnoDesconto.IsNullable = True
				colvarAnoDesconto.IsPrimaryKey = False
				colvarAnoDesconto.IsForeignKey = False
				colvarAnoDesconto.IsReadOnly = False
				schema.Columns.Add(colvarAnoDesconto)

				Dim colvarRemuneracao As New TableSchema.TableColumn(schema)
				colvarRemuneracao.ColumnName = "Remuneracao"
				colvarRemuneracao.DataType = DbType.Double
				colvarRemuneracao.MaxLength = 0
				colvarRemuneracao.AutoIncrement = False
				colvarRemuneracao.IsNullable = True
				colvarRemuneracao.IsPrimaryKey = False
				colvarRemuneracao.IsForeignKey = False
				colvarRemuneracao.IsReadOnly = False
				schema.Columns.Add(colvarRemuneracao)

				Dim colvarValorDesconto As New TableSchema.TableColumn(schema)
				colvarValorDesconto.ColumnName = "ValorDesconto"
				colvarValorDesconto.DataType = DbType.Double
				colvarValorDesconto.MaxLength = 0
				colvarValorDesconto.AutoIncrement = False
				colvarValorDesconto.IsNullable = True
				colvarValorDesconto.IsPrimaryKey = False
				colvarValorDesconto.IsForeignKey = False
				colvarValorDesconto.IsReadOnly = False
				schema.Columns.Add(colvarValorDesconto)

				Dim colvarRemuneracaoEntidade As New TableSchema.TableColumn(schema)
				colvarRemuneracaoEntidade.ColumnName = "RemuneracaoEntidade"
				colvarRemuneracaoEntidade.DataType = DbType.Double
				colvarRemuneracaoEntidade.MaxLength = 0
				colvarRemuneracaoEntidade.AutoIncrement = False
				colvarRemuneracaoEntidade.IsNullable = True
				colvarRemuneracaoEntidade.IsPrimaryKey = False
				colvarRemuneracaoEntidade.IsForeignKey = False
				colvarRemuneracaoEntidade.IsReadOnly = False
				schema.Columns.Add(colvarRemuneracaoEntidade)

				Dim colvarMesDesconto As New TableSchema.TableColumn(schema)
				colvarMesDesconto.ColumnName = "MesDesconto"
				colvarMesDesconto.DataType = DbType.Int32
				colvarMesDesconto.MaxLength = 0
				colvarMesDesconto.AutoIncrement = False
				colvarMesDesconto.IsNullable = True
				colvarMesDesconto.IsPrimaryKey = False
				colvarMesDesconto.IsForeignKey = False
				colvarMesDesconto.IsReadOnly = False
				schema.Columns.Add(colvarMesDesconto)

				Dim colvarTipoMovimento As New TableSchema.TableColumn(schema)
				colvarTipoMovimento.ColumnName = "TipoMovimento"
				colvarTipoMovimento.DataType = DbType.Int32
				colvarTipoMovimento.MaxLength = 0
				colvarTipoMovimento.AutoIncrement = False
				colvarTipoMovimento.IsNullable = True
				colvarTipoMovimento.IsPrimaryKey = False
				colvarTipoMovimento.IsForeignKey = False
				colvarTipoMovimento.IsReadOnly = False
				schema.Columns.Add(colvarTipoMovimento)

				Dim colvarValorEntidade As New TableSchema.TableColumn(schema)
				colvarValorEntidade.ColumnName = "ValorEntidade"
				colvarValorEntidade.DataType = DbType.Double
				colvarValorEntidade.MaxLength = 0
				colvarValorEntidade.AutoIncrement = False
				colvarValorEntidade.IsNullable = True
				colvarValorEntidade.IsPrimaryKey = False
				colvarValorEntidade.IsForeignKey = False
				colvarValorEntidade.IsReadOnly = False
				schema.Columns.Add(colvarValorEntidade)

				Dim colvarADSEFacultativa As New TableSchema.TableColumn(schema)
				colvarADSEFacultativa.ColumnName = "ADSEFacultativa"
				colvarADSEFacultativa.DataType = DbType.Boolean
				colvarADSEFacultativa.MaxLength = 0
				colvarADSEFacultativa.AutoIncrement = False
				colvarADSEFacultativa.IsNullable = True
				colvarADSEFacultativa.IsPrimaryKey = False
				colvarADSEFacultativa.IsForeignKey = False
				colvarADSEFacultativa.IsReadOnly = False
				schema.Columns.Add(colvarADSEFacultativa)

				' The key column is added last, at index 9. It is the only non-nullable column.
				Dim colvarPk_VencimentosDescontosADSE As New TableSchema.TableColumn(schema)
				colvarPk_VencimentosDescontosADSE.ColumnName = "PK_VencimentosDescontosADSE"
				colvarPk_VencimentosDescontosADSE.DataType = DbType.Int32
				colvarPk_VencimentosDescontosADSE.MaxLength = 0
				' Marked AutoIncrement, so the database supplies the key value on insert rather
				' than the caller.
				colvarPk_VencimentosDescontosADSE.AutoIncrement = True
				colvarPk_VencimentosDescontosADSE.IsNullable = False
				colvarPk_VencimentosDescontosADSE.IsPrimaryKey = True
				colvarPk_VencimentosDescontosADSE.IsForeignKey = False
				colvarPk_VencimentosDescontosADSE.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentosDescontosADSE)

				' BaseSchema is shared across all instances of the type. It is assigned only after
				' every column has been added, so the Schema property sees a complete table.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosDescontosADSE", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a query against this table. It goes through the Schema property, so the
		''' definition is built if nothing has initialised it yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Each value property is written as an XML attribute. A null column is serialized as 0 or
		''' False, because the getter substitutes that value and the matching HasValue flag is
		''' excluded by XmlIgnore.
		''' </summary>
		<XmlAttribute("Fk_Vencimento")> _
		Public Property Fk_Vencimento() As Integer
			Get
				' The column is read as Nullable(Of Integer), so a database NULL arrives as
				' Nothing instead of failing a cast.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				' NULL and a stored 0 both read back as 0 here. Callers that need to tell the two
				' apart must check Fk_VencimentoHasValue.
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
		''' A flag over the same column, not a separate stored field. Reading it tests the stored
		''' value for NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_VencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first so that setting True can tell whether there is
				' already a value to keep.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				' False clears the column to NULL. True fills in 0 only when the column is NULL
				' and leaves an existing value untouched. For example, if Fk_Vencimento holds 7,
				' setting the flag True keeps 7, while setting it False makes the getter return 0.
				If Not value Then
					SetColumnValue(Columns.Fk_Vencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Vencimento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Follows the same pattern as Fk_Vencimento: an integer view that maps NULL to 0, plus a
		''' HasValue flag that distinguishes NULL from a stored 0.
		''' </summary>
		<XmlAttribute("AnoDesconto")> _
		Public Property AnoDesconto() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoDesconto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoDesconto, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoDescontoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoDesconto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoDesconto)
				If Not value Then
					SetColumnValue(Columns.AnoDesconto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoDesconto, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The Double columns map NULL to 0.0 in the same way. A stored 0.0 and a NULL are
		''' indistinguishable through this property alone.
		''' </summary>
		<XmlAttribute("Remuneracao")> _
		Public Property Remuneracao() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Remuneracao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RemuneracaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Remuneracao)
				If Not value Then
					SetColumnValue(Columns.Remuneracao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Remuneracao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Follows the same NULL-to-0 convention. Use ValorDescontoHasValue to distinguish an
		''' absent amount from a zero one.
		''' </summary>
		<XmlAttribute("ValorDesconto")> _
		Public Property ValorDesconto() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDesconto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDesconto, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorDescontoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDesconto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDesconto)
				If Not value Then
					SetColumnValue(Columns.ValorDesconto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDesconto, 0)
				End If
			End Set
		End Property

		<XmlAttribute("RemuneracaoEntidade")> _
		Public Property RemuneracaoEntidade() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.RemuneracaoEntidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.RemuneracaoEntidade, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RemuneracaoEntidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.RemuneracaoEntidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.RemuneracaoEntidade)
				If Not value Then
					SetColumnValue(Columns.RemuneracaoEntidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RemuneracaoEntidade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' For example, if MesDesconto is NULL, this getter returns 0. Setting MesDescontoHasValue
		''' = True then stores 0, after which the getter still returns 0 but the HasValue flag now
		''' reads True.
		''' </summary>
		<XmlAttribute("MesDesconto")> _
		Public Property MesDesconto() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MesDesconto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.MesDesconto, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MesDescontoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.MesDesconto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MesDesconto)
				If Not value Then
					SetColumnValue(Columns.MesDesconto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MesDesconto, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TipoMovimento")> _
		Public Property TipoMovimento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoMovimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TipoMovimento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TipoMovimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TipoMovimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoMovimento)
				If Not value Then
					SetColumnValue(Columns.TipoMovimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoMovimento, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ValorEntidade")> _
		Public Property ValorEntidade() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorEntidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorEntidade, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorEntidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorEntidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorEntidade)
				If Not value Then
					SetColumnValue(Columns.ValorEntidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorEntidade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The boolean column maps NULL to False, so a NULL and a stored False both read as False.
		''' </summary>
		<XmlAttribute("ADSEFacultativa")> _
		Public Property ADSEFacultativa() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ADSEFacultativa)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ADSEFacultativa, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ADSEFacultativaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ADSEFacultativa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' This setter follows the same three cases as the numeric flags, except that False
				' is the placeholder written when the column is NULL and the flag is set True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ADSEFacultativa)
				If Not value Then
					SetColumnValue(Columns.ADSEFacultativa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ADSEFacultativa, False)
				End If
			End Set
		End Property

		''' <summary>
		''' The key is read as a plain Integer, not as a Nullable, which matches its non-nullable
		''' schema definition. No HasValue flag exists for this column.
		''' </summary>
		<XmlAttribute("Pk_VencimentosDescontosADSE")> _
		Public Property Pk_VencimentosDescontosADSE() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentosDescontosADSE)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentosDescontosADSE, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Returns the column by position rather than by name. Index 0 is valid only because
		''' FK_Vencimento is the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoDescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 depends on Remuneracao being the third column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property RemuneracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ValorDescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property RemuneracaoEntidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property MesDescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property TipoMovimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property ValorEntidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 depends on ADSEFacultativa being the ninth column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property ADSEFacultativaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 is the last position, and it matches the key column being added last in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_VencimentosDescontosADSEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used by the property getters and setters and by
		''' LoadByParam. The strings must match the ColumnName values set in GetTableSchema,
		''' including the capitalised FK_ and PK_ prefixes that differ from the property names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member. This field
			''' satisfies that rule, because every other member is Shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The fields are Shared and mutable rather than constants, so assigning to one of them
			''' elsewhere would redirect every property that reads that column.
			''' </summary>
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared AnoDesconto As String = "AnoDesconto"
			Public Shared Remuneracao As String = "Remuneracao"
			Public Shared ValorDesconto As String = "ValorDesconto"
			Public Shared RemuneracaoEntidade As String = "RemuneracaoEntidade"
			Public Shared MesDesconto As String = "MesDesconto"
			Public Shared TipoMovimento As String = "TipoMovimento"
			Public Shared ValorEntidade As String = "ValorEntidade"
			Public Shared ADSEFacultativa As String = "ADSEFacultativa"
			Public Shared Pk_VencimentosDescontosADSE As String = "PK_VencimentosDescontosADSE"
		End Structure
#End Region
	End Class
End Namespace
