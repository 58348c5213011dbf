Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentoOutraMoedaValor table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentoOutraMoedaValor
		Inherits ActiveRecord(Of VencimentoOutraMoedaValor)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new record for insertion. SetSQLProps makes sure the table description exists,
		''' SetDefaults applies the column defaults, and MarkNew makes the next save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. With useDatabaseDefaults False no column gets a default;
		''' with True, ForceDefaults supplies them. MarkNew flags the record as new in both cases.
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
		''' keyID is matched against PK_VencimentoOutraMoedaValor, the only primary-key column in
		''' this schema. Unlike the parameterless constructor, this one does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Looks the record up by one column, for example New("FK_Pessoal", 7). Pass a name from
		''' Columns so that it matches the schema registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Runs at the start of every constructor and from Schema. Repeated calls are cheap because
		''' GetTableSchema does nothing once IsSchemaInitialized is set.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the description on demand, so shared users such as CreateQuery and the typed
		''' column properties need no instance.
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
		''' Declares seven columns in a fixed order and registers the result in the dbo schema with
		''' the SubSonicProviderPessoal provider, under "VencimentoOutraMoedaValor". The typed
		''' column properties use positions 0 to 6 taken from this order. The primary key is added
		''' last, at index 6, whereas in the config table it sits at index 1.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("VencimentoOutraMoedaValor", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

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

				' The three amount columns, ValorFinalEuro, ValorFinalOutraMoeda and ValorSFNMT,
				' are all Double and nullable, so each comes with a HasValue companion property.
				Dim colvarValorFinalEuro As New TableSchema.TableColumn(schema)
				colvarValorFinalEuro.ColumnName = "ValorFinalEuro"
				colvarValorFinalEuro.DataType = DbType.Double
				colvarValorFinalEuro.MaxLength = 0
				colvarValorFinalEuro.AutoIncrement = False
				colvarValorFinalEuro.IsNullable = True
				colvarValorFinalEuro.IsPrimaryKey = False
				colvarValorFinalEuro.IsForeignKey = False
				colvarValorFinalEuro.IsReadOnly = False
				schema.Columns.Add(colvarValorFinalEuro)

				Dim colvarValorFinalOutraMoeda As New TableSchema.TableColumn(schema)
				colvarValorFinalOutraMoeda.ColumnName = "ValorFinalOutraMoeda"
				colvarValorFinalOutraMoeda.DataType = DbType.Double
				colvarValorFinalOutraMoeda.MaxLength = 0
				colvarValorFinalOutraMoeda.AutoIncrement = False
				colvarValorFinalOutraMoeda.IsNullable = True
				colvarValorFinalOutraMoeda.IsPrimaryKey = False
				colvarValorFinalOutraMoeda.IsForeignKey = False
				colvarValorFinalOutraMoeda.IsReadOnly = False
				schema.Columns.Add(colvarValorFinalOutraMoeda)

				Dim colvarValorSFNMT As New TableSchema.TableColumn(schema)
				colvarValorSFNMT.ColumnName = "ValorSFNMT"
				colvarValorSFNMT.DataType = DbType.Double
				colvarValorSFNMT.MaxLength = 0
				colvarValorSFNMT.AutoIncrement = False
				colvarValorSFNMT.IsNullable = True
				colvarValorSFNMT.IsPrimaryKey = False
				colvarValorSFNMT.IsForeignKey = False
				colvarValorSFNMT.IsReadOnly = False
				schema.Columns.Add(colvarValorSFNMT)

				' FK_VencimentoOutraMoedaConfig is an Int32, like PK_VencimentoOutraMoedaConfig in
				' the config table. However, the schema records no foreign-key relation, so
				' nothing in this description ties the two tables together.
				Dim colvarFk_VencimentoOutraMoedaConfig As New TableSchema.TableColumn(schema)
				colvarFk_VencimentoOutraMoedaConfig.ColumnName = "FK_VencimentoOutraMoedaConfig"
				colvarFk_VencimentoOutraMoedaConfig.DataType = DbType.Int32
				colvarFk_VencimentoOutraMoedaConfig.MaxLength = 0
				colvarFk_VencimentoOutraMoedaConfig.AutoIncrement = False
				colvarFk_VencimentoOutraMoedaConfig.IsNullable = True
				colvarFk_VencimentoOutraMoedaConfig.IsPrimaryKey = False
				colvarFk_VencimentoOutraMoedaConfig.IsForeignKey = False
				colvarFk_VencimentoOutraMoedaConfig.IsReadOnly = False
				schema.Columns.Add(colvarFk_VencimentoOutraMoedaConfig)

				' The key is generated by the database (AutoIncrement) and is the only column here
				' that rejects NULL.
				Dim colvarPk_VencimentoOutraMoedaValor As New TableSchema.TableColumn(schema)
				colvarPk_VencimentoOutraMoedaValor.ColumnName = "PK_VencimentoOutraMoedaValor"
				colvarPk_VencimentoOutraMoedaValor.DataType = DbType.Int32
				colvarPk_VencimentoOutraMoedaValor.MaxLength = 0
				colvarPk_VencimentoOutraMoedaValor.AutoIncrement = True
				colvarPk_VencimentoOutraMoedaValor.IsNullable = False
				colvarPk_VencimentoOutraMoedaValor.IsPrimaryKey = True
				colvarPk_VencimentoOutraMoedaValor.IsForeignKey = False
				colvarPk_VencimentoOutraMoedaValor.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentoOutraMoedaValor)

				BaseSchema = schema
				' From here on the provider can resolve the table by name, and BaseSchema supplies
				' it to Schema and CreateQuery.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentoOutraMoedaValor", schema)
			End If
		End Sub

		''' <summary>
		''' Each call creates a fresh query bound to this table's schema. Reading Schema builds the
		''' description first if it does not exist yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute is named "Fk_Pessoal" while the column is "FK_Pessoal", so serialized
		''' XML uses the property casing and Columns holds the database casing. Because
		''' Fk_PessoalHasValue is XmlIgnore, a NULL value travels through XML as 0.
		''' </summary>
		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				' NULL maps to 0 on read. Check Fk_PessoalHasValue when an unset link must be told
				' apart from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True writes 0 only when the column is NULL,
				' so it never overwrites a real value. For example, an FK_Pessoal of 12 stays 12
				' after setting True and becomes NULL after setting False.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Vencimento")> _
		Public Property Fk_Vencimento() As Integer
			Get
				' FK_Vencimento follows the same rule: NULL reads as 0, and Fk_VencimentoHasValue
				' shows which of the two is stored.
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

		<XmlAttribute("ValorFinalEuro")> _
		Public Property ValorFinalEuro() As Double
			Get
				' A NULL ValorFinalEuro reads as 0, so totals built from this property count NULL
				' rows as zero. For example, records holding 10.5, NULL and 4 add up to 14.5.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorFinalEuro)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorFinalEuro, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorFinalEuroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorFinalEuro) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The same HasValue rule applies to a Double column. Setting True on a NULL amount
				' stores 0, while on 99.9 it leaves 99.9.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorFinalEuro)
				If Not value Then
					SetColumnValue(Columns.ValorFinalEuro, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorFinalEuro, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ValorFinalOutraMoeda")> _
		Public Property ValorFinalOutraMoeda() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorFinalOutraMoeda)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				' The setter stores only this column. ValorFinalEuro is not updated from it, so a
				' caller that changes one amount must set the other itself.
				SetColumnValue(Columns.ValorFinalOutraMoeda, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorFinalOutraMoedaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorFinalOutraMoeda) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorFinalOutraMoeda)
				If Not value Then
					SetColumnValue(Columns.ValorFinalOutraMoeda, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorFinalOutraMoeda, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ValorSFNMT")> _
		Public Property ValorSFNMT() As Double
			Get
				' ValorSFNMT follows the same NULL-as-0 read as the other amounts.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorSFNMT)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorSFNMT, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorSFNMTHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorSFNMT) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorSFNMT)
				If Not value Then
					SetColumnValue(Columns.ValorSFNMT, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorSFNMT, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_VencimentoOutraMoedaConfig")> _
		Public Property Fk_VencimentoOutraMoedaConfig() As Integer
			Get
				' The link to a config row reads 0 when NULL.
				' Fk_VencimentoOutraMoedaConfigHasValue distinguishes that from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_VencimentoOutraMoedaConfig)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_VencimentoOutraMoedaConfig, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_VencimentoOutraMoedaConfigHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_VencimentoOutraMoedaConfig) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_VencimentoOutraMoedaConfig)
				If Not value Then
					SetColumnValue(Columns.Fk_VencimentoOutraMoedaConfig, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_VencimentoOutraMoedaConfig, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_VencimentoOutraMoedaValor")> _
		Public Property Pk_VencimentoOutraMoedaValor() As Integer
			Get
				' Read without a Nullable wrapper because the key column is declared non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentoOutraMoedaValor)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentoOutraMoedaValor, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 is FK_Pessoal because it is the first column added in GetTableSchema. These
		''' index lookups do not check the column name.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ValorFinalEuroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ValorFinalOutraMoedaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is ValorSFNMT only as long as the three amount columns keep their order in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property ValorSFNMTColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_VencimentoOutraMoedaConfigColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_VencimentoOutraMoedaValorColumn() As TableSchema.TableColumn
			Get
				' Index 6 is the last of the seven columns. Inserting a column before the key in
				' GetTableSchema would shift it and make this property return the wrong column.
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x exists only because VB requires a Structure to have an instance member; the shared
		''' strings are what the property accessors pass to GetColumnValue and SetColumnValue. Each
		''' string must equal the ColumnName used in GetTableSchema, such as
		''' "FK_VencimentoOutraMoedaConfig" with upper-case FK, even where the matching property is
		''' spelled Fk_.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared ValorFinalEuro As String = "ValorFinalEuro"
			Public Shared ValorFinalOutraMoeda As String = "ValorFinalOutraMoeda"
			Public Shared ValorSFNMT As String = "ValorSFNMT"
			Public Shared Fk_VencimentoOutraMoedaConfig As String = "FK_VencimentoOutraMoedaConfig"
			Public Shared Pk_VencimentoOutraMoedaValor As String = "PK_VencimentoOutraMoedaValor"
		End Structure
#End Region
	End Class
End Namespace
