Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosDescontosIRSSupl table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosDescontosIRSSupl
		Inherits ActiveRecord(Of VencimentosDescontosIRSSupl)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record. SetSQLProps runs first because SetDefaults needs the column
		''' list, and MarkNew afterwards makes the first save an insert. Any of the nineteen
		''' nullable Double columns, or the nullable FK_Vencimento, that SetDefaults leaves empty
		''' reads back as 0 until assigned.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Bypasses SetDefaults. True lets ForceDefaults pull the database defaults, and False
		''' starts the record with no defaults applied. MarkNew is still called in both cases, so
		''' saving inserts a row.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared default step for the parameterless constructor and both loading constructors; the
		''' Boolean constructor does not call it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are applied first and then overwritten by the loaded row. keyID is matched
		''' against PK_VencimentoDescontoIRSSupl, the only primary key in the schema. Since MarkNew
		''' is not called, a later save follows whatever state LoadByKey leaves.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column; for example, New(Columns.Fk_Vencimento, 42) looks up
		''' "FK_Vencimento". The schema marks no uniqueness on that column, so more than one row may
		''' match, and which row is loaded is up to LoadByParam.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point, so the constructors and the Schema property all reach the same
		''' guarded build in GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Rebuilds only when BaseSchema is Nothing, which lets CreateQuery and the typed column
		''' properties be used without constructing a record first.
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
		''' Describes all twenty-one columns, guarded by IsSchemaInitialized. The Add order matters
		''' because the typed column properties read Schema.Columns by position: FK_Vencimento is 0,
		''' fourteen nullable Double columns fill 1 to 14, the key is 15, and the five TaxaAplicada
		''' columns are 16 to 20. Inserting a column anywhere but the end shifts every index after
		''' it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' This name must match the database table; it is also the key under which the
				' finished schema is registered with the provider at the end of this method.
				Dim schema As New TableSchema.Table("VencimentosDescontosIRSSupl", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Nullable and declared with IsForeignKey False, so despite the name no relation
				' to another table is recorded in this schema.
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

				' Every column from here to ValorTributavelPensoes is a nullable Double with
				' MaxLength 0, since a length limit has no meaning for a numeric type. Index 1.
				Dim colvarValorDescontoFerias As New TableSchema.TableColumn(schema)
				colvarValorDescontoFerias.ColumnName = "ValorDescontoFerias"
				colvarValorDescontoFerias.DataType = DbType.Double
				colvarValorDescontoFerias.MaxLength = 0
				colvarValorDescontoFerias.AutoIncrement = False
				colvarValorDescontoFerias.IsNullable = True
				colvarValorDescontoFerias.IsPrimaryKey = False
				colvarValorDescontoFerias.IsForeignKey = False
				colvarValorDescontoFerias.IsReadOnly = False
				schema.Columns.Add(colvarValorDescontoFerias)

				' Index 2 in Schema.Columns; ValorDescontoNatalColumn relies on that position.
				Dim colvarValorDescontoNatal As New TableSchema.TableColumn(schema)
				colvarValorDescontoNatal.ColumnName = "ValorDescontoNatal"
				colvarValorDescontoNatal.DataType = DbType.Double
				colvarValorDescontoNatal.MaxLength = 0
				colvarValorDescontoNatal.AutoIncrement = False
				colvarValorDescontoNatal.IsNullable = True
				colvarValorDescontoNatal.IsPrimaryKey = False
				colvarValorDescontoNatal.IsForeignKey = False
				colvarValorDescontoNatal.IsReadOnly = False
				schema.Columns.Add(colvarValorDescontoNatal)

				' Index 3, read by ValorDescontoColumn.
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

				' Index 4, with the same nullable Double layout as the other ValorDesconto
				' columns.
				Dim colvarValorDescontoAnosAnteriores As New TableSchema.TableColumn(schema)
				colvarValorDescontoAnosAnteriores.ColumnName = "ValorDescontoAnosAnteriores"
				colvarValorDescontoAnosAnteriores.DataType = DbType.Double
				colvarValorDescontoAnosAnteriores.MaxLength = 0
				colvarValorDescontoAnosAnteriores.AutoIncrement = False
				colvarValorDescontoAnosAnteriores.IsNullable = True
				colvarValorDescontoAnosAnteriores.IsPrimaryKey = False
				colvarValorDescontoAnosAnteriores.IsForeignKey = False
				colvarValorDescontoAnosAnteriores.IsReadOnly = False
				schema.Columns.Add(colvarValorDescontoAnosAnteriores)

				' Index 5, the last of the five ValorDesconto columns.
				Dim colvarValorDescontoPensoes As New TableSchema.TableColumn(schema)
				colvarValorDescontoPensoes.ColumnName = "ValorDescontoPensoes"
				colvarValorDescontoPensoes.DataType = DbType.Double
				colvarValorDescontoPensoes.MaxLength = 0
				colvarValorDescontoPensoes.AutoIncrement = False
				colvarValorDescontoPensoes.IsNullable = True
				colvarValorDescontoPensoes.IsPrimaryKey = False
				colvarValorDescontoPensoes.IsForeignKey = False
				colvarValorDescontoPensoes.IsReadOnly = False
				schema.Columns.Add(colvarValorDescontoPensoes)

				' Index 6. This is the first of the four AcertoRetroativos columns, which are
				' interleaved with the ValorTributavel columns rather than grouped, so their
				' indexes are 6, 10, 11 and 13.
				Dim colvarAcertoRetroativos As New TableSchema.TableColumn(schema)
				colvarAcertoRetroativos.ColumnName = "AcertoRetroativos"
				colvarAcertoRetroativos.DataType = DbType.Double
				colvarAcertoRetroativos.MaxLength = 0
				colvarAcertoRetroativos.AutoIncrement = False
				colvarAcertoRetroativos.IsNullable = True
				colvarAcertoRetroativos.IsPrimaryKey = False
				colvarAcertoRetroativos.IsForeignKey = False
				colvarAcertoRetroativos.IsReadOnly = False
				schema.Columns.Add(colvarAcertoRetroativos)

				' Index 7. ValorTributavel and its Ferias, Natal, AnosAnteriores and Pensoes
				' variants sit at 7, 8, 9, 12 and 14.
				Dim colvarValorTributavel As New TableSchema.TableColumn(schema)
				colvarValorTributavel.ColumnName = "ValorTributavel"
				colvarValorTributavel.DataType = DbType.Double
				colvarValorTributavel.MaxLength = 0
				colvarValorTributavel.AutoIncrement = False
				colvarValorTributavel.IsNullable = True
				colvarValorTributavel.IsPrimaryKey = False
				colvarValorTributavel.IsForeignKey = False
				colvarValorTributavel.IsReadOnly = False
				schema.Columns.Add(colvarValorTributavel)

				' Index 8, directly after ValorTributavel.
				Dim colvarValorTributavelFerias As New TableSchema.TableColumn(schema)
				colvarValorTributavelFerias.ColumnName = "ValorTributavelFerias"
				colvarValorTributavelFerias.DataType = DbType.Double
				colvarValorTributavelFerias.MaxLength = 0
				colvarValorTributavelFerias.AutoIncrement = False
				colvarValorTributavelFerias.IsNullable = True
				colvarValorTributavelFerias.IsPrimaryKey = False
				colvarValorTributavelFerias.IsForeignKey = False
				colvarValorTributavelFerias.IsReadOnly = False
				schema.Columns.Add(colvarValorTributavelFerias)

				' Index 9. AcertoRetroativosFerias follows at 10, so the Ferias and Natal columns
				' alternate between the ValorTributavel and AcertoRetroativos groups.
				Dim colvarValorTributavelNatal As New TableSchema.TableColumn(schema)
				colvarValorTributavelNatal.ColumnName = "ValorTributavelNatal"
				colvarValorTributavelNatal.DataType = DbType.Double
				colvarValorTributavelNatal.MaxLength = 0
				colvarValorTributavelNatal.AutoIncrement = False
				colvarValorTributavelNatal.IsNullable = True
				colvarValorTributavelNatal.IsPrimaryKey = False
				colvarValorTributavelNatal.IsForeignKey = False
				colvarValorTributavelNatal.IsReadOnly = False
				schema.Columns.Add(colvarValorTributavelNatal)

				' Index 10, placed after ValorTributavelNatal rather than beside
				' AcertoRetroativos.
				Dim colvarAcertoRetroativosFerias As New TableSchema.TableColumn(schema)
				colvarAcertoRetroativosFerias.ColumnName = "AcertoRetroativosFerias"
				colvarAcertoRetroativosFerias.DataType = DbType.Double
				colvarAcertoRetroativosFerias.MaxLength = 0
				colvarAcertoRetroativosFerias.AutoIncrement = False
				colvarAcertoRetroativosFerias.IsNullable = True
				colvarAcertoRetroativosFerias.IsPrimaryKey = False
				colvarAcertoRetroativosFerias.IsForeignKey = False
				colvarAcertoRetroativosFerias.IsReadOnly = False
				schema.Columns.Add(colvarAcertoRetroativosFerias)

				' Index 11, AcertoRetroativosNatal.
				Dim colvarAcertoRetroativosNatal As New TableSchema.TableColumn(schema)
				colvarAcertoRetroativosNatal.ColumnName = "AcertoRetroativosNatal"
				colvarAcertoRetroativosNatal.DataType = DbType.Double
				colvarAcertoRetroativosNatal.MaxLength = 0
				colvarAcertoRetroativosNatal.AutoIncrement = False
				colvarAcertoRetroativosNatal.IsNullable = True
				colvarAcertoRetroativosNatal.IsPrimaryKey = False
				colvarAcertoRetroativosNatal.IsForeignKey = False
				colvarAcertoRetroativosNatal.IsReadOnly = False
				schema.Columns.Add(colvarAcertoRetroativosNatal)

				' Index 12, between the two AcertoRetroativos entries at 11 and 13.
				Dim colvarValorTributavelAnosAnteriores As New TableSchema.TableColumn(schema)
				colvarValorTributavelAnosAnteriores.ColumnName = "ValorTributavelAnosAnteriores"
				colvarValorTributavelAnosAnteriores.DataType = DbType.Double
				colvarValorTributavelAnosAnteriores.MaxLength = 0
				colvarValorTributavelAnosAnteriores.AutoIncrement = False
				colvarValorTributavelAnosAnteriores.IsNullable = True
				colvarValorTributavelAnosAnteriores.IsPrimaryKey = False
				colvarValorTributavelAnosAnteriores.IsForeignKey = False
				colvarValorTributavelAnosAnteriores.IsReadOnly = False
				schema.Columns.Add(colvarValorTributavelAnosAnteriores)

				' Index 13, the Pensoes variant of AcertoRetroativos.
				Dim colvarAcertoRetroativosPensoes As New TableSchema.TableColumn(schema)
				colvarAcertoRetroativosPensoes.ColumnName = "AcertoRetroativosPensoes"
				colvarAcertoRetroativosPensoes.DataType = DbType.Double
				colvarAcertoRetroativosPensoes.MaxLength = 0
				colvarAcertoRetroativosPensoes.AutoIncrement = False
				colvarAcertoRetroativosPensoes.IsNullable = True
				colvarAcertoRetroativosPensoes.IsPrimaryKey = False
				colvarAcertoRetroativosPensoes.IsForeignKey = False
				colvarAcertoRetroativosPensoes.IsReadOnly = False
				schema.Columns.Add(colvarAcertoRetroativosPensoes)

				' Index 14, the last Double column before the key.
				Dim colvarValorTributavelPensoes As New TableSchema.TableColumn(schema)
				colvarValorTributavelPensoes.ColumnName = "ValorTributavelPensoes"
				colvarValorTributavelPensoes.DataType = DbType.Double
				colvarValorTributavelPensoes.MaxLength = 0
				colvarValorTributavelPensoes.AutoIncrement = False
				colvarValorTributavelPensoes.IsNullable = True
				colvarValorTributavelPensoes.IsPrimaryKey = False
				colvarValorTributavelPensoes.IsForeignKey = False
				colvarValorTributavelPensoes.IsReadOnly = False
				schema.Columns.Add(colvarValorTributavelPensoes)

				' The only primary key, auto-incremented and non-nullable, so the database
				' supplies its value on insert. It sits at index 15, after the amount columns
				' rather than first, so code must not assume the key is column 0.
				Dim colvarPk_VencimentoDescontoIRSSupl As New TableSchema.TableColumn(schema)
				colvarPk_VencimentoDescontoIRSSupl.ColumnName = "PK_VencimentoDescontoIRSSupl"
				colvarPk_VencimentoDescontoIRSSupl.DataType = DbType.Int32
				colvarPk_VencimentoDescontoIRSSupl.MaxLength = 0
				colvarPk_VencimentoDescontoIRSSupl.AutoIncrement = True
				colvarPk_VencimentoDescontoIRSSupl.IsNullable = False
				colvarPk_VencimentoDescontoIRSSupl.IsPrimaryKey = True
				colvarPk_VencimentoDescontoIRSSupl.IsForeignKey = False
				colvarPk_VencimentoDescontoIRSSupl.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentoDescontoIRSSupl)

				' Index 16. From here, five nullable Double TaxaAplicada columns run in the suffix
				' order plain, Ferias, Natal, Pensoes, AnosAnteriores, which differs from the
				' order the ValorDesconto columns use.
				Dim colvarTaxaAplicada As New TableSchema.TableColumn(schema)
				colvarTaxaAplicada.ColumnName = "TaxaAplicada"
				colvarTaxaAplicada.DataType = DbType.Double
				colvarTaxaAplicada.MaxLength = 0
				colvarTaxaAplicada.AutoIncrement = False
				colvarTaxaAplicada.IsNullable = True
				colvarTaxaAplicada.IsPrimaryKey = False
				colvarTaxaAplicada.IsForeignKey = False
				colvarTaxaAplicada.IsReadOnly = False
				schema.Columns.Add(colvarTaxaAplicada)

				' Index 17.
				Dim colvarTaxaAplicadaFerias As New TableSchema.TableColumn(schema)
				colvarTaxaAplicadaFerias.ColumnName = "TaxaAplicadaFerias"
				colvarTaxaAplicadaFerias.DataType = DbType.Double
				colvarTaxaAplicadaFerias.MaxLength = 0
				colvarTaxaAplicadaFerias.AutoIncrement = False
				colvarTaxaAplicadaFerias.IsNullable = True
				colvarTaxaAplicadaFerias.IsPrimaryKey = False
				colvarTaxaAplicadaFerias.IsForeignKey = False
				colvarTaxaAplicadaFerias.IsReadOnly = False
				schema.Columns.Add(colvarTaxaAplicadaFerias)

				' Index 18.
				Dim colvarTaxaAplicadaNatal As New TableSchema.TableColumn(schema)
				colvarTaxaAplicadaNatal.ColumnName = "TaxaAplicadaNatal"
				colvarTaxaAplicadaNatal.DataType = DbType.Double
				colvarTaxaAplicadaNatal.MaxLength = 0
				colvarTaxaAplicadaNatal.AutoIncrement = False
				colvarTaxaAplicadaNatal.IsNullable = True
				colvarTaxaAplicadaNatal.IsPrimaryKey = False
				colvarTaxaAplicadaNatal.IsForeignKey = False
				colvarTaxaAplicadaNatal.IsReadOnly = False
				schema.Columns.Add(colvarTaxaAplicadaNatal)

				' Index 19; Pensoes precedes AnosAnteriores in this group.
				Dim colvarTaxaAplicadaPensoes As New TableSchema.TableColumn(schema)
				colvarTaxaAplicadaPensoes.ColumnName = "TaxaAplicadaPensoes"
				colvarTaxaAplicadaPensoes.DataType = DbType.Double
				colvarTaxaAplicadaPensoes.MaxLength = 0
				colvarTaxaAplicadaPensoes.AutoIncrement = False
				colvarTaxaAplicadaPensoes.IsNullable = True
				colvarTaxaAplicadaPensoes.IsPrimaryKey = False
				colvarTaxaAplicadaPensoes.IsForeignKey = False
				colvarTaxaAplicadaPensoes.IsReadOnly = False
				schema.Columns.Add(colvarTaxaAplicadaPensoes)

				' Last Add, so index 20; a column appended after this block would take 21 without
				' disturbing any existing index.
				Dim colvarTaxaAplicadaAnosAnteriores As New TableSchema.TableColumn(schema)
				colvarTaxaAplicadaAnosAnteriores.ColumnName = "TaxaAplicadaAnosAnteriores"
				colvarTaxaAplicadaAnosAnteriores.DataType = DbType.Double
				colvarTaxaAplicadaAnosAnteriores.MaxLength = 0
				colvarTaxaAplicadaAnosAnteriores.AutoIncrement = False
				colvarTaxaAplicadaAnosAnteriores.IsNullable = True
				colvarTaxaAplicadaAnosAnteriores.IsPrimaryKey = False
				colvarTaxaAplicadaAnosAnteriores.IsForeignKey = False
				colvarTaxaAplicadaAnosAnteriores.IsReadOnly = False
				schema.Columns.Add(colvarTaxaAplicadaAnosAnteriores)

				' Storing the schema in BaseSchema ends the guarded build. Registering it with the
				' "SubSonicProviderPessoal" provider under the table name lets lookups by that
				' name find the same column list.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosDescontosIRSSupl", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the Schema property, so a query built before any record exists still
		''' triggers the schema build.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Reads through Nullable(Of Integer) so a null FK_Vencimento can be detected and returned
		''' as 0. Because XmlAttribute serializes this getter's result, a null link is also written
		''' to XML as 0.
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
		''' XmlIgnore keeps this flag out of XML. After a serialize and deserialize round trip, a
		''' null FK_Vencimento comes back as a stored 0, and this getter then returns True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_VencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setter trace: False stores Nothing; True with the column null stores 0; True
				' with the column holding 42 leaves 42, so setting True never overwrites a real
				' value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If Not value Then
					SetColumnValue(Columns.Fk_Vencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Vencimento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null ValorDescontoFerias reads 0, and the setter always stores a non-null Double, so
		''' assigning 0 makes ValorDescontoFeriasHasValue True.
		''' </summary>
		<XmlAttribute("ValorDescontoFerias")> _
		Public Property ValorDescontoFerias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoFerias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDescontoFerias, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorDescontoFeriasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoFerias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read before the branch only to decide the True case; with
				' False, the column is cleared whatever it held.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoFerias)
				If Not value Then
					SetColumnValue(Columns.ValorDescontoFerias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDescontoFerias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null ValorDescontoNatal reads 0, so a caller summing amounts treats a missing figure
		''' as zero; for example, null plus 120.5 gives 120.5.
		''' </summary>
		<XmlAttribute("ValorDescontoNatal")> _
		Public Property ValorDescontoNatal() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoNatal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDescontoNatal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorDescontoNatalHasValue() As Boolean
			Get
				' Tests the raw nullable read rather than ValorDescontoNatal, because that getter
				' has already turned null into 0.
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoNatal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoNatal)
				If Not value Then
					SetColumnValue(Columns.ValorDescontoNatal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDescontoNatal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Values are binary floating point, so 0.1 + 0.2 stored here reads back as
		''' 0.30000000000000004, not exactly 0.3.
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
				' Calling with True twice changes nothing further: the first call stores 0 on a
				' null column, and the second sees a value and leaves it.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDesconto)
				If Not value Then
					SetColumnValue(Columns.ValorDesconto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDesconto, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, as for the other ValorDesconto columns; check
		''' ValorDescontoAnosAnterioresHasValue before treating 0 as a recorded amount.
		''' </summary>
		<XmlAttribute("ValorDescontoAnosAnteriores")> _
		Public Property ValorDescontoAnosAnteriores() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoAnosAnteriores)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDescontoAnosAnteriores, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorDescontoAnosAnterioresHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoAnosAnteriores) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoAnosAnteriores)
				If Not value Then
					SetColumnValue(Columns.ValorDescontoAnosAnteriores, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDescontoAnosAnteriores, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' XmlAttribute writes this property as an attribute named ValorDescontoPensoes. Renaming
		''' the property leaves the XML name unchanged unless the attribute string changes too.
		''' </summary>
		<XmlAttribute("ValorDescontoPensoes")> _
		Public Property ValorDescontoPensoes() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoPensoes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDescontoPensoes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorDescontoPensoesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoPensoes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDescontoPensoes)
				If Not value Then
					SetColumnValue(Columns.ValorDescontoPensoes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDescontoPensoes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. Its schema position is 6, while its Ferias, Natal and Pensoes variants
		''' are at 10, 11 and 13.
		''' </summary>
		<XmlAttribute("AcertoRetroativos")> _
		Public Property AcertoRetroativos() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AcertoRetroativos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.AcertoRetroativos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AcertoRetroativosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.AcertoRetroativos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Trace with the column holding 3.5: False sets it to Nothing, after which
				' AcertoRetroativos reads 0 and AcertoRetroativosHasValue reads False.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AcertoRetroativos)
				If Not value Then
					SetColumnValue(Columns.AcertoRetroativos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AcertoRetroativos, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0; the HasValue pair below is the only way to tell that apart from a
		''' stored 0.0.
		''' </summary>
		<XmlAttribute("ValorTributavel")> _
		Public Property ValorTributavel() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorTributavel)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorTributavel, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorTributavelHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorTributavel) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorTributavel)
				If Not value Then
					SetColumnValue(Columns.ValorTributavel, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorTributavel, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The XML attribute name equals the property name, so a serialized record carries
		''' ValorTributavelFerias="0" for both null and zero.
		''' </summary>
		<XmlAttribute("ValorTributavelFerias")> _
		Public Property ValorTributavelFerias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorTributavelFerias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorTributavelFerias, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorTributavelFeriasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorTributavelFerias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorTributavelFerias)
				If Not value Then
					SetColumnValue(Columns.ValorTributavelFerias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorTributavelFerias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' This setter always stores a non-null value and so cannot clear the column; setting
		''' ValorTributavelNatalHasValue to False does that.
		''' </summary>
		<XmlAttribute("ValorTributavelNatal")> _
		Public Property ValorTributavelNatal() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorTributavelNatal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorTributavelNatal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorTributavelNatalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorTributavelNatal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorTributavelNatal)
				If Not value Then
					SetColumnValue(Columns.ValorTributavelNatal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorTributavelNatal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The Nullable(Of Double) read lets a null column be detected and mapped to 0 before a
		''' plain Double is returned.
		''' </summary>
		<XmlAttribute("AcertoRetroativosFerias")> _
		Public Property AcertoRetroativosFerias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AcertoRetroativosFerias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.AcertoRetroativosFerias, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AcertoRetroativosFeriasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.AcertoRetroativosFerias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AcertoRetroativosFerias)
				If Not value Then
					SetColumnValue(Columns.AcertoRetroativosFerias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AcertoRetroativosFerias, 0)
				End If
			End Set
		End Property

		<XmlAttribute("AcertoRetroativosNatal")> _
		Public Property AcertoRetroativosNatal() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AcertoRetroativosNatal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.AcertoRetroativosNatal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AcertoRetroativosNatalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.AcertoRetroativosNatal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AcertoRetroativosNatal)
				If Not value Then
					SetColumnValue(Columns.AcertoRetroativosNatal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AcertoRetroativosNatal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' ValorTributavelAnosAnteriores sits at schema index 12. That matters only for the
		''' index-based typed column property, not for this name-based accessor.
		''' </summary>
		<XmlAttribute("ValorTributavelAnosAnteriores")> _
		Public Property ValorTributavelAnosAnteriores() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorTributavelAnosAnteriores)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorTributavelAnosAnteriores, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorTributavelAnosAnterioresHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorTributavelAnosAnteriores) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorTributavelAnosAnteriores)
				If Not value Then
					SetColumnValue(Columns.ValorTributavelAnosAnteriores, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorTributavelAnosAnteriores, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Lookup by Columns.AcertoRetroativosPensoes keeps this property working if the column
		''' moves in the Add order; only the typed column's index would need changing.
		''' </summary>
		<XmlAttribute("AcertoRetroativosPensoes")> _
		Public Property AcertoRetroativosPensoes() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AcertoRetroativosPensoes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.AcertoRetroativosPensoes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AcertoRetroativosPensoesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.AcertoRetroativosPensoes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AcertoRetroativosPensoes)
				If Not value Then
					SetColumnValue(Columns.AcertoRetroativosPensoes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AcertoRetroativosPensoes, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ValorTributavelPensoes")> _
		Public Property ValorTributavelPensoes() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorTributavelPensoes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorTributavelPensoes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorTributavelPensoesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorTributavelPensoes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' As with every HasValue setter here, True never writes when a figure is already
				' stored, so it cannot reset a value to 0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorTributavelPensoes)
				If Not value Then
					SetColumnValue(Columns.ValorTributavelPensoes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorTributavelPensoes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The key is read as a plain Integer rather than a Nullable, matching its non-nullable
		''' auto-increment schema entry, and it has no HasValue companion.
		''' </summary>
		<XmlAttribute("Pk_VencimentoDescontoIRSSupl")> _
		Public Property Pk_VencimentoDescontoIRSSupl() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentoDescontoIRSSupl)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentoDescontoIRSSupl, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, so a stored 0 and a missing value look the same here;
		''' TaxaAplicadaHasValue separates them.
		''' </summary>
		<XmlAttribute("TaxaAplicada")> _
		Public Property TaxaAplicada() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicada)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaAplicada, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaAplicadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Trace with the column null: True stores 0, after which TaxaAplicada reads 0 and
				' TaxaAplicadaHasValue reads True; False would have left it null.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicada)
				If Not value Then
					SetColumnValue(Columns.TaxaAplicada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaAplicada, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reaches schema index 17 through TaxaAplicadaFeriasColumn, but this accessor itself looks
		''' the column up by name.
		''' </summary>
		<XmlAttribute("TaxaAplicadaFerias")> _
		Public Property TaxaAplicadaFerias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaFerias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaAplicadaFerias, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaAplicadaFeriasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaFerias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaFerias)
				If Not value Then
					SetColumnValue(Columns.TaxaAplicadaFerias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaAplicadaFerias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Serialized as the TaxaAplicadaNatal attribute; null is written as 0 because the getter,
		''' not the raw column, feeds the serializer.
		''' </summary>
		<XmlAttribute("TaxaAplicadaNatal")> _
		Public Property TaxaAplicadaNatal() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaNatal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaAplicadaNatal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaAplicadaNatalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaNatal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaNatal)
				If Not value Then
					SetColumnValue(Columns.TaxaAplicadaNatal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaAplicadaNatal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Assigning 0 here differs from clearing. HasValue stays True after assigning 0 and turns
		''' False only through setting TaxaAplicadaPensoesHasValue to False.
		''' </summary>
		<XmlAttribute("TaxaAplicadaPensoes")> _
		Public Property TaxaAplicadaPensoes() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaPensoes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaAplicadaPensoes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaAplicadaPensoesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaPensoes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaPensoes)
				If Not value Then
					SetColumnValue(Columns.TaxaAplicadaPensoes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaAplicadaPensoes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The last property pair follows the same rules as every nullable column here: null reads
		''' as 0, and the setter writes the value given.
		''' </summary>
		<XmlAttribute("TaxaAplicadaAnosAnteriores")> _
		Public Property TaxaAplicadaAnosAnteriores() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaAnosAnteriores)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaAplicadaAnosAnteriores, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaAplicadaAnosAnterioresHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaAnosAnteriores) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Trace with the column holding 0.23: True leaves 0.23, False clears it, and a
				' later True stores 0, not the earlier 0.23.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaAnosAnteriores)
				If Not value Then
					SetColumnValue(Columns.TaxaAplicadaAnosAnteriores, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaAplicadaAnosAnteriores, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index-based: position 0 is FK_Vencimento only because it is added first in
		''' GetTableSchema. Going through Schema also triggers the build if needed.
		''' </summary>
		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Position 1, the second Add.
		''' </summary>
		Public Shared ReadOnly Property ValorDescontoFeriasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Position 2.
		''' </summary>
		Public Shared ReadOnly Property ValorDescontoNatalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ValorDescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Position 4, just before ValorDescontoPensoes at 5.
		''' </summary>
		Public Shared ReadOnly Property ValorDescontoAnosAnterioresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ValorDescontoPensoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Position 6, the seventh Add.
		''' </summary>
		Public Shared ReadOnly Property AcertoRetroativosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property ValorTributavelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Position 8, right after ValorTributavel at 7.
		''' </summary>
		Public Shared ReadOnly Property ValorTributavelFeriasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property ValorTributavelNatalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Position 10 is AcertoRetroativosFerias because it is added after ValorTributavelNatal,
		''' not next to AcertoRetroativos at 6.
		''' </summary>
		Public Shared ReadOnly Property AcertoRetroativosFeriasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property AcertoRetroativosNatalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Position 12 lies between AcertoRetroativosNatal at 11 and AcertoRetroativosPensoes at
		''' 13.
		''' </summary>
		Public Shared ReadOnly Property ValorTributavelAnosAnterioresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property AcertoRetroativosPensoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Position 14, the last Double column before the key at 15.
		''' </summary>
		Public Shared ReadOnly Property ValorTributavelPensoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		''' <summary>
		''' Position 15: the key is the sixteenth Add, so it is neither first nor last in the column
		''' list.
		''' </summary>
		Public Shared ReadOnly Property Pk_VencimentoDescontoIRSSuplColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		''' <summary>
		''' Positions 16 to 20 hold the TaxaAplicada columns in the order plain, Ferias, Natal,
		''' Pensoes, AnosAnteriores.
		''' </summary>
		Public Shared ReadOnly Property TaxaAplicadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaAplicadaFeriasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaAplicadaNatalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		''' <summary>
		''' Position 19: in the TaxaAplicada group, Pensoes comes before AnosAnteriores, the reverse
		''' of the ValorDesconto order at 4 and 5.
		''' </summary>
		Public Shared ReadOnly Property TaxaAplicadaPensoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaAplicadaAnosAnterioresColumn() As TableSchema.TableColumn
			Get
				' Position 20, the last Add. The collection holds 21 columns, so an index of 21 or
				' more here would be out of range.
				Return Schema.Columns(20)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' These strings are the database column names that every property passes to
			''' GetColumnValue and SetColumnValue, so each must equal the ColumnName set in
			''' GetTableSchema; "FK_Vencimento" is upper-case while the member is Fk_Vencimento.
			''' </summary>
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared ValorDescontoFerias As String = "ValorDescontoFerias"
			Public Shared ValorDescontoNatal As String = "ValorDescontoNatal"
			Public Shared ValorDesconto As String = "ValorDesconto"
			Public Shared ValorDescontoAnosAnteriores As String = "ValorDescontoAnosAnteriores"
			Public Shared ValorDescontoPensoes As String = "ValorDescontoPensoes"
			Public Shared AcertoRetroativos As String = "AcertoRetroativos"
			Public Shared ValorTributavel As String = "ValorTributavel"
			Public Shared ValorTributavelFerias As String = "ValorTributavelFerias"
			Public Shared ValorTributavelNatal As String = "ValorTributavelNatal"
			Public Shared AcertoRetroativosFerias As String = "AcertoRetroativosFerias"
			Public Shared AcertoRetroativosNatal As String = "AcertoRetroativosNatal"
			Public Shared ValorTributavelAnosAnteriores As String = "ValorTributavelAnosAnteriores"
			Public Shared AcertoRetroativosPensoes As String = "AcertoRetroativosPensoes"
			Public Shared ValorTributavelPensoes As String = "ValorTributavelPensoes"
			''' <summary>
			''' The value keeps the database spelling "PK_VencimentoDescontoIRSSupl", with singular
			''' Vencimento and Desconto, while the table name uses VencimentosDescontos.
			''' </summary>
			Public Shared Pk_VencimentoDescontoIRSSupl As String = "PK_VencimentoDescontoIRSSupl"
			Public Shared TaxaAplicada As String = "TaxaAplicada"
			Public Shared TaxaAplicadaFerias As String = "TaxaAplicadaFerias"
			Public Shared TaxaAplicadaNatal As String = "TaxaAplicadaNatal"
			Public Shared TaxaAplicadaPensoes As String = "TaxaAplicadaPensoes"
			''' <summary>
			''' A column added to the table needs an entry here, an Add in GetTableSchema and a
			''' typed column whose index follows the Add order.
			''' </summary>
			Public Shared TaxaAplicadaAnosAnteriores As String = "TaxaAplicadaAnosAnteriores"
		End Structure
#End Region
	End Class
End Namespace
