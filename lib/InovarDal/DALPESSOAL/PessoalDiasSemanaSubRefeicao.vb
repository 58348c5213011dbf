Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalDiasSemanaSubRefeicao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalDiasSemanaSubRefeicao
		Inherits ActiveRecord(Of PessoalDiasSemanaSubRefeicao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Constructor for a new record. It ensures the schema, applies SetDefaults, then calls
		''' MarkNew so that saving inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' ForceDefaults runs only when requested. When useDatabaseDefaults is False, no defaults
		''' are applied at all, and SetDefaults is not called on either path.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The parameterless and loading constructors apply SetDefaults through this call, before
		''' MarkNew or the load.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_PessoalDiasSemanaSubRefeicao equals keyID. Defaults are set
		''' first, and MarkNew is not called.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column name. Use the values in the Columns structure so the name matches
		''' the schema exactly, including the upper-case FK_ and PK_ prefixes.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, and so does Schema when BaseSchema is still Nothing.
		''' The IsSchemaInitialized check in GetTableSchema makes repeat calls cheap.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the table metadata on first use, so CreateQuery and the typed-column accessors
		''' need no instance beforehand.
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
		''' Describes dbo.PessoalDiasSemanaSubRefeicao on SubSonicProviderPessoal, adding nine
		''' columns in a fixed order. The typed-column accessors depend on that order, with
		''' FK_Pessoal at index 0 and the key at index 8.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("PessoalDiasSemanaSubRefeicao", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' FK_Pessoal is nullable and not flagged as a foreign key, so this schema records
				' no link to another table.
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

				' SegundaFeira through SextaFeira are five nullable Boolean flags. NULL and False
				' are distinct in the database, although the properties below read both as False.
				Dim colvarSegundaFeira As New TableSchema.TableColumn(schema)
				colvarSegundaFeira.ColumnName = "SegundaFeira"
				colvarSegundaFeira.DataType = DbType.Boolean
				colvarSegundaFeira.MaxLength = 0
				colvarSegundaFeira.AutoIncrement = False
				colvarSegundaFeira.IsNullable = True
				colvarSegundaFeira.IsPrimaryKey = False
				colvarSegundaFeira.IsForeignKey = False
				colvarSegundaFeira.IsReadOnly = False
				schema.Columns.Add(colvarSegundaFeira)

				Dim colvarTercaFeira As New TableSchema.TableColumn(schema)
				colvarTercaFeira.ColumnName = "TercaFeira"
				colvarTercaFeira.DataType = DbType.Boolean
				colvarTercaFeira.MaxLength = 0
				colvarTercaFeira.AutoIncrement = False
				colvarTercaFeira.IsNullable = True
				colvarTercaFeira.IsPrimaryKey = False
				colvarTercaFeira.IsForeignKey = False
				colvarTercaFeira.IsReadOnly = False
				schema.Columns.Add(colvarTercaFeira)

				Dim colvarQuartaFeira As New TableSchema.TableColumn(schema)
				colvarQuartaFeira.ColumnName = "QuartaFeira"
				colvarQuartaFeira.DataType = DbType.Boolean
				colvarQuartaFeira.MaxLength = 0
				colvarQuartaFeira.AutoIncrement = False
				colvarQuartaFeira.IsNullable = True
				colvarQuartaFeira.IsPrimaryKey = False
				colvarQuartaFeira.IsForeignKey = False
				colvarQuartaFeira.IsReadOnly = False
				schema.Columns.Add(colvarQuartaFeira)

				Dim colvarQuintaFeira As New TableSchema.TableColumn(schema)
				colvarQuintaFeira.ColumnName = "QuintaFeira"
				colvarQuintaFeira.DataType = DbType.Boolean
				colvarQuintaFeira.MaxLength = 0
				colvarQuintaFeira.AutoIncrement = False
				colvarQuintaFeira.IsNullable = True
				colvarQuintaFeira.IsPrimaryKey = False
				colvarQuintaFeira.IsForeignKey = False
				colvarQuintaFeira.IsReadOnly = False
				schema.Columns.Add(colvarQuintaFeira)

				Dim colvarSextaFeira As New TableSchema.TableColumn(schema)
				colvarSextaFeira.ColumnName = "SextaFeira"
				colvarSextaFeira.DataType = DbType.Boolean
				colvarSextaFeira.MaxLength = 0
				colvarSextaFeira.AutoIncrement = False
				colvarSextaFeira.IsNullable = True
				colvarSextaFeira.IsPrimaryKey = False
				colvarSextaFeira.IsForeignKey = False
				colvarSextaFeira.IsReadOnly = False
				schema.Columns.Add(colvarSextaFeira)

				Dim colvarRecebe_MultiMoeda As New TableSchema.TableColumn(schema)
				colvarRecebe_MultiMoeda.ColumnName = "Recebe_MultiMoeda"
				colvarRecebe_MultiMoeda.DataType = DbType.Boolean
				colvarRecebe_MultiMoeda.MaxLength = 0
				colvarRecebe_MultiMoeda.AutoIncrement = False
				colvarRecebe_MultiMoeda.IsNullable = True
				colvarRecebe_MultiMoeda.IsPrimaryKey = False
				colvarRecebe_MultiMoeda.IsForeignKey = False
				colvarRecebe_MultiMoeda.IsReadOnly = False
				schema.Columns.Add(colvarRecebe_MultiMoeda)

				' Valor_MultiMoeda is a nullable Double, and MaxLength is 0 as for every column in
				' this table.
				Dim colvarValor_MultiMoeda As New TableSchema.TableColumn(schema)
				colvarValor_MultiMoeda.ColumnName = "Valor_MultiMoeda"
				colvarValor_MultiMoeda.DataType = DbType.Double
				colvarValor_MultiMoeda.MaxLength = 0
				colvarValor_MultiMoeda.AutoIncrement = False
				colvarValor_MultiMoeda.IsNullable = True
				colvarValor_MultiMoeda.IsPrimaryKey = False
				colvarValor_MultiMoeda.IsForeignKey = False
				colvarValor_MultiMoeda.IsReadOnly = False
				schema.Columns.Add(colvarValor_MultiMoeda)

				' The key is added last, at index 8. It is auto-increment and the only column
				' declared non-nullable.
				Dim colvarPk_PessoalDiasSemanaSubRefeicao As New TableSchema.TableColumn(schema)
				colvarPk_PessoalDiasSemanaSubRefeicao.ColumnName = "PK_PessoalDiasSemanaSubRefeicao"
				colvarPk_PessoalDiasSemanaSubRefeicao.DataType = DbType.Int32
				colvarPk_PessoalDiasSemanaSubRefeicao.MaxLength = 0
				colvarPk_PessoalDiasSemanaSubRefeicao.AutoIncrement = True
				colvarPk_PessoalDiasSemanaSubRefeicao.IsNullable = False
				colvarPk_PessoalDiasSemanaSubRefeicao.IsPrimaryKey = True
				colvarPk_PessoalDiasSemanaSubRefeicao.IsForeignKey = False
				colvarPk_PessoalDiasSemanaSubRefeicao.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalDiasSemanaSubRefeicao)

				' BaseSchema is set before the table is registered with the provider under its
				' name, so the Schema accessor sees the finished table.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PessoalDiasSemanaSubRefeicao", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the lazy Schema accessor, so a query can be built with no record loaded.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' NULL reads as 0, which is indistinguishable from a stored 0 here. Fk_PessoalHasValue
		''' tells them apart. The setter always writes the given value.
		''' </summary>
		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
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

		''' <summary>
		''' Setting False writes NULL. Setting True writes 0 only when FK_Pessoal is NULL, so an
		''' existing 42 stays 42. Because this property is XmlIgnore, XML carries only Fk_Pessoal,
		''' with NULL shown as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, the same as a stored False. SegundaFeiraHasValue reports which one
		''' is stored.
		''' </summary>
		<XmlAttribute("SegundaFeira")> _
		Public Property SegundaFeira() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SegundaFeira)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SegundaFeira, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL SegundaFeira stores False, so the getter still returns False and
		''' only HasValue changes. Setting False writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property SegundaFeiraHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SegundaFeira) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SegundaFeira)
				If Not value Then
					SetColumnValue(Columns.SegundaFeira, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SegundaFeira, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same as SegundaFeira: NULL reads as False.
		''' </summary>
		<XmlAttribute("TercaFeira")> _
		Public Property TercaFeira() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TercaFeira)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TercaFeira, value)
			End Set
		End Property

		''' <summary>
		''' Switching on a NULL TercaFeira writes False, and switching it off writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property TercaFeiraHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TercaFeira) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TercaFeira)
				If Not value Then
					SetColumnValue(Columns.TercaFeira, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TercaFeira, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, so a False result can mean NULL or a stored False.
		''' </summary>
		<XmlAttribute("QuartaFeira")> _
		Public Property QuartaFeira() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.QuartaFeira)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.QuartaFeira, value)
			End Set
		End Property

		''' <summary>
		''' Switching on a NULL QuartaFeira stores False, and an existing True is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property QuartaFeiraHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.QuartaFeira) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.QuartaFeira)
				If Not value Then
					SetColumnValue(Columns.QuartaFeira, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.QuartaFeira, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False. Use QuintaFeiraHasValue to separate NULL from a stored False.
		''' </summary>
		<XmlAttribute("QuintaFeira")> _
		Public Property QuintaFeira() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.QuintaFeira)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.QuintaFeira, value)
			End Set
		End Property

		''' <summary>
		''' Switching on a NULL QuintaFeira stores False, and switching it off writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property QuintaFeiraHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.QuintaFeira) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.QuintaFeira)
				If Not value Then
					SetColumnValue(Columns.QuintaFeira, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.QuintaFeira, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, the same as a stored False.
		''' </summary>
		<XmlAttribute("SextaFeira")> _
		Public Property SextaFeira() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SextaFeira)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SextaFeira, value)
			End Set
		End Property

		''' <summary>
		''' Switching on a NULL SextaFeira stores False, and switching it off clears the column to
		''' NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property SextaFeiraHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SextaFeira) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SextaFeira)
				If Not value Then
					SetColumnValue(Columns.SextaFeira, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SextaFeira, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False. Recebe_MultiMoedaHasValue separates NULL from a stored False.
		''' </summary>
		<XmlAttribute("Recebe_MultiMoeda")> _
		Public Property Recebe_MultiMoeda() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Recebe_MultiMoeda)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Recebe_MultiMoeda, value)
			End Set
		End Property

		''' <summary>
		''' Switching on a NULL Recebe_MultiMoeda stores False, and an existing True is left as is.
		''' </summary>
		<XmlIgnore()> _
		Public Property Recebe_MultiMoedaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Recebe_MultiMoeda) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Recebe_MultiMoeda)
				If Not value Then
					SetColumnValue(Columns.Recebe_MultiMoeda, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Recebe_MultiMoeda, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0.0. Check Valor_MultiMoedaHasValue before treating 0.0 as an amount that
		''' was actually recorded.
		''' </summary>
		<XmlAttribute("Valor_MultiMoeda")> _
		Public Property Valor_MultiMoeda() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor_MultiMoeda)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor_MultiMoeda, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes NULL. Setting True on a NULL Valor_MultiMoeda writes 0, and a
		''' stored value such as 3.5 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property Valor_MultiMoedaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor_MultiMoeda) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor_MultiMoeda)
				If Not value Then
					SetColumnValue(Columns.Valor_MultiMoeda, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor_MultiMoeda, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a non-nullable Integer with no NULL handling and no HasValue companion, matching
		''' the column's non-nullable, auto-increment schema entry.
		''' </summary>
		<XmlAttribute("Pk_PessoalDiasSemanaSubRefeicao")> _
		Public Property Pk_PessoalDiasSemanaSubRefeicao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalDiasSemanaSubRefeicao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalDiasSemanaSubRefeicao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These accessors index Schema.Columns by position, so each number must follow the Add
		''' order in GetTableSchema. Adding a column anywhere but the end shifts every later index.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property SegundaFeiraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property TercaFeiraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property QuartaFeiraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property QuintaFeiraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property SextaFeiraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Recebe_MultiMoedaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Valor_MultiMoedaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 matches the key's position as the ninth and last column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_PessoalDiasSemanaSubRefeicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the exact schema column names for this table. Several differ in case from the
		''' property names, for example Pk_PessoalDiasSemanaSubRefeicao holds
		''' "PK_PessoalDiasSemanaSubRefeicao". Pass these values, not the property names, to
		''' GetColumnValue, SetColumnValue or LoadByParam.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to declare at least one instance field. This one
			''' meets that requirement and is not used anywhere in the class.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared SegundaFeira As String = "SegundaFeira"
			Public Shared TercaFeira As String = "TercaFeira"
			Public Shared QuartaFeira As String = "QuartaFeira"
			Public Shared QuintaFeira As String = "QuintaFeira"
			Public Shared SextaFeira As String = "SextaFeira"
			Public Shared Recebe_MultiMoeda As String = "Recebe_MultiMoeda"
			Public Shared Valor_MultiMoeda As String = "Valor_MultiMoeda"
			Public Shared Pk_PessoalDiasSemanaSubRefeicao As String = "PK_PessoalDiasSemanaSubRefeicao"
		End Structure
#End Region
	End Class
End Namespace
