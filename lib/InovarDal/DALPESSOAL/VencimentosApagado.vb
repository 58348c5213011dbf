Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosApagados table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosApagado
		Inherits ActiveRecord(Of VencimentosApagado)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps rows of the VencimentosApagados table (schema dbo, provider
		''' SubSonicProviderPessoal) to SubSonic ActiveRecord objects with twelve columns, ending
		''' with the auto-increment key PK_VencimentosApagado. Construction follows the same order
		''' as the other record classes: SetSQLProps builds and registers the schema once, then
		''' defaults are applied, then the record is either marked new or loaded. Nullable Integer,
		''' Double and DateTime columns read null as 0 or 1 January 1900, and each has a HasValue
		''' property to detect or set null. CreatedByCriacaoVencimento and the key have no HasValue
		''' pair. The typed column accessors depend on the exact order in which GetTableSchema adds
		''' the twelve columns.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is not called here. ForceDefaults runs only for True, so False yields a new
		''' record with neither default step applied.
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
		''' keyID is matched against PK_VencimentosApagado; the schema and defaults are set up
		''' before LoadByKey runs.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName takes a database column name; the Columns structure holds them, for example
		''' Columns.Fk_Pessoal is "FK_Pessoal", not the property spelling.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property call this, so the schema exists before any
		''' column value is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use, so CreateQuery and the shared column accessors can be
		''' called without constructing an instance.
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
			' The guard limits schema creation and provider registration to one run while
			' IsSchemaInitialized stays False.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("VencimentosApagados", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Add calls fixes the indexes used by the typed column accessors:
				' FK_Pessoal 0, FonteFinanciamento 1, FK_Escola 2, Ano 3, Mes 4, FK_Vencimento 5,
				' the three totals 6 to 8, DataCriacaoVencimento 9, CreatedByCriacaoVencimento 10
				' and the key 11.
				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				' Declared with IsForeignKey False, like FK_Escola and FK_Vencimento, so the
				' schema records no link to another table for these columns.
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

				Dim colvarFonteFinanciamento As New TableSchema.TableColumn(schema)
				colvarFonteFinanciamento.ColumnName = "FonteFinanciamento"
				' Declared as Double rather than Int32, so its property reads and writes Double
				' values.
				colvarFonteFinanciamento.DataType = DbType.Double
				colvarFonteFinanciamento.MaxLength = 0
				colvarFonteFinanciamento.AutoIncrement = False
				colvarFonteFinanciamento.IsNullable = True
				colvarFonteFinanciamento.IsPrimaryKey = False
				colvarFonteFinanciamento.IsForeignKey = False
				colvarFonteFinanciamento.IsReadOnly = False
				schema.Columns.Add(colvarFonteFinanciamento)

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

				Dim colvarTotalAbonos As New TableSchema.TableColumn(schema)
				colvarTotalAbonos.ColumnName = "TotalAbonos"
				colvarTotalAbonos.DataType = DbType.Double
				colvarTotalAbonos.MaxLength = 0
				colvarTotalAbonos.AutoIncrement = False
				colvarTotalAbonos.IsNullable = True
				colvarTotalAbonos.IsPrimaryKey = False
				colvarTotalAbonos.IsForeignKey = False
				colvarTotalAbonos.IsReadOnly = False
				schema.Columns.Add(colvarTotalAbonos)

				Dim colvarTotalDescontos As New TableSchema.TableColumn(schema)
				colvarTotalDescontos.ColumnName = "TotalDescontos"
				colvarTotalDescontos.DataType = DbType.Double
				colvarTotalDescontos.MaxLength = 0
				colvarTotalDescontos.AutoIncrement = False
				colvarTotalDescontos.IsNullable = True
				colvarTotalDescontos.IsPrimaryKey = False
				colvarTotalDescontos.IsForeignKey = False
				colvarTotalDescontos.IsReadOnly = False
				schema.Columns.Add(colvarTotalDescontos)

				Dim colvarTotalReceber As New TableSchema.TableColumn(schema)
				colvarTotalReceber.ColumnName = "TotalReceber"
				colvarTotalReceber.DataType = DbType.Double
				colvarTotalReceber.MaxLength = 0
				colvarTotalReceber.AutoIncrement = False
				colvarTotalReceber.IsNullable = True
				colvarTotalReceber.IsPrimaryKey = False
				colvarTotalReceber.IsForeignKey = False
				colvarTotalReceber.IsReadOnly = False
				schema.Columns.Add(colvarTotalReceber)

				' The only DateTime column; its property substitutes 1 January 1900 for null.
				Dim colvarDataCriacaoVencimento As New TableSchema.TableColumn(schema)
				colvarDataCriacaoVencimento.ColumnName = "DataCriacaoVencimento"
				colvarDataCriacaoVencimento.DataType = DbType.DateTime
				colvarDataCriacaoVencimento.MaxLength = 0
				colvarDataCriacaoVencimento.AutoIncrement = False
				colvarDataCriacaoVencimento.IsNullable = True
				colvarDataCriacaoVencimento.IsPrimaryKey = False
				colvarDataCriacaoVencimento.IsForeignKey = False
				colvarDataCriacaoVencimento.IsReadOnly = False
				schema.Columns.Add(colvarDataCriacaoVencimento)

				' The only String column; its property returns the stored value directly, so it
				' can come back as Nothing.
				Dim colvarCreatedByCriacaoVencimento As New TableSchema.TableColumn(schema)
				colvarCreatedByCriacaoVencimento.ColumnName = "CreatedByCriacaoVencimento"
				colvarCreatedByCriacaoVencimento.DataType = DbType.String
				colvarCreatedByCriacaoVencimento.MaxLength = 0
				colvarCreatedByCriacaoVencimento.AutoIncrement = False
				colvarCreatedByCriacaoVencimento.IsNullable = True
				colvarCreatedByCriacaoVencimento.IsPrimaryKey = False
				colvarCreatedByCriacaoVencimento.IsForeignKey = False
				colvarCreatedByCriacaoVencimento.IsReadOnly = False
				schema.Columns.Add(colvarCreatedByCriacaoVencimento)

				' The key comes last here, at index 11, whereas in VencimentosAnosCivi it is index
				' 1; code that assumes the key's index must use the accessor of the right class.
				Dim colvarPk_VencimentosApagado As New TableSchema.TableColumn(schema)
				colvarPk_VencimentosApagado.ColumnName = "PK_VencimentosApagado"
				colvarPk_VencimentosApagado.DataType = DbType.Int32
				colvarPk_VencimentosApagado.MaxLength = 0
				colvarPk_VencimentosApagado.AutoIncrement = True
				colvarPk_VencimentosApagado.IsNullable = False
				colvarPk_VencimentosApagado.IsPrimaryKey = True
				colvarPk_VencimentosApagado.IsForeignKey = False
				colvarPk_VencimentosApagado.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentosApagado)

				' Keeps the schema for this class and registers it with the provider under the
				' table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosApagados", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so a query can be started before any instance exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				' A null FK_Pessoal reads as 0; Fk_PessoalHasValue tells it apart from a stored 0.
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
				' Setting False stores null. Setting True writes 0 only if the column is null, so
				' an existing value such as 42 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FonteFinanciamento")> _
		Public Property FonteFinanciamento() As Double
			Get
				' Null reads as 0.0, indistinguishable here from a stored zero.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FonteFinanciamento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.FonteFinanciamento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FonteFinanciamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.FonteFinanciamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column stores 0; on a column holding 1.5 it changes
				' nothing.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.FonteFinanciamento)
				If Not value Then
					SetColumnValue(Columns.FonteFinanciamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FonteFinanciamento, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' Null reads as 0, the same pattern as Fk_Pessoal.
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
				' Clearing with False stores null; True only replaces a null with 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Ano")> _
		Public Property Ano() As Integer
			Get
				' A null Ano reads as 0; AnoHasValue is the way to tell a missing year from 0.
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

		<XmlIgnore()> _
		Public Property AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True fills a null with 0; an existing year stays unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If Not value Then
					SetColumnValue(Columns.Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Mes")> _
		Public Property Mes() As Integer
			Get
				' A null Mes reads as 0; the property does no range check, so any Integer is
				' stored as given.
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

		<XmlIgnore()> _
		Public Property MesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Mes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores null; True writes 0 only when the column is null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If Not value Then
					SetColumnValue(Columns.Mes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mes, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Vencimento")> _
		Public Property Fk_Vencimento() As Integer
			Get
				' Null reads as 0, so a missing FK_Vencimento and a stored 0 look alike without
				' Fk_VencimentoHasValue.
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

		<XmlAttribute("TotalAbonos")> _
		Public Property TotalAbonos() As Double
			Get
				' Null reads as 0.0; the three totals are stored independently.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalAbonos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalAbonos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TotalAbonosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalAbonos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalAbonos)
				If Not value Then
					SetColumnValue(Columns.TotalAbonos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalAbonos, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TotalDescontos")> _
		Public Property TotalDescontos() As Double
			Get
				' Null reads as 0.0, as with TotalAbonos.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalDescontos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalDescontos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TotalDescontosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalDescontos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalDescontos)
				If Not value Then
					SetColumnValue(Columns.TotalDescontos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalDescontos, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TotalReceber")> _
		Public Property TotalReceber() As Double
			Get
				' Stored and read as given; this class does not derive TotalReceber from
				' TotalAbonos and TotalDescontos.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalReceber)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalReceber, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TotalReceberHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalReceber) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True fills a null total with 0 and leaves an existing one, such as 1200.5,
				' untouched.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalReceber)
				If Not value Then
					SetColumnValue(Columns.TotalReceber, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalReceber, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataCriacaoVencimento")> _
		Public Property DataCriacaoVencimento() As DateTime
			Get
				' A null date reads as 1 January 1900, so callers comparing dates see that value
				' in place of a missing one; DataCriacaoVencimentoHasValue detects the null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataCriacaoVencimento)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataCriacaoVencimento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataCriacaoVencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataCriacaoVencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores null; setting True on a null column writes 1 January 1900,
				' the same value the getter returns for null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataCriacaoVencimento)
				If Not value Then
					SetColumnValue(Columns.DataCriacaoVencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataCriacaoVencimento, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("CreatedByCriacaoVencimento")> _
		Public Property CreatedByCriacaoVencimento() As String
			Get
				' No substitute for null and no HasValue pair, since a String can already carry
				' Nothing.
				Return GetColumnValue(Of String)(Columns.CreatedByCriacaoVencimento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedByCriacaoVencimento, value)
			End Set
		End Property

		<XmlAttribute("Pk_VencimentosApagado")> _
		Public Property Pk_VencimentosApagado() As Integer
			Get
				' Read as a plain Integer with no null check, since the schema declares the key
				' non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentosApagado)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentosApagado, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				' Index 0 holds only while FK_Pessoal is the first column added in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property FonteFinanciamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property TotalAbonosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property TotalDescontosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property TotalReceberColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property DataCriacaoVencimentoColumn() As TableSchema.TableColumn
			Get
				' Index 9 follows the order of the Add calls; adding a column earlier in
				' GetTableSchema would point this at the wrong column.
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByCriacaoVencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_VencimentosApagadoColumn() As TableSchema.TableColumn
			Get
				' The key is the last of the twelve columns, so it sits at index 11.
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names that the properties pass to GetColumnValue and SetColumnValue.
		''' Several fields differ in case from their values, for example Fk_Escola holds
		''' "FK_Escola".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to have at least one instance member; all the
			''' other members are Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared FonteFinanciamento As String = "FonteFinanciamento"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Ano As String = "Ano"
			Public Shared Mes As String = "Mes"
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared TotalAbonos As String = "TotalAbonos"
			Public Shared TotalDescontos As String = "TotalDescontos"
			Public Shared TotalReceber As String = "TotalReceber"
			Public Shared DataCriacaoVencimento As String = "DataCriacaoVencimento"
			Public Shared CreatedByCriacaoVencimento As String = "CreatedByCriacaoVencimento"
			Public Shared Pk_VencimentosApagado As String = "PK_VencimentosApagado"
		End Structure
#End Region
	End Class
End Namespace
