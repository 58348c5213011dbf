Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the RubricasDescontaDescontos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RubricasDescontaDesconto
		Inherits ActiveRecord(Of RubricasDescontaDesconto)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds an empty row meant for insertion. The schema is built first so that SetDefaults
		''' has columns to work on, and MarkNew is called last so that saving inserts rather than
		''' updates.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False skips both default steps, leaving every column unset; passing True applies
		''' the database defaults through ForceDefaults instead of SetDefaults. Either way, the row
		''' is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Single shared step for the ordinary defaults, called only after SetSQLProps has
		''' guaranteed the schema exists.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_RubricaDescontaDesconto equals keyID. Defaults are set first and
		''' then replaced by the loaded values, and the object is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Looks up by any column. columnName should come from the Columns structure, for example
		''' Columns.Fk_Escola with the value 3, so it matches a name registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called by every constructor and by the Schema property; the guard inside GetTableSchema
		''' makes repeated calls do nothing.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access, so the typed column accessors and CreateQuery can be
		''' used before any instance exists.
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
		''' Runs once per type under the IsSchemaInitialized guard. The add order below sets the
		''' indexes 0 to 12 that the typed column accessors rely on, and the primary key is added
		''' sixth, in the middle, so any reordering must be mirrored in those accessors.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The same provider name is used when the finished schema is registered, which
				' ties this table to the SubSonicProviderPessoal connection.
				Dim schema As New TableSchema.Table("RubricasDescontaDescontos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarFk_Rubrica As New TableSchema.TableColumn(schema)
				colvarFk_Rubrica.ColumnName = "FK_Rubrica"
				colvarFk_Rubrica.DataType = DbType.Int32
				colvarFk_Rubrica.MaxLength = 0
				colvarFk_Rubrica.AutoIncrement = False
				colvarFk_Rubrica.IsNullable = True
				colvarFk_Rubrica.IsPrimaryKey = False
				' Named like a reference but declared with IsForeignKey False; the same holds for
				' FK_Escola below.
				colvarFk_Rubrica.IsForeignKey = False
				colvarFk_Rubrica.IsReadOnly = False
				schema.Columns.Add(colvarFk_Rubrica)

				Dim colvarAplicaTaxaReducao As New TableSchema.TableColumn(schema)
				colvarAplicaTaxaReducao.ColumnName = "AplicaTaxaReducao"
				' This is the first of the nullable Boolean columns. Their properties read a null
				' as False, so False alone does not show whether a value was ever stored.
				colvarAplicaTaxaReducao.DataType = DbType.Boolean
				colvarAplicaTaxaReducao.MaxLength = 0
				colvarAplicaTaxaReducao.AutoIncrement = False
				colvarAplicaTaxaReducao.IsNullable = True
				colvarAplicaTaxaReducao.IsPrimaryKey = False
				colvarAplicaTaxaReducao.IsForeignKey = False
				colvarAplicaTaxaReducao.IsReadOnly = False
				schema.Columns.Add(colvarAplicaTaxaReducao)

				Dim colvarIrs As New TableSchema.TableColumn(schema)
				colvarIrs.ColumnName = "Irs"
				colvarIrs.DataType = DbType.Boolean
				colvarIrs.MaxLength = 0
				colvarIrs.AutoIncrement = False
				colvarIrs.IsNullable = True
				colvarIrs.IsPrimaryKey = False
				colvarIrs.IsForeignKey = False
				colvarIrs.IsReadOnly = False
				schema.Columns.Add(colvarIrs)

				Dim colvarSegSocial As New TableSchema.TableColumn(schema)
				colvarSegSocial.ColumnName = "SegSocial"
				colvarSegSocial.DataType = DbType.Boolean
				colvarSegSocial.MaxLength = 0
				colvarSegSocial.AutoIncrement = False
				colvarSegSocial.IsNullable = True
				colvarSegSocial.IsPrimaryKey = False
				colvarSegSocial.IsForeignKey = False
				colvarSegSocial.IsReadOnly = False
				schema.Columns.Add(colvarSegSocial)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				' This is the only non-nullable, auto-increment primary key. Because it is added
				' after FK_Escola, it sits at index 5, and the later columns start at 6.
				Dim colvarPk_RubricaDescontaDesconto As New TableSchema.TableColumn(schema)
				colvarPk_RubricaDescontaDesconto.ColumnName = "PK_RubricaDescontaDesconto"
				colvarPk_RubricaDescontaDesconto.DataType = DbType.Int32
				colvarPk_RubricaDescontaDesconto.MaxLength = 0
				colvarPk_RubricaDescontaDesconto.AutoIncrement = True
				colvarPk_RubricaDescontaDesconto.IsNullable = False
				colvarPk_RubricaDescontaDesconto.IsPrimaryKey = True
				colvarPk_RubricaDescontaDesconto.IsForeignKey = False
				colvarPk_RubricaDescontaDesconto.IsReadOnly = False
				schema.Columns.Add(colvarPk_RubricaDescontaDesconto)

				Dim colvarCga As New TableSchema.TableColumn(schema)
				colvarCga.ColumnName = "Cga"
				colvarCga.DataType = DbType.Boolean
				colvarCga.MaxLength = 0
				colvarCga.AutoIncrement = False
				colvarCga.IsNullable = True
				colvarCga.IsPrimaryKey = False
				colvarCga.IsForeignKey = False
				colvarCga.IsReadOnly = False
				schema.Columns.Add(colvarCga)

				Dim colvarAdse As New TableSchema.TableColumn(schema)
				colvarAdse.ColumnName = "Adse"
				colvarAdse.DataType = DbType.Boolean
				colvarAdse.MaxLength = 0
				colvarAdse.AutoIncrement = False
				colvarAdse.IsNullable = True
				colvarAdse.IsPrimaryKey = False
				colvarAdse.IsForeignKey = False
				colvarAdse.IsReadOnly = False
				schema.Columns.Add(colvarAdse)

				Dim colvarINSS As New TableSchema.TableColumn(schema)
				colvarINSS.ColumnName = "INSS"
				colvarINSS.DataType = DbType.Boolean
				colvarINSS.MaxLength = 0
				colvarINSS.AutoIncrement = False
				colvarINSS.IsNullable = True
				colvarINSS.IsPrimaryKey = False
				colvarINSS.IsForeignKey = False
				colvarINSS.IsReadOnly = False
				schema.Columns.Add(colvarINSS)

				' This column and IRTValorAcimaDe are nullable Doubles paired with the Boolean
				' INSS and IRT columns; a null here reads as 0.
				Dim colvarINSSValorAcimaDe As New TableSchema.TableColumn(schema)
				colvarINSSValorAcimaDe.ColumnName = "INSSValorAcimaDe"
				colvarINSSValorAcimaDe.DataType = DbType.Double
				colvarINSSValorAcimaDe.MaxLength = 0
				colvarINSSValorAcimaDe.AutoIncrement = False
				colvarINSSValorAcimaDe.IsNullable = True
				colvarINSSValorAcimaDe.IsPrimaryKey = False
				colvarINSSValorAcimaDe.IsForeignKey = False
				colvarINSSValorAcimaDe.IsReadOnly = False
				schema.Columns.Add(colvarINSSValorAcimaDe)

				Dim colvarIRT As New TableSchema.TableColumn(schema)
				colvarIRT.ColumnName = "IRT"
				colvarIRT.DataType = DbType.Boolean
				colvarIRT.MaxLength = 0
				colvarIRT.AutoIncrement = False
				colvarIRT.IsNullable = True
				colvarIRT.IsPrimaryKey = False
				colvarIRT.IsForeignKey = False
				colvarIRT.IsReadOnly = False
				schema.Columns.Add(colvarIRT)

				Dim colvarIRTValorAcimaDe As New TableSchema.TableColumn(schema)
				colvarIRTValorAcimaDe.ColumnName = "IRTValorAcimaDe"
				colvarIRTValorAcimaDe.DataType = DbType.Double
				colvarIRTValorAcimaDe.MaxLength = 0
				colvarIRTValorAcimaDe.AutoIncrement = False
				colvarIRTValorAcimaDe.IsNullable = True
				colvarIRTValorAcimaDe.IsPrimaryKey = False
				colvarIRTValorAcimaDe.IsForeignKey = False
				colvarIRTValorAcimaDe.IsReadOnly = False
				schema.Columns.Add(colvarIRTValorAcimaDe)

				' Despite sharing its name with the Boolean AplicaTaxaReducao column, this one is
				' declared as a Double, and its property is typed Double to match.
				Dim colvarAplicaTaxaReducao_Default As New TableSchema.TableColumn(schema)
				colvarAplicaTaxaReducao_Default.ColumnName = "AplicaTaxaReducao_Default"
				colvarAplicaTaxaReducao_Default.DataType = DbType.Double
				colvarAplicaTaxaReducao_Default.MaxLength = 0
				colvarAplicaTaxaReducao_Default.AutoIncrement = False
				colvarAplicaTaxaReducao_Default.IsNullable = True
				colvarAplicaTaxaReducao_Default.IsPrimaryKey = False
				colvarAplicaTaxaReducao_Default.IsForeignKey = False
				colvarAplicaTaxaReducao_Default.IsReadOnly = False
				schema.Columns.Add(colvarAplicaTaxaReducao_Default)

				' Setting BaseSchema stops the Schema property from rebuilding, and registration
				' makes the schema available to the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("RubricasDescontaDescontos", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a fresh Query over the shared schema and builds the schema first if
		''' needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A null reads as 0; use Fk_RubricaHasValue to tell a missing value from a stored 0.
		''' </summary>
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

		''' <summary>
		''' For Boolean columns, the null default is False. Example: a stored null and a stored
		''' False both make AplicaTaxaReducao return False, and only AplicaTaxaReducaoHasValue
		''' separates them.
		''' </summary>
		<XmlAttribute("AplicaTaxaReducao")> _
		Public Property AplicaTaxaReducao() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AplicaTaxaReducao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AplicaTaxaReducao, value)
			End Set
		End Property

		''' <summary>
		''' This property is not serialized, so XML carries only AplicaTaxaReducao. A null is
		''' written as False, and reading the XML back stores False rather than null.
		''' </summary>
		<XmlIgnore()> _
		Public Property AplicaTaxaReducaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AplicaTaxaReducao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to null. Setting True stores False only when the
				' column is null, so a stored True is kept, not overwritten.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AplicaTaxaReducao)
				If Not value Then
					SetColumnValue(Columns.AplicaTaxaReducao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AplicaTaxaReducao, False)
				End If
			End Set
		End Property

		''' <summary>
		''' This property and the Boolean pairs for SegSocial, Cga, Adse, INSS and IRT below follow
		''' the AplicaTaxaReducao pattern, each bound to its own column name.
		''' </summary>
		<XmlAttribute("Irs")> _
		Public Property Irs() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Irs)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Irs, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IrsHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Irs) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Irs)
				If Not value Then
					SetColumnValue(Columns.Irs, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Irs, False)
				End If
			End Set
		End Property

		<XmlAttribute("SegSocial")> _
		Public Property SegSocial() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SegSocial)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SegSocial, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SegSocialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SegSocial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SegSocial)
				If Not value Then
					SetColumnValue(Columns.SegSocial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SegSocial, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer variant of the same pattern: a null reads as 0, and setting Fk_EscolaHasValue to
		''' True on a null column stores 0.
		''' </summary>
		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The value is read as a plain Integer because the column is not nullable; unlike the
		''' other columns, it has no HasValue companion.
		''' </summary>
		<XmlAttribute("Pk_RubricaDescontaDesconto")> _
		Public Property Pk_RubricaDescontaDesconto() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_RubricaDescontaDesconto)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RubricaDescontaDesconto, value)
			End Set
		End Property

		<XmlAttribute("Cga")> _
		Public Property Cga() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Cga)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Cga, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CgaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Cga) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Cga)
				If Not value Then
					SetColumnValue(Columns.Cga, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Cga, False)
				End If
			End Set
		End Property

		<XmlAttribute("Adse")> _
		Public Property Adse() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Adse)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Adse, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AdseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Adse) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Adse)
				If Not value Then
					SetColumnValue(Columns.Adse, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Adse, False)
				End If
			End Set
		End Property

		<XmlAttribute("INSS")> _
		Public Property INSS() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.INSS)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.INSS, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property INSSHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.INSS) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.INSS)
				If Not value Then
					SetColumnValue(Columns.INSS, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.INSS, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Example: a row with INSS True and INSSValorAcimaDe null reads the amount as 0, and
		''' INSSValorAcimaDeHasValue is False until a value, even 0, is assigned.
		''' </summary>
		<XmlAttribute("INSSValorAcimaDe")> _
		Public Property INSSValorAcimaDe() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.INSSValorAcimaDe)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.INSSValorAcimaDe, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores 0.0; a stored amount such as 150.5 is left as it
		''' is.
		''' </summary>
		<XmlIgnore()> _
		Public Property INSSValorAcimaDeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.INSSValorAcimaDe) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.INSSValorAcimaDe)
				If Not value Then
					SetColumnValue(Columns.INSSValorAcimaDe, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.INSSValorAcimaDe, 0)
				End If
			End Set
		End Property

		<XmlAttribute("IRT")> _
		Public Property IRT() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.IRT)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.IRT, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IRTHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.IRT) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.IRT)
				If Not value Then
					SetColumnValue(Columns.IRT, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IRT, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same Double pattern as INSSValorAcimaDe, bound to its own column.
		''' </summary>
		<XmlAttribute("IRTValorAcimaDe")> _
		Public Property IRTValorAcimaDe() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.IRTValorAcimaDe)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.IRTValorAcimaDe, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IRTValorAcimaDeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.IRTValorAcimaDe) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.IRTValorAcimaDe)
				If Not value Then
					SetColumnValue(Columns.IRTValorAcimaDe, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IRTValorAcimaDe, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The property is typed Double to match the schema, so it takes numbers, not True/False; a
		''' null reads as 0.
		''' </summary>
		<XmlAttribute("AplicaTaxaReducao_Default")> _
		Public Property AplicaTaxaReducao_Default() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AplicaTaxaReducao_Default)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.AplicaTaxaReducao_Default, value)
			End Set
		End Property

		''' <summary>
		''' Clearing to null or filling in 0 follows the same rules as the other HasValue setters,
		''' with 0 written as a Double.
		''' </summary>
		<XmlIgnore()> _
		Public Property AplicaTaxaReducao_DefaultHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.AplicaTaxaReducao_Default) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AplicaTaxaReducao_Default)
				If Not value Then
					SetColumnValue(Columns.AplicaTaxaReducao_Default, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AplicaTaxaReducao_Default, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each accessor returns the column at a fixed index, not by name; these indexes follow the
		''' add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_RubricaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AplicaTaxaReducaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property IrsColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property SegSocialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 is the primary key because that column is added sixth. The Boolean and Double
		''' columns added after it therefore run from 6 to 12.
		''' </summary>
		Public Shared ReadOnly Property Pk_RubricaDescontaDescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property CgaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property AdseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property INSSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property INSSValorAcimaDeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property IRTColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property IRTValorAcimaDeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' The last index, 12, belongs to AplicaTaxaReducao_Default because that column is added
		''' last.
		''' </summary>
		Public Shared ReadOnly Property AplicaTaxaReducao_DefaultColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These fields hold the exact database column names used by the property accessors and
		''' LoadByParam. The Fk_ and Pk_ fields map to the FK_ and PK_ stored names, so pass these
		''' fields rather than property names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure needs at least one instance member, and this field meets
			''' that requirement; all the meaningful members are shared.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_Rubrica As String = "FK_Rubrica"
			Public Shared AplicaTaxaReducao As String = "AplicaTaxaReducao"
			Public Shared Irs As String = "Irs"
			Public Shared SegSocial As String = "SegSocial"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Pk_RubricaDescontaDesconto As String = "PK_RubricaDescontaDesconto"
			Public Shared Cga As String = "Cga"
			Public Shared Adse As String = "Adse"
			Public Shared INSS As String = "INSS"
			Public Shared INSSValorAcimaDe As String = "INSSValorAcimaDe"
			Public Shared IRT As String = "IRT"
			Public Shared IRTValorAcimaDe As String = "IRTValorAcimaDe"
			Public Shared AplicaTaxaReducao_Default As String = "AplicaTaxaReducao_Default"
		End Structure
#End Region
	End Class
End Namespace
