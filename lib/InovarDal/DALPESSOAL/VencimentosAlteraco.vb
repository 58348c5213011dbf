Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosAlteracoes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosAlteraco
		Inherits ActiveRecord(Of VencimentosAlteraco)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds or reuses the shared schema first, since SetDefaults and MarkNew depend on the
		''' eighteen column definitions; the object then stands for a new, unsaved row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False no defaults are applied, because SetDefaults is bypassed;
		''' with True, ForceDefaults runs. MarkNew follows in both cases.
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
		''' Defaults are set, then LoadByKey fetches the row whose PK_VencimentosAlteraco equals
		''' keyID.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Finds the row by any column and value instead of the key, for example Columns.Fk_Pessoal
		''' with a person key; the Columns structure lists the accepted names.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching column values; the guard inside
		''' GetTableSchema keeps repeat calls from rebuilding anything.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' When BaseSchema is Nothing the schema is built on the spot, so shared members like the
		''' typed column accessors can be used before any object exists.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Runs only while IsSchemaInitialized is False; the finished table description is
			' stored in BaseSchema and registered once with the SubSonicProviderPessoal provider.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("VencimentosAlteracoes", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order that the typed column accessors depend on:
				' VencimentoBaseAnterior is index 0, and each following Add takes the next index
				' up to 17. Moving one column shifts every index after it.
				Dim colvarVencimentoBaseAnterior As New TableSchema.TableColumn(schema)
				colvarVencimentoBaseAnterior.ColumnName = "VencimentoBaseAnterior"
				colvarVencimentoBaseAnterior.DataType = DbType.Double
				colvarVencimentoBaseAnterior.MaxLength = 0
				colvarVencimentoBaseAnterior.AutoIncrement = False
				colvarVencimentoBaseAnterior.IsNullable = True
				colvarVencimentoBaseAnterior.IsPrimaryKey = False
				colvarVencimentoBaseAnterior.IsForeignKey = False
				colvarVencimentoBaseAnterior.IsReadOnly = False
				schema.Columns.Add(colvarVencimentoBaseAnterior)

				' Index 1. Like the other FK_ columns in this table it is a nullable Int32 with
				' IsForeignKey False in this schema.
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

				' Index 2, nullable Int32.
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

				' Ano at index 3 and Mes at index 4 are both nullable Int32 columns with no range
				' set in the schema.
				Dim colvarAno As New TableSchema.TableColumn(schema)
				colvarAno.ColumnName = "Ano"
				colvarAno.DataType = DbType.Int32
				colvarAno.MaxLength = 0
				colvarAno.AutoIncrement = False
				colvarAno.IsNullable = True
				colvarAno.IsPrimaryKey = False
				colvarAno.IsForeignKey = False
				colvarAno.IsReadOnly = False
				schema.Columns.Add(colvarAno)

				Dim colvarMes As New TableSchema.TableColumn(schema)
				colvarMes.ColumnName = "Mes"
				colvarMes.DataType = DbType.Int32
				colvarMes.MaxLength = 0
				colvarMes.AutoIncrement = False
				colvarMes.IsNullable = True
				colvarMes.IsPrimaryKey = False
				colvarMes.IsForeignKey = False
				colvarMes.IsReadOnly = False
				schema.Columns.Add(colvarMes)

				' Indexes 5 to 7 hold the three Anterior totals, all nullable Double.
				Dim colvarTotalAbonosAnterior As New TableSchema.TableColumn(schema)
				colvarTotalAbonosAnterior.ColumnName = "TotalAbonosAnterior"
				colvarTotalAbonosAnterior.DataType = DbType.Double
				colvarTotalAbonosAnterior.MaxLength = 0
				colvarTotalAbonosAnterior.AutoIncrement = False
				colvarTotalAbonosAnterior.IsNullable = True
				colvarTotalAbonosAnterior.IsPrimaryKey = False
				colvarTotalAbonosAnterior.IsForeignKey = False
				colvarTotalAbonosAnterior.IsReadOnly = False
				schema.Columns.Add(colvarTotalAbonosAnterior)

				Dim colvarTotalDescontosAnterior As New TableSchema.TableColumn(schema)
				colvarTotalDescontosAnterior.ColumnName = "TotalDescontosAnterior"
				colvarTotalDescontosAnterior.DataType = DbType.Double
				colvarTotalDescontosAnterior.MaxLength = 0
				colvarTotalDescontosAnterior.AutoIncrement = False
				colvarTotalDescontosAnterior.IsNullable = True
				colvarTotalDescontosAnterior.IsPrimaryKey = False
				colvarTotalDescontosAnterior.IsForeignKey = False
				colvarTotalDescontosAnterior.IsReadOnly = False
				schema.Columns.Add(colvarTotalDescontosAnterior)

				Dim colvarTotalReceberAnterior As New TableSchema.TableColumn(schema)
				colvarTotalReceberAnterior.ColumnName = "TotalReceberAnterior"
				colvarTotalReceberAnterior.DataType = DbType.Double
				colvarTotalReceberAnterior.MaxLength = 0
				colvarTotalReceberAnterior.AutoIncrement = False
				colvarTotalReceberAnterior.IsNullable = True
				colvarTotalReceberAnterior.IsPrimaryKey = False
				colvarTotalReceberAnterior.IsForeignKey = False
				colvarTotalReceberAnterior.IsReadOnly = False
				schema.Columns.Add(colvarTotalReceberAnterior)

				' Index 8, a nullable String column; MaxLength is 0 here as for every other column
				' in this schema.
				Dim colvarObservacoesAnterior As New TableSchema.TableColumn(schema)
				colvarObservacoesAnterior.ColumnName = "ObservacoesAnterior"
				colvarObservacoesAnterior.DataType = DbType.String
				colvarObservacoesAnterior.MaxLength = 0
				colvarObservacoesAnterior.AutoIncrement = False
				colvarObservacoesAnterior.IsNullable = True
				colvarObservacoesAnterior.IsPrimaryKey = False
				colvarObservacoesAnterior.IsForeignKey = False
				colvarObservacoesAnterior.IsReadOnly = False
				schema.Columns.Add(colvarObservacoesAnterior)

				' Indexes 9 to 13 hold the Actual values, all nullable Double, mirroring the
				' Anterior group except that VencimentoHorarioAnterior is added at the very end.
				Dim colvarVencimentoBaseActual As New TableSchema.TableColumn(schema)
				colvarVencimentoBaseActual.ColumnName = "VencimentoBaseActual"
				colvarVencimentoBaseActual.DataType = DbType.Double
				colvarVencimentoBaseActual.MaxLength = 0
				colvarVencimentoBaseActual.AutoIncrement = False
				colvarVencimentoBaseActual.IsNullable = True
				colvarVencimentoBaseActual.IsPrimaryKey = False
				colvarVencimentoBaseActual.IsForeignKey = False
				colvarVencimentoBaseActual.IsReadOnly = False
				schema.Columns.Add(colvarVencimentoBaseActual)

				Dim colvarVencimentoHorarioActual As New TableSchema.TableColumn(schema)
				colvarVencimentoHorarioActual.ColumnName = "VencimentoHorarioActual"
				colvarVencimentoHorarioActual.DataType = DbType.Double
				colvarVencimentoHorarioActual.MaxLength = 0
				colvarVencimentoHorarioActual.AutoIncrement = False
				colvarVencimentoHorarioActual.IsNullable = True
				colvarVencimentoHorarioActual.IsPrimaryKey = False
				colvarVencimentoHorarioActual.IsForeignKey = False
				colvarVencimentoHorarioActual.IsReadOnly = False
				schema.Columns.Add(colvarVencimentoHorarioActual)

				Dim colvarTotalAbonosActual As New TableSchema.TableColumn(schema)
				colvarTotalAbonosActual.ColumnName = "TotalAbonosActual"
				colvarTotalAbonosActual.DataType = DbType.Double
				colvarTotalAbonosActual.MaxLength = 0
				colvarTotalAbonosActual.AutoIncrement = False
				colvarTotalAbonosActual.IsNullable = True
				colvarTotalAbonosActual.IsPrimaryKey = False
				colvarTotalAbonosActual.IsForeignKey = False
				colvarTotalAbonosActual.IsReadOnly = False
				schema.Columns.Add(colvarTotalAbonosActual)

				Dim colvarTotalDescontosActual As New TableSchema.TableColumn(schema)
				colvarTotalDescontosActual.ColumnName = "TotalDescontosActual"
				colvarTotalDescontosActual.DataType = DbType.Double
				colvarTotalDescontosActual.MaxLength = 0
				colvarTotalDescontosActual.AutoIncrement = False
				colvarTotalDescontosActual.IsNullable = True
				colvarTotalDescontosActual.IsPrimaryKey = False
				colvarTotalDescontosActual.IsForeignKey = False
				colvarTotalDescontosActual.IsReadOnly = False
				schema.Columns.Add(colvarTotalDescontosActual)

				Dim colvarTotalReceberActual As New TableSchema.TableColumn(schema)
				colvarTotalReceberActual.ColumnName = "TotalReceberActual"
				colvarTotalReceberActual.DataType = DbType.Double
				colvarTotalReceberActual.MaxLength = 0
				colvarTotalReceberActual.AutoIncrement = False
				colvarTotalReceberActual.IsNullable = True
				colvarTotalReceberActual.IsPrimaryKey = False
				colvarTotalReceberActual.IsForeignKey = False
				colvarTotalReceberActual.IsReadOnly = False
				schema.Columns.Add(colvarTotalReceberActual)

				' Index 14, the nullable String counterpart of ObservacoesAnterior.
				Dim colvarObservacoesActual As New TableSchema.TableColumn(schema)
				colvarObservacoesActual.ColumnName = "ObservacoesActual"
				colvarObservacoesActual.DataType = DbType.String
				colvarObservacoesActual.MaxLength = 0
				colvarObservacoesActual.AutoIncrement = False
				colvarObservacoesActual.IsNullable = True
				colvarObservacoesActual.IsPrimaryKey = False
				colvarObservacoesActual.IsForeignKey = False
				colvarObservacoesActual.IsReadOnly = False
				schema.Columns.Add(colvarObservacoesActual)

				' Index 15, the only Boolean column, and it is nullable.
				Dim colvarGravouSemRecalcularDesc As New TableSchema.TableColumn(schema)
				colvarGravouSemRecalcularDesc.ColumnName = "GravouSemRecalcularDesc"
				colvarGravouSemRecalcularDesc.DataType = DbType.Boolean
				colvarGravouSemRecalcularDesc.MaxLength = 0
				colvarGravouSemRecalcularDesc.AutoIncrement = False
				colvarGravouSemRecalcularDesc.IsNullable = True
				colvarGravouSemRecalcularDesc.IsPrimaryKey = False
				colvarGravouSemRecalcularDesc.IsForeignKey = False
				colvarGravouSemRecalcularDesc.IsReadOnly = False
				schema.Columns.Add(colvarGravouSemRecalcularDesc)

				' Index 16. The auto-increment, non-nullable key sits after the data columns
				' rather than first, and the database assigns it on insert.
				Dim colvarPk_VencimentosAlteraco As New TableSchema.TableColumn(schema)
				colvarPk_VencimentosAlteraco.ColumnName = "PK_VencimentosAlteraco"
				colvarPk_VencimentosAlteraco.DataType = DbType.Int32
				colvarPk_VencimentosAlteraco.MaxLength = 0
				colvarPk_VencimentosAlteraco.AutoIncrement = True
				colvarPk_VencimentosAlteraco.IsNullable = False
				colvarPk_VencimentosAlteraco.IsPrimaryKey = True
				colvarPk_VencimentosAlteraco.IsForeignKey = False
				colvarPk_VencimentosAlteraco.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentosAlteraco)

				' Added after the key, so it lands at index 17, the highest position in this
				' schema.
				Dim colvarVencimentoHorarioAnterior As New TableSchema.TableColumn(schema)
				colvarVencimentoHorarioAnterior.ColumnName = "VencimentoHorarioAnterior"
				colvarVencimentoHorarioAnterior.DataType = DbType.Double
				colvarVencimentoHorarioAnterior.MaxLength = 0
				colvarVencimentoHorarioAnterior.AutoIncrement = False
				colvarVencimentoHorarioAnterior.IsNullable = True
				colvarVencimentoHorarioAnterior.IsPrimaryKey = False
				colvarVencimentoHorarioAnterior.IsForeignKey = False
				colvarVencimentoHorarioAnterior.IsReadOnly = False
				schema.Columns.Add(colvarVencimentoHorarioAnterior)

				' BaseSchema is set before the provider registration, so the Schema property can
				' return it as soon as this method finishes.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosAlteracoes", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so the query always gets a built schema even if this is the first
		''' call on the class.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A NULL VencimentoBaseAnterior reads as 0.0, so a missing earlier value and a real 0.0
		''' look the same; VencimentoBaseAnteriorHasValue separates them.
		''' </summary>
		<XmlAttribute("VencimentoBaseAnterior")> _
		Public Property VencimentoBaseAnterior() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBaseAnterior)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.VencimentoBaseAnterior, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. False writes NULL; True writes 0 only when the column is NULL, so an
		''' existing 850.5 is left unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property VencimentoBaseAnteriorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBaseAnterior) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBaseAnterior)
				If Not value Then
					SetColumnValue(Columns.VencimentoBaseAnterior, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.VencimentoBaseAnterior, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL comes back as 0, so only Fk_VencimentoHasValue shows whether a link is present.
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
		''' Setting False clears FK_Vencimento to NULL; setting True fills in 0 only if it is
		''' currently NULL.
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
		''' A NULL FK_Pessoal reads as 0; check Fk_PessoalHasValue before treating 0 as a real key.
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
		''' False stores NULL; True stores 0 only when the column is empty, otherwise the existing
		''' key is kept.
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
		''' A NULL Ano becomes 0 in this getter, so 0 means either no value or a stored 0;
		''' AnoHasValue tells which.
		''' </summary>
		<XmlAttribute("Ano")> _
		Public Property Ano() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ano, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized. False clears Ano to NULL; True writes 0 only when it is NULL, so a
		''' stored 2020 stays 2020.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If Not value Then
					SetColumnValue(Columns.Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ano, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns 0 for a NULL Mes; since 0 is also what a caller would see for an unset row,
		''' MesHasValue is the reliable test.
		''' </summary>
		<XmlAttribute("Mes")> _
		Public Property Mes() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Mes, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL; True writes 0 only if the column is NULL, leaving a stored value such
		''' as 7 in place.
		''' </summary>
		<XmlIgnore()> _
		Public Property MesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Mes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If Not value Then
					SetColumnValue(Columns.Mes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0.0; TotalAbonosAnteriorHasValue distinguishes that from a saved zero
		''' total.
		''' </summary>
		<XmlAttribute("TotalAbonosAnterior")> _
		Public Property TotalAbonosAnterior() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalAbonosAnterior)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalAbonosAnterior, value)
			End Set
		End Property

		''' <summary>
		''' False clears the total to NULL; True sets 0 only when empty and never overwrites an
		''' existing amount.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalAbonosAnteriorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalAbonosAnterior) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalAbonosAnterior)
				If Not value Then
					SetColumnValue(Columns.TotalAbonosAnterior, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalAbonosAnterior, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL total becomes 0.0 here; use TotalDescontosAnteriorHasValue to see whether it was
		''' actually stored.
		''' </summary>
		<XmlAttribute("TotalDescontosAnterior")> _
		Public Property TotalDescontosAnterior() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalDescontosAnterior)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalDescontosAnterior, value)
			End Set
		End Property

		''' <summary>
		''' Same rule as the other HasValue setters: False means NULL, True fills 0 only into a NULL
		''' column.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalDescontosAnteriorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalDescontosAnterior) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalDescontosAnterior)
				If Not value Then
					SetColumnValue(Columns.TotalDescontosAnterior, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalDescontosAnterior, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL TotalReceberAnterior reads as 0.0, indistinguishable from a real zero without
		''' TotalReceberAnteriorHasValue.
		''' </summary>
		<XmlAttribute("TotalReceberAnterior")> _
		Public Property TotalReceberAnterior() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalReceberAnterior)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalReceberAnterior, value)
			End Set
		End Property

		''' <summary>
		''' False clears to NULL; True writes 0 only if nothing is stored, so a saved 1200.75 stays
		''' as it is.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalReceberAnteriorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalReceberAnterior) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalReceberAnterior)
				If Not value Then
					SetColumnValue(Columns.TotalReceberAnterior, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalReceberAnterior, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ObservacoesAnterior")> _
		Public Property ObservacoesAnterior() As String
			Get
				' Returned exactly as GetColumnValue gives it; unlike the numeric getters, no
				' replacement value is substituted, and there is no HasValue companion.
				Return GetColumnValue(Of String)(Columns.ObservacoesAnterior)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObservacoesAnterior, value)
			End Set
		End Property

		''' <summary>
		''' A NULL VencimentoBaseActual reads as 0.0; VencimentoBaseActualHasValue shows whether a
		''' value was really saved.
		''' </summary>
		<XmlAttribute("VencimentoBaseActual")> _
		Public Property VencimentoBaseActual() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBaseActual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.VencimentoBaseActual, value)
			End Set
		End Property

		''' <summary>
		''' False stores NULL; True stores 0 only when the column is NULL and keeps any existing
		''' amount.
		''' </summary>
		<XmlIgnore()> _
		Public Property VencimentoBaseActualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBaseActual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBaseActual)
				If Not value Then
					SetColumnValue(Columns.VencimentoBaseActual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.VencimentoBaseActual, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL maps to 0.0, so check VencimentoHorarioActualHasValue before relying on a zero.
		''' </summary>
		<XmlAttribute("VencimentoHorarioActual")> _
		Public Property VencimentoHorarioActual() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoHorarioActual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.VencimentoHorarioActual, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. False writes NULL; True writes 0 only into a NULL column.
		''' </summary>
		<XmlIgnore()> _
		Public Property VencimentoHorarioActualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoHorarioActual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoHorarioActual)
				If Not value Then
					SetColumnValue(Columns.VencimentoHorarioActual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.VencimentoHorarioActual, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Declared last in the schema at index 17 but read here like the other Double columns:
		''' NULL becomes 0.0.
		''' </summary>
		<XmlAttribute("VencimentoHorarioAnterior")> _
		Public Property VencimentoHorarioAnterior() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoHorarioAnterior)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.VencimentoHorarioAnterior, value)
			End Set
		End Property

		''' <summary>
		''' False clears VencimentoHorarioAnterior to NULL; True sets 0 only when it is NULL, so an
		''' existing 12.3 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property VencimentoHorarioAnteriorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoHorarioAnterior) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoHorarioAnterior)
				If Not value Then
					SetColumnValue(Columns.VencimentoHorarioAnterior, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.VencimentoHorarioAnterior, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL TotalAbonosActual reads as 0.0; TotalAbonosActualHasValue separates a missing
		''' total from a zero one.
		''' </summary>
		<XmlAttribute("TotalAbonosActual")> _
		Public Property TotalAbonosActual() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalAbonosActual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalAbonosActual, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL; True writes 0 only if the column is empty.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalAbonosActualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalAbonosActual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalAbonosActual)
				If Not value Then
					SetColumnValue(Columns.TotalAbonosActual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalAbonosActual, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL becomes 0.0 in this getter, so TotalDescontosActualHasValue is needed to tell an
		''' unset total from a zero one.
		''' </summary>
		<XmlAttribute("TotalDescontosActual")> _
		Public Property TotalDescontosActual() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalDescontosActual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalDescontosActual, value)
			End Set
		End Property

		''' <summary>
		''' Setting False stores NULL; setting True fills in 0 only when the column is NULL and
		''' never overwrites a stored figure.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalDescontosActualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalDescontosActual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalDescontosActual)
				If Not value Then
					SetColumnValue(Columns.TotalDescontosActual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalDescontosActual, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL TotalReceberActual reads as 0.0; the HasValue property below shows whether it was
		''' actually stored.
		''' </summary>
		<XmlAttribute("TotalReceberActual")> _
		Public Property TotalReceberActual() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalReceberActual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalReceberActual, value)
			End Set
		End Property

		''' <summary>
		''' False clears to NULL; True sets 0 only if empty, so a stored 980.0 survives.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalReceberActualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalReceberActual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalReceberActual)
				If Not value Then
					SetColumnValue(Columns.TotalReceberActual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalReceberActual, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ObservacoesActual")> _
		Public Property ObservacoesActual() As String
			Get
				' Passes the stored string straight through with no default substituted, matching
				' ObservacoesAnterior.
				Return GetColumnValue(Of String)(Columns.ObservacoesActual)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObservacoesActual, value)
			End Set
		End Property

		<XmlAttribute("GravouSemRecalcularDesc")> _
		Public Property GravouSemRecalcularDesc() As Boolean
			Get
				' A NULL flag reads as False, so False here can mean either not set or explicitly
				' False; GravouSemRecalcularDescHasValue tells them apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.GravouSemRecalcularDesc)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.GravouSemRecalcularDesc, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. False clears the flag to NULL; True writes False only when the
		''' column is NULL, so a stored True is kept rather than reset.
		''' </summary>
		<XmlIgnore()> _
		Public Property GravouSemRecalcularDescHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.GravouSemRecalcularDesc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.GravouSemRecalcularDesc)
				If Not value Then
					SetColumnValue(Columns.GravouSemRecalcularDesc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.GravouSemRecalcularDesc, False)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_VencimentosAlteraco")> _
		Public Property Pk_VencimentosAlteraco() As Integer
			Get
				' Read as a plain Integer without a null check, because the key column is declared
				' non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentosAlteraco)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentosAlteraco, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property VencimentoBaseAnteriorColumn() As TableSchema.TableColumn
			Get
				' Index 0 is VencimentoBaseAnterior, the first column added in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				' Index 1, the second column added.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				' Index 2, FK_Pessoal in the add order.
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				' Index 3, Ano in the add order.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				' Index 4, Mes in the add order.
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property TotalAbonosAnteriorColumn() As TableSchema.TableColumn
			Get
				' Index 5, the first of the Anterior totals.
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property TotalDescontosAnteriorColumn() As TableSchema.TableColumn
			Get
				' Index 6 in the add order.
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property TotalReceberAnteriorColumn() As TableSchema.TableColumn
			Get
				' Index 7 in the add order.
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesAnteriorColumn() As TableSchema.TableColumn
			Get
				' Index 8, the String column added after the Anterior totals.
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property VencimentoBaseActualColumn() As TableSchema.TableColumn
			Get
				' Index 9, the first of the Actual values.
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property VencimentoHorarioActualColumn() As TableSchema.TableColumn
			Get
				' Index 10; VencimentoHorarioAnterior, by contrast, was added at index 17.
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property TotalAbonosActualColumn() As TableSchema.TableColumn
			Get
				' Index 11 in the add order.
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property TotalDescontosActualColumn() As TableSchema.TableColumn
			Get
				' Index 12 in the add order.
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property TotalReceberActualColumn() As TableSchema.TableColumn
			Get
				' Index 13 in the add order.
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesActualColumn() As TableSchema.TableColumn
			Get
				' Index 14, the second String column.
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property GravouSemRecalcularDescColumn() As TableSchema.TableColumn
			Get
				' Index 15, the Boolean column.
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_VencimentosAlteracoColumn() As TableSchema.TableColumn
			Get
				' Index 16; the key was added after all data columns except
				' VencimentoHorarioAnterior, which follows it at 17.
				Return Schema.Columns(16)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Shared column-name strings used by every property; each must match the ColumnName given
		''' in GetTableSchema exactly, though their order here need not follow the schema's index
		''' order.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared VencimentoBaseAnterior As String = "VencimentoBaseAnterior"
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared Ano As String = "Ano"
			Public Shared Mes As String = "Mes"
			Public Shared TotalAbonosAnterior As String = "TotalAbonosAnterior"
			Public Shared TotalDescontosAnterior As String = "TotalDescontosAnterior"
			Public Shared TotalReceberAnterior As String = "TotalReceberAnterior"
			Public Shared ObservacoesAnterior As String = "ObservacoesAnterior"
			Public Shared VencimentoBaseActual As String = "VencimentoBaseActual"
			Public Shared VencimentoHorarioActual As String = "VencimentoHorarioActual"
			Public Shared TotalAbonosActual As String = "TotalAbonosActual"
			Public Shared TotalDescontosActual As String = "TotalDescontosActual"
			Public Shared TotalReceberActual As String = "TotalReceberActual"
			Public Shared ObservacoesActual As String = "ObservacoesActual"
			Public Shared GravouSemRecalcularDesc As String = "GravouSemRecalcularDesc"
			Public Shared Pk_VencimentosAlteraco As String = "PK_VencimentosAlteraco"
			Public Shared VencimentoHorarioAnterior As String = "VencimentoHorarioAnterior"
		End Structure
#End Region
	End Class
End Namespace
