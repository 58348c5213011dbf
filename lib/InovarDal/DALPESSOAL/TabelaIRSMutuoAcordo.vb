Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the TabelaIRSMutuoAcordos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TabelaIRSMutuoAcordo
		Inherits ActiveRecord(Of TabelaIRSMutuoAcordo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Schema setup runs first, then SetDefaults, then MarkNew, so the record starts flagged as
		''' new only after the defaults step has run.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults, and
		''' ForceDefaults runs only when useDatabaseDefaults is True. Passing False gives a new
		''' record with neither defaults step applied.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Indirection used by the parameterless and loading constructors; the Boolean constructor
		''' bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value; MarkNew is not called here, so the
		''' record's new or loaded state is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching a single column, whose name can be taken from the Columns structure,
		''' for example Columns.Taxa with a value of 0.5.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property route through here, so the schema is in place
		''' before any column is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access when BaseSchema is still Nothing, so shared callers
		''' such as CreateQuery and the typed column properties work before any instance exists.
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
		''' Guarded by IsSchemaInitialized, so the column list is built and registered with the
		''' provider only while that flag is false. The order of the Add calls fixes the positions
		''' that the typed column properties read by index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("TabelaIRSMutuoAcordos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Position 0; nullable, which is why the AnoCivil property maps a missing value to
				' 0.
				Dim colvarAnoCivil As New TableSchema.TableColumn(schema)
				colvarAnoCivil.ColumnName = "AnoCivil"
				colvarAnoCivil.DataType = DbType.Int32
				colvarAnoCivil.MaxLength = 0
				colvarAnoCivil.AutoIncrement = False
				colvarAnoCivil.IsNullable = True
				colvarAnoCivil.IsPrimaryKey = False
				colvarAnoCivil.IsForeignKey = False
				colvarAnoCivil.IsReadOnly = False
				schema.Columns.Add(colvarAnoCivil)

				' Position 1; the only column marked as primary key, auto-increment and
				' non-nullable.
				Dim colvarPk_TabelaIRSMutuoAcordo As New TableSchema.TableColumn(schema)
				colvarPk_TabelaIRSMutuoAcordo.ColumnName = "PK_TabelaIRSMutuoAcordo"
				colvarPk_TabelaIRSMutuoAcordo.DataType = DbType.Int32
				colvarPk_TabelaIRSMutuoAcordo.MaxLength = 0
				colvarPk_TabelaIRSMutuoAcordo.AutoIncrement = True
				colvarPk_TabelaIRSMutuoAcordo.IsNullable = False
				colvarPk_TabelaIRSMutuoAcordo.IsPrimaryKey = True
				colvarPk_TabelaIRSMutuoAcordo.IsForeignKey = False
				colvarPk_TabelaIRSMutuoAcordo.IsReadOnly = False
				schema.Columns.Add(colvarPk_TabelaIRSMutuoAcordo)

				' Positions 2 to 4 hold the three nullable Double columns LimiteInferior,
				' LimiteSuperior and Taxa, in that order.
				Dim colvarLimiteInferior As New TableSchema.TableColumn(schema)
				colvarLimiteInferior.ColumnName = "LimiteInferior"
				colvarLimiteInferior.DataType = DbType.Double
				colvarLimiteInferior.MaxLength = 0
				colvarLimiteInferior.AutoIncrement = False
				colvarLimiteInferior.IsNullable = True
				colvarLimiteInferior.IsPrimaryKey = False
				colvarLimiteInferior.IsForeignKey = False
				colvarLimiteInferior.IsReadOnly = False
				schema.Columns.Add(colvarLimiteInferior)

				Dim colvarLimiteSuperior As New TableSchema.TableColumn(schema)
				colvarLimiteSuperior.ColumnName = "LimiteSuperior"
				colvarLimiteSuperior.DataType = DbType.Double
				colvarLimiteSuperior.MaxLength = 0
				colvarLimiteSuperior.AutoIncrement = False
				colvarLimiteSuperior.IsNullable = True
				colvarLimiteSuperior.IsPrimaryKey = False
				colvarLimiteSuperior.IsForeignKey = False
				colvarLimiteSuperior.IsReadOnly = False
				schema.Columns.Add(colvarLimiteSuperior)

				Dim colvarTaxa As New TableSchema.TableColumn(schema)
				colvarTaxa.ColumnName = "Taxa"
				colvarTaxa.DataType = DbType.Double
				colvarTaxa.MaxLength = 0
				colvarTaxa.AutoIncrement = False
				colvarTaxa.IsNullable = True
				colvarTaxa.IsPrimaryKey = False
				colvarTaxa.IsForeignKey = False
				colvarTaxa.IsReadOnly = False
				schema.Columns.Add(colvarTaxa)

				' The same table object is stored as BaseSchema and registered with the provider
				' under the table name, so the Schema property and provider lookups share one
				' instance.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("TabelaIRSMutuoAcordos", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the Schema property, which builds the schema if needed, so a query can be
		''' made before any record is constructed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("AnoCivil")> _
		Public Property AnoCivil() As Integer
			Get
				' A NULL column reads as 0, so 0 alone cannot tell NULL from a stored zero;
				' AnoCivilHasValue makes that distinction.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoCivil, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoCivilHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True writes 0 only if the column is currently
				' NULL and leaves an existing value untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If Not value Then
					SetColumnValue(Columns.AnoCivil, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoCivil, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_TabelaIRSMutuoAcordo")> _
		Public Property Pk_TabelaIRSMutuoAcordo() As Integer
			Get
				' Read as plain Integer rather than Nullable, matching the column's non-nullable
				' declaration.
				Return GetColumnValue(Of Integer)(Columns.Pk_TabelaIRSMutuoAcordo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TabelaIRSMutuoAcordo, value)
			End Set
		End Property

		<XmlAttribute("LimiteInferior")> _
		Public Property LimiteInferior() As Double
			Get
				' Uses the same NULL-to-0 mapping; a NULL LimiteInferior reads 0 while
				' LimiteInferiorHasValue returns False.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.LimiteInferior)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.LimiteInferior, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property LimiteInferiorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.LimiteInferior) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: if LimiteInferior holds 12.5, setting True keeps 12.5. If it is NULL,
				' setting True stores 0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.LimiteInferior)
				If Not value Then
					SetColumnValue(Columns.LimiteInferior, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LimiteInferior, 0)
				End If
			End Set
		End Property

		<XmlAttribute("LimiteSuperior")> _
		Public Property LimiteSuperior() As Double
			Get
				' NULL reads as 0; check LimiteSuperiorHasValue to tell a missing LimiteSuperior
				' from a stored zero.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.LimiteSuperior)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.LimiteSuperior, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property LimiteSuperiorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.LimiteSuperior) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL, while True fills in 0 only when the column is
				' empty.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.LimiteSuperior)
				If Not value Then
					SetColumnValue(Columns.LimiteSuperior, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LimiteSuperior, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Taxa")> _
		Public Property Taxa() As Double
			Get
				' NULL reads as 0 and cannot be told apart from a stored zero here; TaxaHasValue
				' separates the two.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Taxa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Taxa, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Taxa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as the other HasValue setters: a current Taxa of 0.23 survives a True
				' assignment, and only a NULL becomes 0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Taxa)
				If Not value Then
					SetColumnValue(Columns.Taxa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Taxa, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The hard-coded index 0 relies on AnoCivil being the first column added in
		''' GetTableSchema. Reordering those Add calls would make these accessors return the wrong
		''' columns.
		''' </summary>
		Public Shared ReadOnly Property AnoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_TabelaIRSMutuoAcordoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property LimiteInferiorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property LimiteSuperiorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is the last of the five columns added.
		''' </summary>
		Public Shared ReadOnly Property TaxaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column name strings passed to GetColumnValue and SetColumnValue. The
		''' Pk_TabelaIRSMutuoAcordo field holds "PK_TabelaIRSMutuoAcordo", matching the schema's
		''' column name rather than the property's casing.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure needs at least one non-shared member, and this field
			''' provides it.
			''' </summary>
			Dim x As Integer
			Public Shared AnoCivil As String = "AnoCivil"
			Public Shared Pk_TabelaIRSMutuoAcordo As String = "PK_TabelaIRSMutuoAcordo"
			Public Shared LimiteInferior As String = "LimiteInferior"
			Public Shared LimiteSuperior As String = "LimiteSuperior"
			Public Shared Taxa As String = "Taxa"
		End Structure
#End Region
	End Class
End Namespace
