Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosSubFeriasNatal table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosSubFeriasNatal
		Inherits ActiveRecord(Of VencimentosSubFeriasNatal)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Runs the schema build first, then the schema defaults, then marks the record new. The
		''' later calls assume the fourteen-column schema already exists.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, no defaults are set on any of the fourteen columns;
		''' only True calls ForceDefaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Used by the parameterless, key and column constructors, but not by the Boolean one.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are applied, then the row whose primary key is keyID is loaded. MarkNew is not
		''' called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should come from Columns. For example, Columns.TotalF with 22 looks up a row
		''' whose TotalF is 22.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Entry point for the schema build, used by every constructor and by Schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor, so CreateQuery and the fourteen typed column properties can run before
		''' any instance exists.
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
		''' Builds the VencimentosSubFeriasNatal definition once, behind IsSchemaInitialized, and
		''' registers it with SubSonicProviderPessoal. The key is not the first column: it is added
		''' fifth, so it sits at index 4, between VencimentoBaseNatal and TotalRF. The typed column
		''' properties depend on this exact order, indices 0 through 13.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("VencimentosSubFeriasNatal", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Index 0, a nullable Int32.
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

				' Index 1. TotalF and FK_Vencimento are the only nullable Int32 columns; every
				' other value column is Double, which is why TotalF's property is typed Integer.
				Dim colvarTotalF As New TableSchema.TableColumn(schema)
				colvarTotalF.ColumnName = "TotalF"
				colvarTotalF.DataType = DbType.Int32
				colvarTotalF.MaxLength = 0
				colvarTotalF.AutoIncrement = False
				colvarTotalF.IsNullable = True
				colvarTotalF.IsPrimaryKey = False
				colvarTotalF.IsForeignKey = False
				colvarTotalF.IsReadOnly = False
				schema.Columns.Add(colvarTotalF)

				' Indices 2 and 3, TotalN and VencimentoBaseNatal, are both nullable Double.
				Dim colvarTotalN As New TableSchema.TableColumn(schema)
				colvarTotalN.ColumnName = "TotalN"
				colvarTotalN.DataType = DbType.Double
				colvarTotalN.MaxLength = 0
				colvarTotalN.AutoIncrement = False
				colvarTotalN.IsNullable = True
				colvarTotalN.IsPrimaryKey = False
				colvarTotalN.IsForeignKey = False
				colvarTotalN.IsReadOnly = False
				schema.Columns.Add(colvarTotalN)

				Dim colvarVencimentoBaseNatal As New TableSchema.TableColumn(schema)
				colvarVencimentoBaseNatal.ColumnName = "VencimentoBaseNatal"
				colvarVencimentoBaseNatal.DataType = DbType.Double
				colvarVencimentoBaseNatal.MaxLength = 0
				colvarVencimentoBaseNatal.AutoIncrement = False
				colvarVencimentoBaseNatal.IsNullable = True
				colvarVencimentoBaseNatal.IsPrimaryKey = False
				colvarVencimentoBaseNatal.IsForeignKey = False
				colvarVencimentoBaseNatal.IsReadOnly = False
				schema.Columns.Add(colvarVencimentoBaseNatal)

				' Index 4 is the auto-increment, non-nullable key, which is why
				' Pk_VencimentoSubFeriasNatal reads a plain Integer and has no HasValue companion.
				Dim colvarPk_VencimentoSubFeriasNatal As New TableSchema.TableColumn(schema)
				colvarPk_VencimentoSubFeriasNatal.ColumnName = "PK_VencimentoSubFeriasNatal"
				colvarPk_VencimentoSubFeriasNatal.DataType = DbType.Int32
				colvarPk_VencimentoSubFeriasNatal.MaxLength = 0
				colvarPk_VencimentoSubFeriasNatal.AutoIncrement = True
				colvarPk_VencimentoSubFeriasNatal.IsNullable = False
				colvarPk_VencimentoSubFeriasNatal.IsPrimaryKey = True
				colvarPk_VencimentoSubFeriasNatal.IsForeignKey = False
				colvarPk_VencimentoSubFeriasNatal.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentoSubFeriasNatal)

				' Indices 5 through 13 are all nullable Double columns, added in this order:
				' TotalRF, AlteracoesFacultF, AlteracoesObrigF, TotalRN, AlteracoesFacultN,
				' AlteracoesObrigN, ValorVencBaseFerias, VencimentoBaseFerias, ValorVencBaseNatal.
				Dim colvarTotalRF As New TableSchema.TableColumn(schema)
				colvarTotalRF.ColumnName = "TotalRF"
				colvarTotalRF.DataType = DbType.Double
				colvarTotalRF.MaxLength = 0
				colvarTotalRF.AutoIncrement = False
				colvarTotalRF.IsNullable = True
				colvarTotalRF.IsPrimaryKey = False
				colvarTotalRF.IsForeignKey = False
				colvarTotalRF.IsReadOnly = False
				schema.Columns.Add(colvarTotalRF)

				Dim colvarAlteracoesFacultF As New TableSchema.TableColumn(schema)
				colvarAlteracoesFacultF.ColumnName = "AlteracoesFacultF"
				colvarAlteracoesFacultF.DataType = DbType.Double
				colvarAlteracoesFacultF.MaxLength = 0
				colvarAlteracoesFacultF.AutoIncrement = False
				colvarAlteracoesFacultF.IsNullable = True
				colvarAlteracoesFacultF.IsPrimaryKey = False
				colvarAlteracoesFacultF.IsForeignKey = False
				colvarAlteracoesFacultF.IsReadOnly = False
				schema.Columns.Add(colvarAlteracoesFacultF)

				Dim colvarAlteracoesObrigF As New TableSchema.TableColumn(schema)
				colvarAlteracoesObrigF.ColumnName = "AlteracoesObrigF"
				colvarAlteracoesObrigF.DataType = DbType.Double
				colvarAlteracoesObrigF.MaxLength = 0
				colvarAlteracoesObrigF.AutoIncrement = False
				colvarAlteracoesObrigF.IsNullable = True
				colvarAlteracoesObrigF.IsPrimaryKey = False
				colvarAlteracoesObrigF.IsForeignKey = False
				colvarAlteracoesObrigF.IsReadOnly = False
				schema.Columns.Add(colvarAlteracoesObrigF)

				Dim colvarTotalRN As New TableSchema.TableColumn(schema)
				colvarTotalRN.ColumnName = "TotalRN"
				colvarTotalRN.DataType = DbType.Double
				colvarTotalRN.MaxLength = 0
				colvarTotalRN.AutoIncrement = False
				colvarTotalRN.IsNullable = True
				colvarTotalRN.IsPrimaryKey = False
				colvarTotalRN.IsForeignKey = False
				colvarTotalRN.IsReadOnly = False
				schema.Columns.Add(colvarTotalRN)

				Dim colvarAlteracoesFacultN As New TableSchema.TableColumn(schema)
				colvarAlteracoesFacultN.ColumnName = "AlteracoesFacultN"
				colvarAlteracoesFacultN.DataType = DbType.Double
				colvarAlteracoesFacultN.MaxLength = 0
				colvarAlteracoesFacultN.AutoIncrement = False
				colvarAlteracoesFacultN.IsNullable = True
				colvarAlteracoesFacultN.IsPrimaryKey = False
				colvarAlteracoesFacultN.IsForeignKey = False
				colvarAlteracoesFacultN.IsReadOnly = False
				schema.Columns.Add(colvarAlteracoesFacultN)

				Dim colvarAlteracoesObrigN As New TableSchema.TableColumn(schema)
				colvarAlteracoesObrigN.ColumnName = "AlteracoesObrigN"
				colvarAlteracoesObrigN.DataType = DbType.Double
				colvarAlteracoesObrigN.MaxLength = 0
				colvarAlteracoesObrigN.AutoIncrement = False
				colvarAlteracoesObrigN.IsNullable = True
				colvarAlteracoesObrigN.IsPrimaryKey = False
				colvarAlteracoesObrigN.IsForeignKey = False
				colvarAlteracoesObrigN.IsReadOnly = False
				schema.Columns.Add(colvarAlteracoesObrigN)

				Dim colvarValorVencBaseFerias As New TableSchema.TableColumn(schema)
				colvarValorVencBaseFerias.ColumnName = "ValorVencBaseFerias"
				colvarValorVencBaseFerias.DataType = DbType.Double
				colvarValorVencBaseFerias.MaxLength = 0
				colvarValorVencBaseFerias.AutoIncrement = False
				colvarValorVencBaseFerias.IsNullable = True
				colvarValorVencBaseFerias.IsPrimaryKey = False
				colvarValorVencBaseFerias.IsForeignKey = False
				colvarValorVencBaseFerias.IsReadOnly = False
				schema.Columns.Add(colvarValorVencBaseFerias)

				Dim colvarVencimentoBaseFerias As New TableSchema.TableColumn(schema)
				colvarVencimentoBaseFerias.ColumnName = "VencimentoBaseFerias"
				colvarVencimentoBaseFerias.DataType = DbType.Double
				colvarVencimentoBaseFerias.MaxLength = 0
				colvarVencimentoBaseFerias.AutoIncrement = False
				colvarVencimentoBaseFerias.IsNullable = True
				colvarVencimentoBaseFerias.IsPrimaryKey = False
				colvarVencimentoBaseFerias.IsForeignKey = False
				colvarVencimentoBaseFerias.IsReadOnly = False
				schema.Columns.Add(colvarVencimentoBaseFerias)

				Dim colvarValorVencBaseNatal As New TableSchema.TableColumn(schema)
				colvarValorVencBaseNatal.ColumnName = "ValorVencBaseNatal"
				colvarValorVencBaseNatal.DataType = DbType.Double
				colvarValorVencBaseNatal.MaxLength = 0
				colvarValorVencBaseNatal.AutoIncrement = False
				colvarValorVencBaseNatal.IsNullable = True
				colvarValorVencBaseNatal.IsPrimaryKey = False
				colvarValorVencBaseNatal.IsForeignKey = False
				colvarValorVencBaseNatal.IsReadOnly = False
				schema.Columns.Add(colvarValorVencBaseNatal)

				' BaseSchema is set before registering, so Schema returns this object on every
				' later call.
				BaseSchema = schema
				' The registration key is the same table name that was passed to the
				' TableSchema.Table constructor above.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosSubFeriasNatal", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, which triggers the build when needed, so no prior instance is
		''' required.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Fk_Vencimento")> _
		Public Property Fk_Vencimento() As Integer
			Get
				' Null reads as 0, the same as a stored 0; Fk_VencimentoHasValue tells the two
				' apart.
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
		''' XmlIgnore keeps this flag out of XML output. False writes Nothing, while True writes 0
		''' only when the column is null, so an existing value such as 15 survives.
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

		<XmlAttribute("TotalF")> _
		Public Property TotalF() As Integer
			Get
				' Typed Integer, not Double, to match the Int32 type of TotalF in the schema. A
				' null TotalF returns 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TotalF)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TotalF, value)
			End Set
		End Property

		''' <summary>
		''' Same rule as the other flags: a null column plus True becomes 0, a set value plus True
		''' is unchanged, and False clears the column.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalFHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TotalF) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TotalF)
				If Not value Then
					SetColumnValue(Columns.TotalF, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalF, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TotalN")> _
		Public Property TotalN() As Double
			Get
				' Double read; the integer literal 0 widens to 0.0 when the column is null.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalN)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalN, value)
			End Set
		End Property

		''' <summary>
		''' Reading the value before deciding keeps True from overwriting a stored amount such as
		''' 3.5.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalNHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalN) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalN)
				If Not value Then
					SetColumnValue(Columns.TotalN, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalN, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' VencimentoBaseNatal follows the Double pattern, so a null on read gives 0.0.
		''' </summary>
		<XmlAttribute("VencimentoBaseNatal")> _
		Public Property VencimentoBaseNatal() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBaseNatal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.VencimentoBaseNatal, value)
			End Set
		End Property

		''' <summary>
		''' Setting this flag to False is the only way through these properties to store a database
		''' null for VencimentoBaseNatal, since the value setter takes a non-nullable Double.
		''' </summary>
		<XmlIgnore()> _
		Public Property VencimentoBaseNatalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBaseNatal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBaseNatal)
				If Not value Then
					SetColumnValue(Columns.VencimentoBaseNatal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.VencimentoBaseNatal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads a non-nullable Integer with no null check, matching the key's non-nullable,
		''' auto-increment definition.
		''' </summary>
		<XmlAttribute("Pk_VencimentoSubFeriasNatal")> _
		Public Property Pk_VencimentoSubFeriasNatal() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentoSubFeriasNatal)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentoSubFeriasNatal, value)
			End Set
		End Property

		''' <summary>
		''' TotalRF uses the same null-to-0 read. Assigning 0 through the setter stores an actual 0,
		''' not a null.
		''' </summary>
		<XmlAttribute("TotalRF")> _
		Public Property TotalRF() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalRF)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalRF, value)
			End Set
		End Property

		''' <summary>
		''' False writes Nothing; True fills a null TotalRF with 0 and otherwise leaves it alone.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalRFHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalRF) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalRF)
				If Not value Then
					SetColumnValue(Columns.TotalRF, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalRF, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' AlteracoesFacultF, index 6; Nothing becomes 0.0 on read.
		''' </summary>
		<XmlAttribute("AlteracoesFacultF")> _
		Public Property AlteracoesFacultF() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AlteracoesFacultF)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.AlteracoesFacultF, value)
			End Set
		End Property

		''' <summary>
		''' XML output carries only AlteracoesFacultF itself, written as 0 when the column is null,
		''' so the difference between null and zero is not kept in the XML.
		''' </summary>
		<XmlIgnore()> _
		Public Property AlteracoesFacultFHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.AlteracoesFacultF) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AlteracoesFacultF)
				If Not value Then
					SetColumnValue(Columns.AlteracoesFacultF, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AlteracoesFacultF, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' AlteracoesObrigF, index 7, a Double with null mapped to 0.
		''' </summary>
		<XmlAttribute("AlteracoesObrigF")> _
		Public Property AlteracoesObrigF() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AlteracoesObrigF)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.AlteracoesObrigF, value)
			End Set
		End Property

		''' <summary>
		''' Worked example: with the column null, setting True gives 0.0. With the column at 120.5,
		''' setting True keeps 120.5. Setting False gives Nothing in either case.
		''' </summary>
		<XmlIgnore()> _
		Public Property AlteracoesObrigFHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.AlteracoesObrigF) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AlteracoesObrigF)
				If Not value Then
					SetColumnValue(Columns.AlteracoesObrigF, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AlteracoesObrigF, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' TotalRN, index 8. The getter never returns Nothing, so check TotalRNHasValue before
		''' treating 0 as a real total.
		''' </summary>
		<XmlAttribute("TotalRN")> _
		Public Property TotalRN() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalRN)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalRN, value)
			End Set
		End Property

		''' <summary>
		''' Flag for TotalRN, following the same rule: False clears the column, and True fills it
		''' with 0 only if it is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalRNHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalRN) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalRN)
				If Not value Then
					SetColumnValue(Columns.TotalRN, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalRN, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' AlteracoesFacultN, index 9; a null is returned as 0.
		''' </summary>
		<XmlAttribute("AlteracoesFacultN")> _
		Public Property AlteracoesFacultN() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AlteracoesFacultN)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.AlteracoesFacultN, value)
			End Set
		End Property

		''' <summary>
		''' Toggling False then True does not restore an earlier value: 42, then False, gives
		''' Nothing, and then True gives 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AlteracoesFacultNHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.AlteracoesFacultN) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AlteracoesFacultN)
				If Not value Then
					SetColumnValue(Columns.AlteracoesFacultN, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AlteracoesFacultN, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' AlteracoesObrigN, index 10, a Double read with null mapped to 0.
		''' </summary>
		<XmlAttribute("AlteracoesObrigN")> _
		Public Property AlteracoesObrigN() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AlteracoesObrigN)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.AlteracoesObrigN, value)
			End Set
		End Property

		''' <summary>
		''' The value read on the first line of the setter decides whether True writes anything at
		''' all.
		''' </summary>
		<XmlIgnore()> _
		Public Property AlteracoesObrigNHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.AlteracoesObrigN) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AlteracoesObrigN)
				If Not value Then
					SetColumnValue(Columns.AlteracoesObrigN, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AlteracoesObrigN, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' ValorVencBaseFerias, index 11; the setter always stores a real number, never a null.
		''' </summary>
		<XmlAttribute("ValorVencBaseFerias")> _
		Public Property ValorVencBaseFerias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorVencBaseFerias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorVencBaseFerias, value)
			End Set
		End Property

		''' <summary>
		''' Clears ValorVencBaseFerias on False, and seeds it with 0 on True only if it is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorVencBaseFeriasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorVencBaseFerias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorVencBaseFerias)
				If Not value Then
					SetColumnValue(Columns.ValorVencBaseFerias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorVencBaseFerias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' VencimentoBaseFerias, index 12, with the same null-to-0 read.
		''' </summary>
		<XmlAttribute("VencimentoBaseFerias")> _
		Public Property VencimentoBaseFerias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBaseFerias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.VencimentoBaseFerias, value)
			End Set
		End Property

		''' <summary>
		''' Without this flag, a VencimentoBaseFerias of 0 and a null VencimentoBaseFerias look
		''' identical through the value property.
		''' </summary>
		<XmlIgnore()> _
		Public Property VencimentoBaseFeriasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBaseFerias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBaseFerias)
				If Not value Then
					SetColumnValue(Columns.VencimentoBaseFerias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.VencimentoBaseFerias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' ValorVencBaseNatal is the last column, at index 13.
		''' </summary>
		<XmlAttribute("ValorVencBaseNatal")> _
		Public Property ValorVencBaseNatal() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorVencBaseNatal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorVencBaseNatal, value)
			End Set
		End Property

		''' <summary>
		''' Last of the HasValue flags; it follows the same False-clears, True-fills-null rule as
		''' the others.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorVencBaseNatalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorVencBaseNatal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorVencBaseNatal)
				If Not value Then
					SetColumnValue(Columns.ValorVencBaseNatal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorVencBaseNatal, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column accessors return positional entries from Schema.Columns. Each index
		''' mirrors the order of the Add calls in GetTableSchema, starting with FK_Vencimento at 0.
		''' </summary>
		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 is TotalF, the second column added.
		''' </summary>
		Public Shared ReadOnly Property TotalFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property TotalNColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property VencimentoBaseNatalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 rather than 0, because the key is added fifth in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_VencimentoSubFeriasNatalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Indices 5 to 13 continue in Add order, so inserting a column earlier in GetTableSchema
		''' would shift every one of these.
		''' </summary>
		Public Shared ReadOnly Property TotalRFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property AlteracoesFacultFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property AlteracoesObrigFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property TotalRNColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property AlteracoesFacultNColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property AlteracoesObrigNColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property ValorVencBaseFeriasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property VencimentoBaseFeriasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13 is the last of the fourteen columns added.
		''' </summary>
		Public Shared ReadOnly Property ValorVencBaseNatalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x satisfies the VB need for an instance member in a structure. The fourteen shared names
		''' are the lookup keys for GetColumnValue and SetColumnValue and must match GetTableSchema
		''' exactly, including the key name PK_VencimentoSubFeriasNatal as spelled there.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared TotalF As String = "TotalF"
			Public Shared TotalN As String = "TotalN"
			Public Shared VencimentoBaseNatal As String = "VencimentoBaseNatal"
			Public Shared Pk_VencimentoSubFeriasNatal As String = "PK_VencimentoSubFeriasNatal"
			Public Shared TotalRF As String = "TotalRF"
			Public Shared AlteracoesFacultF As String = "AlteracoesFacultF"
			Public Shared AlteracoesObrigF As String = "AlteracoesObrigF"
			Public Shared TotalRN As String = "TotalRN"
			Public Shared AlteracoesFacultN As String = "AlteracoesFacultN"
			Public Shared AlteracoesObrigN As String = "AlteracoesObrigN"
			Public Shared ValorVencBaseFerias As String = "ValorVencBaseFerias"
			Public Shared VencimentoBaseFerias As String = "VencimentoBaseFerias"
			Public Shared ValorVencBaseNatal As String = "ValorVencBaseNatal"
		End Structure
#End Region
	End Class
End Namespace
