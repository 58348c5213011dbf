Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosDescontosIRS table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosDescontosIR
		Inherits ActiveRecord(Of VencimentosDescontosIR)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a record that matches no stored row yet. The metadata for all 63 columns is
		''' built before the defaults are applied, and the instance finishes flagged as new.
		''' </summary>
		Public Sub New()
			' Must come before any use of column names, because defaults, loads and property
			' access all look columns up in the shared definition it builds.
			SetSQLProps()
			' Applies the base defaults through the private wrapper. The boolean constructor is
			' the one path that bypasses this step.
			InitSetDefaults()
			' Sets the new-row flag. The key and column-loading constructors do not set it,
			' because they represent stored rows.
			MarkNew()
		End Sub

		''' <summary>
		''' With True, ForceDefaults supplies database-side defaults. With False, no defaults of any
		''' kind are applied, since InitSetDefaults is not called on this path. The record is
		''' flagged new either way.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				' Reached only when the caller passed True.
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' One call site for SetDefaults, shared by the default constructor and the two loading
		''' constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads one row by its key, PK_VencimentoDescontoIRS. keyID is typed Object and handed
		''' unchanged to LoadByKey, after the defaults have been set.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a named column instead of the key. Take the name from the Columns structure so
		''' it carries the table spelling; for example, Columns.Fk_Vencimento yields
		''' "FK_Vencimento".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared hook used by all four constructors and by Schema. All it does is reach
		''' GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Shared table definition, built on first access. Because of this lazy step, CreateQuery
		''' and the 63 typed column properties work from shared code without an instance.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' BaseSchema is Nothing only until GetTableSchema assigns it, so later reads skip
				' the build call.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Builds the metadata once per class and skips the work when the base reports the schema
		''' already initialized. The table is VencimentosDescontosIRS while the class is
		''' VencimentosDescontosIR, so anything that looks the definition up by name must use the
		''' table spelling. Columns are added in a fixed order, and the typed column properties
		''' depend on it by index, 0 through 62.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Tied to the SubSonicProviderPessoal provider. The registration at the end
				' repeats this name, and both must stay in step.
				Dim schema As New TableSchema.Table("VencimentosDescontosIRS", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				' Starts with an empty collection so the Add calls below assign positions from 0.
				schema.Columns = New TableSchema.TableColumnCollection()
				' Statements for this table are qualified with dbo.
				schema.SchemaName = "dbo"

				' Index 0, a nullable Int32. Every column except the key allows null, which is why
				' the value properties substitute placeholders and most of them carry a HasValue
				' companion.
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

				' Index 1 begins the Double amounts. MaxLength is 0 on all 63 columns, so no
				' length limit is recorded for any of them, the string columns included.
				Dim colvarDescontoPensoes As New TableSchema.TableColumn(schema)
				colvarDescontoPensoes.ColumnName = "DescontoPensoes"
				colvarDescontoPensoes.DataType = DbType.Double
				colvarDescontoPensoes.MaxLength = 0
				colvarDescontoPensoes.AutoIncrement = False
				colvarDescontoPensoes.IsNullable = True
				colvarDescontoPensoes.IsPrimaryKey = False
				colvarDescontoPensoes.IsForeignKey = False
				colvarDescontoPensoes.IsReadOnly = False
				schema.Columns.Add(colvarDescontoPensoes)

				Dim colvarDescontoAnosAnteriores As New TableSchema.TableColumn(schema)
				colvarDescontoAnosAnteriores.ColumnName = "DescontoAnosAnteriores"
				colvarDescontoAnosAnteriores.DataType = DbType.Double
				colvarDescontoAnosAnteriores.MaxLength = 0
				colvarDescontoAnosAnteriores.AutoIncrement = False
				colvarDescontoAnosAnteriores.IsNullable = True
				colvarDescontoAnosAnteriores.IsPrimaryKey = False
				colvarDescontoAnosAnteriores.IsForeignKey = False
				colvarDescontoAnosAnteriores.IsReadOnly = False
				schema.Columns.Add(colvarDescontoAnosAnteriores)

				Dim colvarDescontoSubFerias As New TableSchema.TableColumn(schema)
				colvarDescontoSubFerias.ColumnName = "DescontoSubFerias"
				colvarDescontoSubFerias.DataType = DbType.Double
				colvarDescontoSubFerias.MaxLength = 0
				colvarDescontoSubFerias.AutoIncrement = False
				colvarDescontoSubFerias.IsNullable = True
				colvarDescontoSubFerias.IsPrimaryKey = False
				colvarDescontoSubFerias.IsForeignKey = False
				colvarDescontoSubFerias.IsReadOnly = False
				schema.Columns.Add(colvarDescontoSubFerias)

				Dim colvarDescontoSubNatal As New TableSchema.TableColumn(schema)
				colvarDescontoSubNatal.ColumnName = "DescontoSubNatal"
				colvarDescontoSubNatal.DataType = DbType.Double
				colvarDescontoSubNatal.MaxLength = 0
				colvarDescontoSubNatal.AutoIncrement = False
				colvarDescontoSubNatal.IsNullable = True
				colvarDescontoSubNatal.IsPrimaryKey = False
				colvarDescontoSubNatal.IsForeignKey = False
				colvarDescontoSubNatal.IsReadOnly = False
				schema.Columns.Add(colvarDescontoSubNatal)

				' DescontoCorrenteAno, index 5, is Int32 rather than Double like the amounts
				' around it, so its property is Integer. Changing this DataType means changing the
				' property type and its HasValue placeholder too.
				Dim colvarDescontoCorrenteAno As New TableSchema.TableColumn(schema)
				colvarDescontoCorrenteAno.ColumnName = "DescontoCorrenteAno"
				colvarDescontoCorrenteAno.DataType = DbType.Int32
				colvarDescontoCorrenteAno.MaxLength = 0
				colvarDescontoCorrenteAno.AutoIncrement = False
				colvarDescontoCorrenteAno.IsNullable = True
				colvarDescontoCorrenteAno.IsPrimaryKey = False
				colvarDescontoCorrenteAno.IsForeignKey = False
				colvarDescontoCorrenteAno.IsReadOnly = False
				schema.Columns.Add(colvarDescontoCorrenteAno)

				Dim colvarDescontoPensoesAA As New TableSchema.TableColumn(schema)
				colvarDescontoPensoesAA.ColumnName = "DescontoPensoesAA"
				colvarDescontoPensoesAA.DataType = DbType.Double
				colvarDescontoPensoesAA.MaxLength = 0
				colvarDescontoPensoesAA.AutoIncrement = False
				colvarDescontoPensoesAA.IsNullable = True
				colvarDescontoPensoesAA.IsPrimaryKey = False
				colvarDescontoPensoesAA.IsForeignKey = False
				colvarDescontoPensoesAA.IsReadOnly = False
				schema.Columns.Add(colvarDescontoPensoesAA)

				' Indices 7 and 8 hold ValorTributavelPensoes and ValorTributavelCorrenteAno, both
				' nullable Doubles.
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

				Dim colvarValorTributavelCorrenteAno As New TableSchema.TableColumn(schema)
				colvarValorTributavelCorrenteAno.ColumnName = "ValorTributavelCorrenteAno"
				colvarValorTributavelCorrenteAno.DataType = DbType.Double
				colvarValorTributavelCorrenteAno.MaxLength = 0
				colvarValorTributavelCorrenteAno.AutoIncrement = False
				colvarValorTributavelCorrenteAno.IsNullable = True
				colvarValorTributavelCorrenteAno.IsPrimaryKey = False
				colvarValorTributavelCorrenteAno.IsForeignKey = False
				colvarValorTributavelCorrenteAno.IsReadOnly = False
				schema.Columns.Add(colvarValorTributavelCorrenteAno)

				' TotalRescicao at index 9. The spelling must match the table exactly, and it is
				' repeated verbatim in the Columns structure that every accessor reads through.
				Dim colvarTotalRescicao As New TableSchema.TableColumn(schema)
				colvarTotalRescicao.ColumnName = "TotalRescicao"
				colvarTotalRescicao.DataType = DbType.Double
				colvarTotalRescicao.MaxLength = 0
				colvarTotalRescicao.AutoIncrement = False
				colvarTotalRescicao.IsNullable = True
				colvarTotalRescicao.IsPrimaryKey = False
				colvarTotalRescicao.IsForeignKey = False
				colvarTotalRescicao.IsReadOnly = False
				schema.Columns.Add(colvarTotalRescicao)

				' AcertoRetroativos is index 10. AcertoRetroativosPensoes is added much later, at
				' index 23.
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

				Dim colvarTaxaAplicadaCorrenteAno As New TableSchema.TableColumn(schema)
				colvarTaxaAplicadaCorrenteAno.ColumnName = "TaxaAplicadaCorrenteAno"
				colvarTaxaAplicadaCorrenteAno.DataType = DbType.Double
				colvarTaxaAplicadaCorrenteAno.MaxLength = 0
				colvarTaxaAplicadaCorrenteAno.AutoIncrement = False
				colvarTaxaAplicadaCorrenteAno.IsNullable = True
				colvarTaxaAplicadaCorrenteAno.IsPrimaryKey = False
				colvarTaxaAplicadaCorrenteAno.IsForeignKey = False
				colvarTaxaAplicadaCorrenteAno.IsReadOnly = False
				schema.Columns.Add(colvarTaxaAplicadaCorrenteAno)

				Dim colvarTributavelSubFerias As New TableSchema.TableColumn(schema)
				colvarTributavelSubFerias.ColumnName = "TributavelSubFerias"
				colvarTributavelSubFerias.DataType = DbType.Double
				colvarTributavelSubFerias.MaxLength = 0
				colvarTributavelSubFerias.AutoIncrement = False
				colvarTributavelSubFerias.IsNullable = True
				colvarTributavelSubFerias.IsPrimaryKey = False
				colvarTributavelSubFerias.IsForeignKey = False
				colvarTributavelSubFerias.IsReadOnly = False
				schema.Columns.Add(colvarTributavelSubFerias)

				Dim colvarTributavelSubNatal As New TableSchema.TableColumn(schema)
				colvarTributavelSubNatal.ColumnName = "TributavelSubNatal"
				colvarTributavelSubNatal.DataType = DbType.Double
				colvarTributavelSubNatal.MaxLength = 0
				colvarTributavelSubNatal.AutoIncrement = False
				colvarTributavelSubNatal.IsNullable = True
				colvarTributavelSubNatal.IsPrimaryKey = False
				colvarTributavelSubNatal.IsForeignKey = False
				colvarTributavelSubNatal.IsReadOnly = False
				schema.Columns.Add(colvarTributavelSubNatal)

				Dim colvarDescontoTrabSuplementar As New TableSchema.TableColumn(schema)
				colvarDescontoTrabSuplementar.ColumnName = "DescontoTrabSuplementar"
				colvarDescontoTrabSuplementar.DataType = DbType.Double
				colvarDescontoTrabSuplementar.MaxLength = 0
				colvarDescontoTrabSuplementar.AutoIncrement = False
				colvarDescontoTrabSuplementar.IsNullable = True
				colvarDescontoTrabSuplementar.IsPrimaryKey = False
				colvarDescontoTrabSuplementar.IsForeignKey = False
				colvarDescontoTrabSuplementar.IsReadOnly = False
				schema.Columns.Add(colvarDescontoTrabSuplementar)

				Dim colvarDescontoTrabSuplementarAA As New TableSchema.TableColumn(schema)
				colvarDescontoTrabSuplementarAA.ColumnName = "DescontoTrabSuplementarAA"
				colvarDescontoTrabSuplementarAA.DataType = DbType.Double
				colvarDescontoTrabSuplementarAA.MaxLength = 0
				colvarDescontoTrabSuplementarAA.AutoIncrement = False
				colvarDescontoTrabSuplementarAA.IsNullable = True
				colvarDescontoTrabSuplementarAA.IsPrimaryKey = False
				colvarDescontoTrabSuplementarAA.IsForeignKey = False
				colvarDescontoTrabSuplementarAA.IsReadOnly = False
				schema.Columns.Add(colvarDescontoTrabSuplementarAA)

				' CategoriaA68Desconto is index 16. CategoriaA68Tributavel and CategoriaA68Taxa
				' sit much later, at 47 and 48.
				Dim colvarCategoriaA68Desconto As New TableSchema.TableColumn(schema)
				colvarCategoriaA68Desconto.ColumnName = "CategoriaA68Desconto"
				colvarCategoriaA68Desconto.DataType = DbType.Double
				colvarCategoriaA68Desconto.MaxLength = 0
				colvarCategoriaA68Desconto.AutoIncrement = False
				colvarCategoriaA68Desconto.IsNullable = True
				colvarCategoriaA68Desconto.IsPrimaryKey = False
				colvarCategoriaA68Desconto.IsForeignKey = False
				colvarCategoriaA68Desconto.IsReadOnly = False
				schema.Columns.Add(colvarCategoriaA68Desconto)

				Dim colvarDescontoFeriasAA As New TableSchema.TableColumn(schema)
				colvarDescontoFeriasAA.ColumnName = "DescontoFeriasAA"
				colvarDescontoFeriasAA.DataType = DbType.Double
				colvarDescontoFeriasAA.MaxLength = 0
				colvarDescontoFeriasAA.AutoIncrement = False
				colvarDescontoFeriasAA.IsNullable = True
				colvarDescontoFeriasAA.IsPrimaryKey = False
				colvarDescontoFeriasAA.IsForeignKey = False
				colvarDescontoFeriasAA.IsReadOnly = False
				schema.Columns.Add(colvarDescontoFeriasAA)

				Dim colvarDescontoNatalAA As New TableSchema.TableColumn(schema)
				colvarDescontoNatalAA.ColumnName = "DescontoNatalAA"
				colvarDescontoNatalAA.DataType = DbType.Double
				colvarDescontoNatalAA.MaxLength = 0
				colvarDescontoNatalAA.AutoIncrement = False
				colvarDescontoNatalAA.IsNullable = True
				colvarDescontoNatalAA.IsPrimaryKey = False
				colvarDescontoNatalAA.IsForeignKey = False
				colvarDescontoNatalAA.IsReadOnly = False
				schema.Columns.Add(colvarDescontoNatalAA)

				' TributavelRescicao is index 19. Its spelling differs from TributavelRescisaoAA
				' at 55, and each must be referenced exactly as written.
				Dim colvarTributavelRescicao As New TableSchema.TableColumn(schema)
				colvarTributavelRescicao.ColumnName = "TributavelRescicao"
				colvarTributavelRescicao.DataType = DbType.Double
				colvarTributavelRescicao.MaxLength = 0
				colvarTributavelRescicao.AutoIncrement = False
				colvarTributavelRescicao.IsNullable = True
				colvarTributavelRescicao.IsPrimaryKey = False
				colvarTributavelRescicao.IsForeignKey = False
				colvarTributavelRescicao.IsReadOnly = False
				schema.Columns.Add(colvarTributavelRescicao)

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

				Dim colvarDescontoRescisaoAA As New TableSchema.TableColumn(schema)
				colvarDescontoRescisaoAA.ColumnName = "DescontoRescisaoAA"
				colvarDescontoRescisaoAA.DataType = DbType.Double
				colvarDescontoRescisaoAA.MaxLength = 0
				colvarDescontoRescisaoAA.AutoIncrement = False
				colvarDescontoRescisaoAA.IsNullable = True
				colvarDescontoRescisaoAA.IsPrimaryKey = False
				colvarDescontoRescisaoAA.IsForeignKey = False
				colvarDescontoRescisaoAA.IsReadOnly = False
				schema.Columns.Add(colvarDescontoRescisaoAA)

				Dim colvarTributavelTrabSuplementar As New TableSchema.TableColumn(schema)
				colvarTributavelTrabSuplementar.ColumnName = "TributavelTrabSuplementar"
				colvarTributavelTrabSuplementar.DataType = DbType.Double
				colvarTributavelTrabSuplementar.MaxLength = 0
				colvarTributavelTrabSuplementar.AutoIncrement = False
				colvarTributavelTrabSuplementar.IsNullable = True
				colvarTributavelTrabSuplementar.IsPrimaryKey = False
				colvarTributavelTrabSuplementar.IsForeignKey = False
				colvarTributavelTrabSuplementar.IsReadOnly = False
				schema.Columns.Add(colvarTributavelTrabSuplementar)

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

				' DescontoA68AA at index 24 is the last Double before the string block.
				Dim colvarDescontoA68AA As New TableSchema.TableColumn(schema)
				colvarDescontoA68AA.ColumnName = "DescontoA68AA"
				colvarDescontoA68AA.DataType = DbType.Double
				colvarDescontoA68AA.MaxLength = 0
				colvarDescontoA68AA.AutoIncrement = False
				colvarDescontoA68AA.IsNullable = True
				colvarDescontoA68AA.IsPrimaryKey = False
				colvarDescontoA68AA.IsForeignKey = False
				colvarDescontoA68AA.IsReadOnly = False
				schema.Columns.Add(colvarDescontoA68AA)

				' FTaxaTributavel at index 25 opens a run of 14 String columns that ends with
				' FTaxaA68AA at 38. Their properties are plain pass-throughs without HasValue
				' companions.
				Dim colvarFTaxaTributavel As New TableSchema.TableColumn(schema)
				colvarFTaxaTributavel.ColumnName = "FTaxaTributavel"
				colvarFTaxaTributavel.DataType = DbType.String
				colvarFTaxaTributavel.MaxLength = 0
				colvarFTaxaTributavel.AutoIncrement = False
				colvarFTaxaTributavel.IsNullable = True
				colvarFTaxaTributavel.IsPrimaryKey = False
				colvarFTaxaTributavel.IsForeignKey = False
				colvarFTaxaTributavel.IsReadOnly = False
				schema.Columns.Add(colvarFTaxaTributavel)

				Dim colvarFTaxaFerias As New TableSchema.TableColumn(schema)
				colvarFTaxaFerias.ColumnName = "FTaxaFerias"
				colvarFTaxaFerias.DataType = DbType.String
				colvarFTaxaFerias.MaxLength = 0
				colvarFTaxaFerias.AutoIncrement = False
				colvarFTaxaFerias.IsNullable = True
				colvarFTaxaFerias.IsPrimaryKey = False
				colvarFTaxaFerias.IsForeignKey = False
				colvarFTaxaFerias.IsReadOnly = False
				schema.Columns.Add(colvarFTaxaFerias)

				Dim colvarFTaxaNatal As New TableSchema.TableColumn(schema)
				colvarFTaxaNatal.ColumnName = "FTaxaNatal"
				colvarFTaxaNatal.DataType = DbType.String
				colvarFTaxaNatal.MaxLength = 0
				colvarFTaxaNatal.AutoIncrement = False
				colvarFTaxaNatal.IsNullable = True
				colvarFTaxaNatal.IsPrimaryKey = False
				colvarFTaxaNatal.IsForeignKey = False
				colvarFTaxaNatal.IsReadOnly = False
				schema.Columns.Add(colvarFTaxaNatal)

				Dim colvarFTaxaPensoes As New TableSchema.TableColumn(schema)
				colvarFTaxaPensoes.ColumnName = "FTaxaPensoes"
				colvarFTaxaPensoes.DataType = DbType.String
				colvarFTaxaPensoes.MaxLength = 0
				colvarFTaxaPensoes.AutoIncrement = False
				colvarFTaxaPensoes.IsNullable = True
				colvarFTaxaPensoes.IsPrimaryKey = False
				colvarFTaxaPensoes.IsForeignKey = False
				colvarFTaxaPensoes.IsReadOnly = False
				schema.Columns.Add(colvarFTaxaPensoes)

				Dim colvarFTaxaRescisao As New TableSchema.TableColumn(schema)
				colvarFTaxaRescisao.ColumnName = "FTaxaRescisao"
				colvarFTaxaRescisao.DataType = DbType.String
				colvarFTaxaRescisao.MaxLength = 0
				colvarFTaxaRescisao.AutoIncrement = False
				colvarFTaxaRescisao.IsNullable = True
				colvarFTaxaRescisao.IsPrimaryKey = False
				colvarFTaxaRescisao.IsForeignKey = False
				colvarFTaxaRescisao.IsReadOnly = False
				schema.Columns.Add(colvarFTaxaRescisao)

				Dim colvarFTaxaTrabSupl As New TableSchema.TableColumn(schema)
				colvarFTaxaTrabSupl.ColumnName = "FTaxaTrabSupl"
				colvarFTaxaTrabSupl.DataType = DbType.String
				colvarFTaxaTrabSupl.MaxLength = 0
				colvarFTaxaTrabSupl.AutoIncrement = False
				colvarFTaxaTrabSupl.IsNullable = True
				colvarFTaxaTrabSupl.IsPrimaryKey = False
				colvarFTaxaTrabSupl.IsForeignKey = False
				colvarFTaxaTrabSupl.IsReadOnly = False
				schema.Columns.Add(colvarFTaxaTrabSupl)

				Dim colvarFTaxaA68 As New TableSchema.TableColumn(schema)
				colvarFTaxaA68.ColumnName = "FTaxaA68"
				colvarFTaxaA68.DataType = DbType.String
				colvarFTaxaA68.MaxLength = 0
				colvarFTaxaA68.AutoIncrement = False
				colvarFTaxaA68.IsNullable = True
				colvarFTaxaA68.IsPrimaryKey = False
				colvarFTaxaA68.IsForeignKey = False
				colvarFTaxaA68.IsReadOnly = False
				schema.Columns.Add(colvarFTaxaA68)

				Dim colvarFTaxaTributavelAA As New TableSchema.TableColumn(schema)
				colvarFTaxaTributavelAA.ColumnName = "FTaxaTributavelAA"
				colvarFTaxaTributavelAA.DataType = DbType.String
				colvarFTaxaTributavelAA.MaxLength = 0
				colvarFTaxaTributavelAA.AutoIncrement = False
				colvarFTaxaTributavelAA.IsNullable = True
				colvarFTaxaTributavelAA.IsPrimaryKey = False
				colvarFTaxaTributavelAA.IsForeignKey = False
				colvarFTaxaTributavelAA.IsReadOnly = False
				schema.Columns.Add(colvarFTaxaTributavelAA)

				Dim colvarFTaxaTrabSuplAA As New TableSchema.TableColumn(schema)
				colvarFTaxaTrabSuplAA.ColumnName = "FTaxaTrabSuplAA"
				colvarFTaxaTrabSuplAA.DataType = DbType.String
				colvarFTaxaTrabSuplAA.MaxLength = 0
				colvarFTaxaTrabSuplAA.AutoIncrement = False
				colvarFTaxaTrabSuplAA.IsNullable = True
				colvarFTaxaTrabSuplAA.IsPrimaryKey = False
				colvarFTaxaTrabSuplAA.IsForeignKey = False
				colvarFTaxaTrabSuplAA.IsReadOnly = False
				schema.Columns.Add(colvarFTaxaTrabSuplAA)

				Dim colvarFTaxaFeriasAA As New TableSchema.TableColumn(schema)
				colvarFTaxaFeriasAA.ColumnName = "FTaxaFeriasAA"
				colvarFTaxaFeriasAA.DataType = DbType.String
				colvarFTaxaFeriasAA.MaxLength = 0
				colvarFTaxaFeriasAA.AutoIncrement = False
				colvarFTaxaFeriasAA.IsNullable = True
				colvarFTaxaFeriasAA.IsPrimaryKey = False
				colvarFTaxaFeriasAA.IsForeignKey = False
				colvarFTaxaFeriasAA.IsReadOnly = False
				schema.Columns.Add(colvarFTaxaFeriasAA)

				Dim colvarFTaxaNatalAA As New TableSchema.TableColumn(schema)
				colvarFTaxaNatalAA.ColumnName = "FTaxaNatalAA"
				colvarFTaxaNatalAA.DataType = DbType.String
				colvarFTaxaNatalAA.MaxLength = 0
				colvarFTaxaNatalAA.AutoIncrement = False
				colvarFTaxaNatalAA.IsNullable = True
				colvarFTaxaNatalAA.IsPrimaryKey = False
				colvarFTaxaNatalAA.IsForeignKey = False
				colvarFTaxaNatalAA.IsReadOnly = False
				schema.Columns.Add(colvarFTaxaNatalAA)

				Dim colvarFTaxaPensoesAA As New TableSchema.TableColumn(schema)
				colvarFTaxaPensoesAA.ColumnName = "FTaxaPensoesAA"
				colvarFTaxaPensoesAA.DataType = DbType.String
				colvarFTaxaPensoesAA.MaxLength = 0
				colvarFTaxaPensoesAA.AutoIncrement = False
				colvarFTaxaPensoesAA.IsNullable = True
				colvarFTaxaPensoesAA.IsPrimaryKey = False
				colvarFTaxaPensoesAA.IsForeignKey = False
				colvarFTaxaPensoesAA.IsReadOnly = False
				schema.Columns.Add(colvarFTaxaPensoesAA)

				Dim colvarFTaxaRescisaoAA As New TableSchema.TableColumn(schema)
				colvarFTaxaRescisaoAA.ColumnName = "FTaxaRescisaoAA"
				colvarFTaxaRescisaoAA.DataType = DbType.String
				colvarFTaxaRescisaoAA.MaxLength = 0
				colvarFTaxaRescisaoAA.AutoIncrement = False
				colvarFTaxaRescisaoAA.IsNullable = True
				colvarFTaxaRescisaoAA.IsPrimaryKey = False
				colvarFTaxaRescisaoAA.IsForeignKey = False
				colvarFTaxaRescisaoAA.IsReadOnly = False
				schema.Columns.Add(colvarFTaxaRescisaoAA)

				' FTaxaA68AA, index 38, closes the string block.
				Dim colvarFTaxaA68AA As New TableSchema.TableColumn(schema)
				colvarFTaxaA68AA.ColumnName = "FTaxaA68AA"
				colvarFTaxaA68AA.DataType = DbType.String
				colvarFTaxaA68AA.MaxLength = 0
				colvarFTaxaA68AA.AutoIncrement = False
				colvarFTaxaA68AA.IsNullable = True
				colvarFTaxaA68AA.IsPrimaryKey = False
				colvarFTaxaA68AA.IsForeignKey = False
				colvarFTaxaA68AA.IsReadOnly = False
				schema.Columns.Add(colvarFTaxaA68AA)

				' TaxaAplicadaPensoes at index 39 resumes the Double columns, which continue
				' through index 60.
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

				' TaxalRescicao at index 40, spelled as the table has it. The Columns entry and
				' the property reuse that spelling.
				Dim colvarTaxalRescicao As New TableSchema.TableColumn(schema)
				colvarTaxalRescicao.ColumnName = "TaxalRescicao"
				colvarTaxalRescicao.DataType = DbType.Double
				colvarTaxalRescicao.MaxLength = 0
				colvarTaxalRescicao.AutoIncrement = False
				colvarTaxalRescicao.IsNullable = True
				colvarTaxalRescicao.IsPrimaryKey = False
				colvarTaxalRescicao.IsForeignKey = False
				colvarTaxalRescicao.IsReadOnly = False
				schema.Columns.Add(colvarTaxalRescicao)

				Dim colvarTaxaAplicadaSubFerias As New TableSchema.TableColumn(schema)
				colvarTaxaAplicadaSubFerias.ColumnName = "TaxaAplicadaSubFerias"
				colvarTaxaAplicadaSubFerias.DataType = DbType.Double
				colvarTaxaAplicadaSubFerias.MaxLength = 0
				colvarTaxaAplicadaSubFerias.AutoIncrement = False
				colvarTaxaAplicadaSubFerias.IsNullable = True
				colvarTaxaAplicadaSubFerias.IsPrimaryKey = False
				colvarTaxaAplicadaSubFerias.IsForeignKey = False
				colvarTaxaAplicadaSubFerias.IsReadOnly = False
				schema.Columns.Add(colvarTaxaAplicadaSubFerias)

				Dim colvarTaxaAplicadaSubNatal As New TableSchema.TableColumn(schema)
				colvarTaxaAplicadaSubNatal.ColumnName = "TaxaAplicadaSubNatal"
				colvarTaxaAplicadaSubNatal.DataType = DbType.Double
				colvarTaxaAplicadaSubNatal.MaxLength = 0
				colvarTaxaAplicadaSubNatal.AutoIncrement = False
				colvarTaxaAplicadaSubNatal.IsNullable = True
				colvarTaxaAplicadaSubNatal.IsPrimaryKey = False
				colvarTaxaAplicadaSubNatal.IsForeignKey = False
				colvarTaxaAplicadaSubNatal.IsReadOnly = False
				schema.Columns.Add(colvarTaxaAplicadaSubNatal)

				Dim colvarTaxaTrabSuplementar As New TableSchema.TableColumn(schema)
				colvarTaxaTrabSuplementar.ColumnName = "TaxaTrabSuplementar"
				colvarTaxaTrabSuplementar.DataType = DbType.Double
				colvarTaxaTrabSuplementar.MaxLength = 0
				colvarTaxaTrabSuplementar.AutoIncrement = False
				colvarTaxaTrabSuplementar.IsNullable = True
				colvarTaxaTrabSuplementar.IsPrimaryKey = False
				colvarTaxaTrabSuplementar.IsForeignKey = False
				colvarTaxaTrabSuplementar.IsReadOnly = False
				schema.Columns.Add(colvarTaxaTrabSuplementar)

				Dim colvarTributavelTrabSuplementarAA As New TableSchema.TableColumn(schema)
				colvarTributavelTrabSuplementarAA.ColumnName = "TributavelTrabSuplementarAA"
				colvarTributavelTrabSuplementarAA.DataType = DbType.Double
				colvarTributavelTrabSuplementarAA.MaxLength = 0
				colvarTributavelTrabSuplementarAA.AutoIncrement = False
				colvarTributavelTrabSuplementarAA.IsNullable = True
				colvarTributavelTrabSuplementarAA.IsPrimaryKey = False
				colvarTributavelTrabSuplementarAA.IsForeignKey = False
				colvarTributavelTrabSuplementarAA.IsReadOnly = False
				schema.Columns.Add(colvarTributavelTrabSuplementarAA)

				Dim colvarTaxaTrabSuplementarAA As New TableSchema.TableColumn(schema)
				colvarTaxaTrabSuplementarAA.ColumnName = "TaxaTrabSuplementarAA"
				colvarTaxaTrabSuplementarAA.DataType = DbType.Double
				colvarTaxaTrabSuplementarAA.MaxLength = 0
				colvarTaxaTrabSuplementarAA.AutoIncrement = False
				colvarTaxaTrabSuplementarAA.IsNullable = True
				colvarTaxaTrabSuplementarAA.IsPrimaryKey = False
				colvarTaxaTrabSuplementarAA.IsForeignKey = False
				colvarTaxaTrabSuplementarAA.IsReadOnly = False
				schema.Columns.Add(colvarTaxaTrabSuplementarAA)

				' CategoriaA23 at index 46 is a Double, like the rest of this stretch.
				Dim colvarCategoriaA23 As New TableSchema.TableColumn(schema)
				colvarCategoriaA23.ColumnName = "CategoriaA23"
				colvarCategoriaA23.DataType = DbType.Double
				colvarCategoriaA23.MaxLength = 0
				colvarCategoriaA23.AutoIncrement = False
				colvarCategoriaA23.IsNullable = True
				colvarCategoriaA23.IsPrimaryKey = False
				colvarCategoriaA23.IsForeignKey = False
				colvarCategoriaA23.IsReadOnly = False
				schema.Columns.Add(colvarCategoriaA23)

				Dim colvarCategoriaA68Tributavel As New TableSchema.TableColumn(schema)
				colvarCategoriaA68Tributavel.ColumnName = "CategoriaA68Tributavel"
				colvarCategoriaA68Tributavel.DataType = DbType.Double
				colvarCategoriaA68Tributavel.MaxLength = 0
				colvarCategoriaA68Tributavel.AutoIncrement = False
				colvarCategoriaA68Tributavel.IsNullable = True
				colvarCategoriaA68Tributavel.IsPrimaryKey = False
				colvarCategoriaA68Tributavel.IsForeignKey = False
				colvarCategoriaA68Tributavel.IsReadOnly = False
				schema.Columns.Add(colvarCategoriaA68Tributavel)

				Dim colvarCategoriaA68Taxa As New TableSchema.TableColumn(schema)
				colvarCategoriaA68Taxa.ColumnName = "CategoriaA68Taxa"
				colvarCategoriaA68Taxa.DataType = DbType.Double
				colvarCategoriaA68Taxa.MaxLength = 0
				colvarCategoriaA68Taxa.AutoIncrement = False
				colvarCategoriaA68Taxa.IsNullable = True
				colvarCategoriaA68Taxa.IsPrimaryKey = False
				colvarCategoriaA68Taxa.IsForeignKey = False
				colvarCategoriaA68Taxa.IsReadOnly = False
				schema.Columns.Add(colvarCategoriaA68Taxa)

				Dim colvarTributavelFeriasAA As New TableSchema.TableColumn(schema)
				colvarTributavelFeriasAA.ColumnName = "TributavelFeriasAA"
				colvarTributavelFeriasAA.DataType = DbType.Double
				colvarTributavelFeriasAA.MaxLength = 0
				colvarTributavelFeriasAA.AutoIncrement = False
				colvarTributavelFeriasAA.IsNullable = True
				colvarTributavelFeriasAA.IsPrimaryKey = False
				colvarTributavelFeriasAA.IsForeignKey = False
				colvarTributavelFeriasAA.IsReadOnly = False
				schema.Columns.Add(colvarTributavelFeriasAA)

				Dim colvarTaxaAplicadaFeriasAA As New TableSchema.TableColumn(schema)
				colvarTaxaAplicadaFeriasAA.ColumnName = "TaxaAplicadaFeriasAA"
				colvarTaxaAplicadaFeriasAA.DataType = DbType.Double
				colvarTaxaAplicadaFeriasAA.MaxLength = 0
				colvarTaxaAplicadaFeriasAA.AutoIncrement = False
				colvarTaxaAplicadaFeriasAA.IsNullable = True
				colvarTaxaAplicadaFeriasAA.IsPrimaryKey = False
				colvarTaxaAplicadaFeriasAA.IsForeignKey = False
				colvarTaxaAplicadaFeriasAA.IsReadOnly = False
				schema.Columns.Add(colvarTaxaAplicadaFeriasAA)

				Dim colvarTributavelNatalAA As New TableSchema.TableColumn(schema)
				colvarTributavelNatalAA.ColumnName = "TributavelNatalAA"
				colvarTributavelNatalAA.DataType = DbType.Double
				colvarTributavelNatalAA.MaxLength = 0
				colvarTributavelNatalAA.AutoIncrement = False
				colvarTributavelNatalAA.IsNullable = True
				colvarTributavelNatalAA.IsPrimaryKey = False
				colvarTributavelNatalAA.IsForeignKey = False
				colvarTributavelNatalAA.IsReadOnly = False
				schema.Columns.Add(colvarTributavelNatalAA)

				Dim colvarTaxaAplicadaNatalAA As New TableSchema.TableColumn(schema)
				colvarTaxaAplicadaNatalAA.ColumnName = "TaxaAplicadaNatalAA"
				colvarTaxaAplicadaNatalAA.DataType = DbType.Double
				colvarTaxaAplicadaNatalAA.MaxLength = 0
				colvarTaxaAplicadaNatalAA.AutoIncrement = False
				colvarTaxaAplicadaNatalAA.IsNullable = True
				colvarTaxaAplicadaNatalAA.IsPrimaryKey = False
				colvarTaxaAplicadaNatalAA.IsForeignKey = False
				colvarTaxaAplicadaNatalAA.IsReadOnly = False
				schema.Columns.Add(colvarTaxaAplicadaNatalAA)

				Dim colvarTributavelPensoesAA As New TableSchema.TableColumn(schema)
				colvarTributavelPensoesAA.ColumnName = "TributavelPensoesAA"
				colvarTributavelPensoesAA.DataType = DbType.Double
				colvarTributavelPensoesAA.MaxLength = 0
				colvarTributavelPensoesAA.AutoIncrement = False
				colvarTributavelPensoesAA.IsNullable = True
				colvarTributavelPensoesAA.IsPrimaryKey = False
				colvarTributavelPensoesAA.IsForeignKey = False
				colvarTributavelPensoesAA.IsReadOnly = False
				schema.Columns.Add(colvarTributavelPensoesAA)

				Dim colvarTaxaAplicadaPensoesAA As New TableSchema.TableColumn(schema)
				colvarTaxaAplicadaPensoesAA.ColumnName = "TaxaAplicadaPensoesAA"
				colvarTaxaAplicadaPensoesAA.DataType = DbType.Double
				colvarTaxaAplicadaPensoesAA.MaxLength = 0
				colvarTaxaAplicadaPensoesAA.AutoIncrement = False
				colvarTaxaAplicadaPensoesAA.IsNullable = True
				colvarTaxaAplicadaPensoesAA.IsPrimaryKey = False
				colvarTaxaAplicadaPensoesAA.IsForeignKey = False
				colvarTaxaAplicadaPensoesAA.IsReadOnly = False
				schema.Columns.Add(colvarTaxaAplicadaPensoesAA)

				Dim colvarTributavelRescisaoAA As New TableSchema.TableColumn(schema)
				colvarTributavelRescisaoAA.ColumnName = "TributavelRescisaoAA"
				colvarTributavelRescisaoAA.DataType = DbType.Double
				colvarTributavelRescisaoAA.MaxLength = 0
				colvarTributavelRescisaoAA.AutoIncrement = False
				colvarTributavelRescisaoAA.IsNullable = True
				colvarTributavelRescisaoAA.IsPrimaryKey = False
				colvarTributavelRescisaoAA.IsForeignKey = False
				colvarTributavelRescisaoAA.IsReadOnly = False
				schema.Columns.Add(colvarTributavelRescisaoAA)

				Dim colvarTaxaAplicadaRescisaoAA As New TableSchema.TableColumn(schema)
				colvarTaxaAplicadaRescisaoAA.ColumnName = "TaxaAplicadaRescisaoAA"
				colvarTaxaAplicadaRescisaoAA.DataType = DbType.Double
				colvarTaxaAplicadaRescisaoAA.MaxLength = 0
				colvarTaxaAplicadaRescisaoAA.AutoIncrement = False
				colvarTaxaAplicadaRescisaoAA.IsNullable = True
				colvarTaxaAplicadaRescisaoAA.IsPrimaryKey = False
				colvarTaxaAplicadaRescisaoAA.IsForeignKey = False
				colvarTaxaAplicadaRescisaoAA.IsReadOnly = False
				schema.Columns.Add(colvarTaxaAplicadaRescisaoAA)

				Dim colvarTributavelA68AA As New TableSchema.TableColumn(schema)
				colvarTributavelA68AA.ColumnName = "TributavelA68AA"
				colvarTributavelA68AA.DataType = DbType.Double
				colvarTributavelA68AA.MaxLength = 0
				colvarTributavelA68AA.AutoIncrement = False
				colvarTributavelA68AA.IsNullable = True
				colvarTributavelA68AA.IsPrimaryKey = False
				colvarTributavelA68AA.IsForeignKey = False
				colvarTributavelA68AA.IsReadOnly = False
				schema.Columns.Add(colvarTributavelA68AA)

				Dim colvarTaxaAplicadaA68AA As New TableSchema.TableColumn(schema)
				colvarTaxaAplicadaA68AA.ColumnName = "TaxaAplicadaA68AA"
				colvarTaxaAplicadaA68AA.DataType = DbType.Double
				colvarTaxaAplicadaA68AA.MaxLength = 0
				colvarTaxaAplicadaA68AA.AutoIncrement = False
				colvarTaxaAplicadaA68AA.IsNullable = True
				colvarTaxaAplicadaA68AA.IsPrimaryKey = False
				colvarTaxaAplicadaA68AA.IsForeignKey = False
				colvarTaxaAplicadaA68AA.IsReadOnly = False
				schema.Columns.Add(colvarTaxaAplicadaA68AA)

				Dim colvarTributavelA23AA As New TableSchema.TableColumn(schema)
				colvarTributavelA23AA.ColumnName = "TributavelA23AA"
				colvarTributavelA23AA.DataType = DbType.Double
				colvarTributavelA23AA.MaxLength = 0
				colvarTributavelA23AA.AutoIncrement = False
				colvarTributavelA23AA.IsNullable = True
				colvarTributavelA23AA.IsPrimaryKey = False
				colvarTributavelA23AA.IsForeignKey = False
				colvarTributavelA23AA.IsReadOnly = False
				schema.Columns.Add(colvarTributavelA23AA)

				' TributavelCalculoIRSRetroativos, index 60, is the last column before the key.
				Dim colvarTributavelCalculoIRSRetroativos As New TableSchema.TableColumn(schema)
				colvarTributavelCalculoIRSRetroativos.ColumnName = "TributavelCalculoIRSRetroativos"
				colvarTributavelCalculoIRSRetroativos.DataType = DbType.Double
				colvarTributavelCalculoIRSRetroativos.MaxLength = 0
				colvarTributavelCalculoIRSRetroativos.AutoIncrement = False
				colvarTributavelCalculoIRSRetroativos.IsNullable = True
				colvarTributavelCalculoIRSRetroativos.IsPrimaryKey = False
				colvarTributavelCalculoIRSRetroativos.IsForeignKey = False
				colvarTributavelCalculoIRSRetroativos.IsReadOnly = False
				schema.Columns.Add(colvarTributavelCalculoIRSRetroativos)

				' The key sits at index 61, not at the end. It is auto-incremented, non-nullable
				' and the single IsPrimaryKey column, so LoadByKey works against it and the
				' database assigns its value on insert.
				Dim colvarPk_VencimentoDescontoIRS As New TableSchema.TableColumn(schema)
				colvarPk_VencimentoDescontoIRS.ColumnName = "PK_VencimentoDescontoIRS"
				colvarPk_VencimentoDescontoIRS.DataType = DbType.Int32
				colvarPk_VencimentoDescontoIRS.MaxLength = 0
				colvarPk_VencimentoDescontoIRS.AutoIncrement = True
				colvarPk_VencimentoDescontoIRS.IsNullable = False
				colvarPk_VencimentoDescontoIRS.IsPrimaryKey = True
				colvarPk_VencimentoDescontoIRS.IsForeignKey = False
				colvarPk_VencimentoDescontoIRS.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentoDescontoIRS)

				' Added after the key, this column becomes index 62, the final position. Appending
				' further columns after it gives them 63 onward without moving any existing index.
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

				' Once BaseSchema is set, the Schema property stops calling SetSQLProps.
				BaseSchema = schema
				' Registers the definition with the provider under the table name
				' VencimentosDescontosIRS, using the same provider as at construction.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosDescontosIRS", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a fresh Query over this table on every call. Going through Schema first ensures
		''' the metadata exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' FK_Vencimento as an Integer, with null read as 0. Since HasValue = True also writes 0,
		''' the getter alone never shows whether the column is null. Only value forms like this one
		''' are XML attributes, so serializing and then deserializing a record stores 0 where the
		''' column was null.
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
		''' Kept out of XML, and the only way to observe a null FK_Vencimento. False clears the
		''' column. True fills a null with 0 but leaves an existing value, so a row holding 7 still
		''' holds 7.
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
		''' Index 1. Any assignment, 0 included, stores a value, so DescontoPensoesHasValue becomes
		''' True afterwards.
		''' </summary>
		<XmlAttribute("DescontoPensoes")> _
		Public Property DescontoPensoes() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoPensoes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DescontoPensoes, value)
			End Set
		End Property

		''' <summary>
		''' Three outcomes: False writes Nothing; True over a null writes 0; True over an existing
		''' value writes nothing at all.
		''' </summary>
		<XmlIgnore()> _
		Public Property DescontoPensoesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DescontoPensoes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoPensoes)
				If Not value Then
					SetColumnValue(Columns.DescontoPensoes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontoPensoes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reading through Nullable(Of Double) avoids unboxing a missing value into a Double; the
		''' null case becomes 0.
		''' </summary>
		<XmlAttribute("DescontoAnosAnteriores")> _
		Public Property DescontoAnosAnteriores() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoAnosAnteriores)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DescontoAnosAnteriores, value)
			End Set
		End Property

		''' <summary>
		''' Reads the column fresh on each call, so it reflects any change just made through
		''' DescontoAnosAnteriores.
		''' </summary>
		<XmlIgnore()> _
		Public Property DescontoAnosAnterioresHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DescontoAnosAnteriores) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoAnosAnteriores)
				If Not value Then
					SetColumnValue(Columns.DescontoAnosAnteriores, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontoAnosAnteriores, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 3. Totals built from this getter count null rows as 0: the values 10.0, null and
		''' 5.5 sum to 15.5.
		''' </summary>
		<XmlAttribute("DescontoSubFerias")> _
		Public Property DescontoSubFerias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoSubFerias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DescontoSubFerias, value)
			End Set
		End Property

		''' <summary>
		''' After clearing with False, DescontoSubFerias reads 0, the same as it would before the
		''' column was ever set.
		''' </summary>
		<XmlIgnore()> _
		Public Property DescontoSubFeriasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DescontoSubFerias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoSubFerias)
				If Not value Then
					SetColumnValue(Columns.DescontoSubFerias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontoSubFerias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 4, a Double with null read as 0.
		''' </summary>
		<XmlAttribute("DescontoSubNatal")> _
		Public Property DescontoSubNatal() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoSubNatal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DescontoSubNatal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DescontoSubNatalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DescontoSubNatal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoSubNatal)
				If Not value Then
					SetColumnValue(Columns.DescontoSubNatal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontoSubNatal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer property because the index 5 column is Int32. A caller compiled with Option
		''' Strict Off that assigns 12.5 gets an implicit conversion that rounds to the even integer
		''' 12. Null still reads as 0.
		''' </summary>
		<XmlAttribute("DescontoCorrenteAno")> _
		Public Property DescontoCorrenteAno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DescontoCorrenteAno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.DescontoCorrenteAno, value)
			End Set
		End Property

		''' <summary>
		''' The placeholder written on True is the Integer 0, which matches the Int32 column.
		''' </summary>
		<XmlIgnore()> _
		Public Property DescontoCorrenteAnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DescontoCorrenteAno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DescontoCorrenteAno)
				If Not value Then
					SetColumnValue(Columns.DescontoCorrenteAno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontoCorrenteAno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 6, the first of the AA-suffixed Doubles. Null reads as 0.
		''' </summary>
		<XmlAttribute("DescontoPensoesAA")> _
		Public Property DescontoPensoesAA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoPensoesAA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DescontoPensoesAA, value)
			End Set
		End Property

		''' <summary>
		''' To store an explicit 0 instead of null, either assign DescontoPensoesAA = 0 or set this
		''' to True. Both leave a non-null 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property DescontoPensoesAAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DescontoPensoesAA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoPensoesAA)
				If Not value Then
					SetColumnValue(Columns.DescontoPensoesAA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontoPensoesAA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 7. Negative amounts pass through unchanged, because the accessor does no range
		''' check.
		''' </summary>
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
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorTributavelPensoes)
				If Not value Then
					SetColumnValue(Columns.ValorTributavelPensoes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorTributavelPensoes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 8. The value form is written as an XML attribute, so a null appears as 0 in the
		''' output.
		''' </summary>
		<XmlAttribute("ValorTributavelCorrenteAno")> _
		Public Property ValorTributavelCorrenteAno() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorTributavelCorrenteAno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorTributavelCorrenteAno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorTributavelCorrenteAnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorTributavelCorrenteAno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorTributavelCorrenteAno)
				If Not value Then
					SetColumnValue(Columns.ValorTributavelCorrenteAno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorTributavelCorrenteAno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 9, with the same null-as-0 read as the other amounts.
		''' </summary>
		<XmlAttribute("TotalRescicao")> _
		Public Property TotalRescicao() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalRescicao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TotalRescicao, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a column holding 250.0 writes nothing, so the stored amount survives.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalRescicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TotalRescicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TotalRescicao)
				If Not value Then
					SetColumnValue(Columns.TotalRescicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalRescicao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 10. The getter returns 0 both for null and for a stored zero; callers that must
		''' skip empty rows need AcertoRetroativosHasValue.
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
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AcertoRetroativos)
				If Not value Then
					SetColumnValue(Columns.AcertoRetroativos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AcertoRetroativos, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 11, stored as a raw Double. The accessor applies no scaling, so a stored 0.23
		''' reads as 0.23 and a stored 23 reads as 23.
		''' </summary>
		<XmlAttribute("TaxaAplicadaCorrenteAno")> _
		Public Property TaxaAplicadaCorrenteAno() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaCorrenteAno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaAplicadaCorrenteAno, value)
			End Set
		End Property

		''' <summary>
		''' When this reads False, the 0 returned by TaxaAplicadaCorrenteAno is a placeholder and
		''' not stored data.
		''' </summary>
		<XmlIgnore()> _
		Public Property TaxaAplicadaCorrenteAnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaCorrenteAno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaCorrenteAno)
				If Not value Then
					SetColumnValue(Columns.TaxaAplicadaCorrenteAno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaAplicadaCorrenteAno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 12, a nullable Double.
		''' </summary>
		<XmlAttribute("TributavelSubFerias")> _
		Public Property TributavelSubFerias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelSubFerias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TributavelSubFerias, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TributavelSubFeriasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TributavelSubFerias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelSubFerias)
				If Not value Then
					SetColumnValue(Columns.TributavelSubFerias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TributavelSubFerias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 13, the column added right after TributavelSubFerias.
		''' </summary>
		<XmlAttribute("TributavelSubNatal")> _
		Public Property TributavelSubNatal() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelSubNatal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TributavelSubNatal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TributavelSubNatalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TributavelSubNatal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelSubNatal)
				If Not value Then
					SetColumnValue(Columns.TributavelSubNatal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TributavelSubNatal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 14. DescontoTrabSuplementarAA is the very next column.
		''' </summary>
		<XmlAttribute("DescontoTrabSuplementar")> _
		Public Property DescontoTrabSuplementar() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoTrabSuplementar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DescontoTrabSuplementar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DescontoTrabSuplementarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DescontoTrabSuplementar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoTrabSuplementar)
				If Not value Then
					SetColumnValue(Columns.DescontoTrabSuplementar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontoTrabSuplementar, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 15, with null read as 0.
		''' </summary>
		<XmlAttribute("DescontoTrabSuplementarAA")> _
		Public Property DescontoTrabSuplementarAA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoTrabSuplementarAA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DescontoTrabSuplementarAA, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DescontoTrabSuplementarAAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DescontoTrabSuplementarAA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoTrabSuplementarAA)
				If Not value Then
					SetColumnValue(Columns.DescontoTrabSuplementarAA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontoTrabSuplementarAA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 16. The other CategoriaA68 values are read through properties that map to indices
		''' 47 and 48.
		''' </summary>
		<XmlAttribute("CategoriaA68Desconto")> _
		Public Property CategoriaA68Desconto() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CategoriaA68Desconto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.CategoriaA68Desconto, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CategoriaA68DescontoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.CategoriaA68Desconto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CategoriaA68Desconto)
				If Not value Then
					SetColumnValue(Columns.CategoriaA68Desconto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CategoriaA68Desconto, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 17. DescontoNatalAA follows at 18.
		''' </summary>
		<XmlAttribute("DescontoFeriasAA")> _
		Public Property DescontoFeriasAA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoFeriasAA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DescontoFeriasAA, value)
			End Set
		End Property

		''' <summary>
		''' Cleared with False, DescontoFeriasAA reads 0 and this flag reads False until a value is
		''' written.
		''' </summary>
		<XmlIgnore()> _
		Public Property DescontoFeriasAAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DescontoFeriasAA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoFeriasAA)
				If Not value Then
					SetColumnValue(Columns.DescontoFeriasAA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontoFeriasAA, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DescontoNatalAA")> _
		Public Property DescontoNatalAA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoNatalAA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DescontoNatalAA, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DescontoNatalAAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DescontoNatalAA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoNatalAA)
				If Not value Then
					SetColumnValue(Columns.DescontoNatalAA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontoNatalAA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 19, spelled TributavelRescicao. The AA column at 55 is spelled
		''' TributavelRescisaoAA, so a search by name will not find the two as a simple suffix pair.
		''' </summary>
		<XmlAttribute("TributavelRescicao")> _
		Public Property TributavelRescicao() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelRescicao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TributavelRescicao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TributavelRescicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TributavelRescicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelRescicao)
				If Not value Then
					SetColumnValue(Columns.TributavelRescicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TributavelRescicao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 20, a nullable Double with null read as 0.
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
		''' Index 21.
		''' </summary>
		<XmlAttribute("DescontoRescisaoAA")> _
		Public Property DescontoRescisaoAA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoRescisaoAA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DescontoRescisaoAA, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DescontoRescisaoAAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DescontoRescisaoAA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoRescisaoAA)
				If Not value Then
					SetColumnValue(Columns.DescontoRescisaoAA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontoRescisaoAA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 22. TributavelTrabSuplementarAA is much later, at 44.
		''' </summary>
		<XmlAttribute("TributavelTrabSuplementar")> _
		Public Property TributavelTrabSuplementar() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelTrabSuplementar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TributavelTrabSuplementar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TributavelTrabSuplementarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TributavelTrabSuplementar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelTrabSuplementar)
				If Not value Then
					SetColumnValue(Columns.TributavelTrabSuplementar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TributavelTrabSuplementar, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 23.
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

		''' <summary>
		''' Index 24, the last Double before the strings.
		''' </summary>
		<XmlAttribute("DescontoA68AA")> _
		Public Property DescontoA68AA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoA68AA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DescontoA68AA, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DescontoA68AAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DescontoA68AA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoA68AA)
				If Not value Then
					SetColumnValue(Columns.DescontoA68AA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontoA68AA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' First of the 14 string properties (indices 25 to 38). Values pass straight through and
		''' null comes back as Nothing. There is no HasValue companion, because Nothing already
		''' marks absence.
		''' </summary>
		<XmlAttribute("FTaxaTributavel")> _
		Public Property FTaxaTributavel() As String
			Get
				Return GetColumnValue(Of String)(Columns.FTaxaTributavel)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FTaxaTributavel, value)
			End Set
		End Property

		<XmlAttribute("FTaxaFerias")> _
		Public Property FTaxaFerias() As String
			Get
				Return GetColumnValue(Of String)(Columns.FTaxaFerias)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FTaxaFerias, value)
			End Set
		End Property

		<XmlAttribute("FTaxaNatal")> _
		Public Property FTaxaNatal() As String
			Get
				Return GetColumnValue(Of String)(Columns.FTaxaNatal)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FTaxaNatal, value)
			End Set
		End Property

		<XmlAttribute("FTaxaPensoes")> _
		Public Property FTaxaPensoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.FTaxaPensoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FTaxaPensoes, value)
			End Set
		End Property

		<XmlAttribute("FTaxaRescisao")> _
		Public Property FTaxaRescisao() As String
			Get
				Return GetColumnValue(Of String)(Columns.FTaxaRescisao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FTaxaRescisao, value)
			End Set
		End Property

		''' <summary>
		''' FTaxaTrabSupl uses the short "TrabSupl" form, while the Double columns use
		''' "TrabSuplementar". Use each name as it stands.
		''' </summary>
		<XmlAttribute("FTaxaTrabSupl")> _
		Public Property FTaxaTrabSupl() As String
			Get
				Return GetColumnValue(Of String)(Columns.FTaxaTrabSupl)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FTaxaTrabSupl, value)
			End Set
		End Property

		<XmlAttribute("FTaxaA68")> _
		Public Property FTaxaA68() As String
			Get
				Return GetColumnValue(Of String)(Columns.FTaxaA68)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FTaxaA68, value)
			End Set
		End Property

		''' <summary>
		''' Index 32 starts the AA-suffixed string group, which runs to 38.
		''' </summary>
		<XmlAttribute("FTaxaTributavelAA")> _
		Public Property FTaxaTributavelAA() As String
			Get
				Return GetColumnValue(Of String)(Columns.FTaxaTributavelAA)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FTaxaTributavelAA, value)
			End Set
		End Property

		<XmlAttribute("FTaxaTrabSuplAA")> _
		Public Property FTaxaTrabSuplAA() As String
			Get
				Return GetColumnValue(Of String)(Columns.FTaxaTrabSuplAA)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FTaxaTrabSuplAA, value)
			End Set
		End Property

		<XmlAttribute("FTaxaFeriasAA")> _
		Public Property FTaxaFeriasAA() As String
			Get
				Return GetColumnValue(Of String)(Columns.FTaxaFeriasAA)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FTaxaFeriasAA, value)
			End Set
		End Property

		<XmlAttribute("FTaxaNatalAA")> _
		Public Property FTaxaNatalAA() As String
			Get
				Return GetColumnValue(Of String)(Columns.FTaxaNatalAA)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FTaxaNatalAA, value)
			End Set
		End Property

		<XmlAttribute("FTaxaPensoesAA")> _
		Public Property FTaxaPensoesAA() As String
			Get
				Return GetColumnValue(Of String)(Columns.FTaxaPensoesAA)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FTaxaPensoesAA, value)
			End Set
		End Property

		<XmlAttribute("FTaxaRescisaoAA")> _
		Public Property FTaxaRescisaoAA() As String
			Get
				Return GetColumnValue(Of String)(Columns.FTaxaRescisaoAA)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FTaxaRescisaoAA, value)
			End Set
		End Property

		''' <summary>
		''' Last string property, index 38. XmlSerializer writes no attribute for a Nothing string,
		''' so nothing is assigned to it when the XML is read back.
		''' </summary>
		<XmlAttribute("FTaxaA68AA")> _
		Public Property FTaxaA68AA() As String
			Get
				Return GetColumnValue(Of String)(Columns.FTaxaA68AA)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FTaxaA68AA, value)
			End Set
		End Property

		''' <summary>
		''' Index 39, back to Double with null read as 0.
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
		''' Index 40, spelled TaxalRescicao exactly as the table column.
		''' </summary>
		<XmlAttribute("TaxalRescicao")> _
		Public Property TaxalRescicao() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxalRescicao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxalRescicao, value)
			End Set
		End Property

		''' <summary>
		''' Same three-way setter. Setting True does not overwrite a stored TaxalRescicao.
		''' </summary>
		<XmlIgnore()> _
		Public Property TaxalRescicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxalRescicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxalRescicao)
				If Not value Then
					SetColumnValue(Columns.TaxalRescicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxalRescicao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 41.
		''' </summary>
		<XmlAttribute("TaxaAplicadaSubFerias")> _
		Public Property TaxaAplicadaSubFerias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaSubFerias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaAplicadaSubFerias, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaAplicadaSubFeriasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaSubFerias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaSubFerias)
				If Not value Then
					SetColumnValue(Columns.TaxaAplicadaSubFerias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaAplicadaSubFerias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 42.
		''' </summary>
		<XmlAttribute("TaxaAplicadaSubNatal")> _
		Public Property TaxaAplicadaSubNatal() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaSubNatal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaAplicadaSubNatal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaAplicadaSubNatalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaSubNatal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaSubNatal)
				If Not value Then
					SetColumnValue(Columns.TaxaAplicadaSubNatal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaAplicadaSubNatal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 43. TaxaTrabSuplementarAA is index 45.
		''' </summary>
		<XmlAttribute("TaxaTrabSuplementar")> _
		Public Property TaxaTrabSuplementar() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaTrabSuplementar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaTrabSuplementar, value)
			End Set
		End Property

		''' <summary>
		''' False here means TaxaTrabSuplementar's 0 is a placeholder.
		''' </summary>
		<XmlIgnore()> _
		Public Property TaxaTrabSuplementarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaTrabSuplementar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaTrabSuplementar)
				If Not value Then
					SetColumnValue(Columns.TaxaTrabSuplementar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaTrabSuplementar, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 44.
		''' </summary>
		<XmlAttribute("TributavelTrabSuplementarAA")> _
		Public Property TributavelTrabSuplementarAA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelTrabSuplementarAA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TributavelTrabSuplementarAA, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TributavelTrabSuplementarAAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TributavelTrabSuplementarAA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelTrabSuplementarAA)
				If Not value Then
					SetColumnValue(Columns.TributavelTrabSuplementarAA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TributavelTrabSuplementarAA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 45.
		''' </summary>
		<XmlAttribute("TaxaTrabSuplementarAA")> _
		Public Property TaxaTrabSuplementarAA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaTrabSuplementarAA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaTrabSuplementarAA, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaTrabSuplementarAAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaTrabSuplementarAA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaTrabSuplementarAA)
				If Not value Then
					SetColumnValue(Columns.TaxaTrabSuplementarAA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaTrabSuplementarAA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 46, CategoriaA23, a nullable Double.
		''' </summary>
		<XmlAttribute("CategoriaA23")> _
		Public Property CategoriaA23() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CategoriaA23)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.CategoriaA23, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null CategoriaA23 stores 0, so a later read of the value still returns
		''' 0 but the column is no longer null.
		''' </summary>
		<XmlIgnore()> _
		Public Property CategoriaA23HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.CategoriaA23) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CategoriaA23)
				If Not value Then
					SetColumnValue(Columns.CategoriaA23, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CategoriaA23, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 47.
		''' </summary>
		<XmlAttribute("CategoriaA68Tributavel")> _
		Public Property CategoriaA68Tributavel() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CategoriaA68Tributavel)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.CategoriaA68Tributavel, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CategoriaA68TributavelHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.CategoriaA68Tributavel) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CategoriaA68Tributavel)
				If Not value Then
					SetColumnValue(Columns.CategoriaA68Tributavel, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CategoriaA68Tributavel, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 48.
		''' </summary>
		<XmlAttribute("CategoriaA68Taxa")> _
		Public Property CategoriaA68Taxa() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CategoriaA68Taxa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.CategoriaA68Taxa, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CategoriaA68TaxaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.CategoriaA68Taxa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CategoriaA68Taxa)
				If Not value Then
					SetColumnValue(Columns.CategoriaA68Taxa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CategoriaA68Taxa, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 49.
		''' </summary>
		<XmlAttribute("TributavelFeriasAA")> _
		Public Property TributavelFeriasAA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelFeriasAA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TributavelFeriasAA, value)
			End Set
		End Property

		''' <summary>
		''' Reads the current column each time, with no cached state.
		''' </summary>
		<XmlIgnore()> _
		Public Property TributavelFeriasAAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TributavelFeriasAA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelFeriasAA)
				If Not value Then
					SetColumnValue(Columns.TributavelFeriasAA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TributavelFeriasAA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 50.
		''' </summary>
		<XmlAttribute("TaxaAplicadaFeriasAA")> _
		Public Property TaxaAplicadaFeriasAA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaFeriasAA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaAplicadaFeriasAA, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaAplicadaFeriasAAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaFeriasAA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaFeriasAA)
				If Not value Then
					SetColumnValue(Columns.TaxaAplicadaFeriasAA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaAplicadaFeriasAA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 51.
		''' </summary>
		<XmlAttribute("TributavelNatalAA")> _
		Public Property TributavelNatalAA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelNatalAA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TributavelNatalAA, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TributavelNatalAAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TributavelNatalAA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelNatalAA)
				If Not value Then
					SetColumnValue(Columns.TributavelNatalAA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TributavelNatalAA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 52.
		''' </summary>
		<XmlAttribute("TaxaAplicadaNatalAA")> _
		Public Property TaxaAplicadaNatalAA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaNatalAA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaAplicadaNatalAA, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaAplicadaNatalAAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaNatalAA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaNatalAA)
				If Not value Then
					SetColumnValue(Columns.TaxaAplicadaNatalAA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaAplicadaNatalAA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 53.
		''' </summary>
		<XmlAttribute("TributavelPensoesAA")> _
		Public Property TributavelPensoesAA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelPensoesAA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TributavelPensoesAA, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes Nothing even when the column was already null, which is harmless.
		''' </summary>
		<XmlIgnore()> _
		Public Property TributavelPensoesAAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TributavelPensoesAA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelPensoesAA)
				If Not value Then
					SetColumnValue(Columns.TributavelPensoesAA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TributavelPensoesAA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 54.
		''' </summary>
		<XmlAttribute("TaxaAplicadaPensoesAA")> _
		Public Property TaxaAplicadaPensoesAA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaPensoesAA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaAplicadaPensoesAA, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaAplicadaPensoesAAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaPensoesAA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaPensoesAA)
				If Not value Then
					SetColumnValue(Columns.TaxaAplicadaPensoesAA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaAplicadaPensoesAA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 55, spelled TributavelRescisaoAA.
		''' </summary>
		<XmlAttribute("TributavelRescisaoAA")> _
		Public Property TributavelRescisaoAA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelRescisaoAA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TributavelRescisaoAA, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TributavelRescisaoAAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TributavelRescisaoAA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelRescisaoAA)
				If Not value Then
					SetColumnValue(Columns.TributavelRescisaoAA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TributavelRescisaoAA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 56.
		''' </summary>
		<XmlAttribute("TaxaAplicadaRescisaoAA")> _
		Public Property TaxaAplicadaRescisaoAA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaRescisaoAA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaAplicadaRescisaoAA, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaAplicadaRescisaoAAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaRescisaoAA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaRescisaoAA)
				If Not value Then
					SetColumnValue(Columns.TaxaAplicadaRescisaoAA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaAplicadaRescisaoAA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 57.
		''' </summary>
		<XmlAttribute("TributavelA68AA")> _
		Public Property TributavelA68AA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelA68AA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TributavelA68AA, value)
			End Set
		End Property

		''' <summary>
		''' True over a stored TributavelA68AA value leaves it untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property TributavelA68AAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TributavelA68AA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelA68AA)
				If Not value Then
					SetColumnValue(Columns.TributavelA68AA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TributavelA68AA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 58.
		''' </summary>
		<XmlAttribute("TaxaAplicadaA68AA")> _
		Public Property TaxaAplicadaA68AA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaA68AA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TaxaAplicadaA68AA, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaAplicadaA68AAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaA68AA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaA68AA)
				If Not value Then
					SetColumnValue(Columns.TaxaAplicadaA68AA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TaxaAplicadaA68AA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 59.
		''' </summary>
		<XmlAttribute("TributavelA23AA")> _
		Public Property TributavelA23AA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelA23AA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TributavelA23AA, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TributavelA23AAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TributavelA23AA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelA23AA)
				If Not value Then
					SetColumnValue(Columns.TributavelA23AA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TributavelA23AA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Index 60, the last Double before the key.
		''' </summary>
		<XmlAttribute("TributavelCalculoIRSRetroativos")> _
		Public Property TributavelCalculoIRSRetroativos() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelCalculoIRSRetroativos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TributavelCalculoIRSRetroativos, value)
			End Set
		End Property

		''' <summary>
		''' Only this flag shows whether TributavelCalculoIRSRetroativos is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property TributavelCalculoIRSRetroativosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TributavelCalculoIRSRetroativos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TributavelCalculoIRSRetroativos)
				If Not value Then
					SetColumnValue(Columns.TributavelCalculoIRSRetroativos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TributavelCalculoIRSRetroativos, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The key is read as a plain Integer with no Nullable step or HasValue companion, which
		''' matches its non-nullable, auto-incremented column at index 61.
		''' </summary>
		<XmlAttribute("Pk_VencimentoDescontoIRS")> _
		Public Property Pk_VencimentoDescontoIRS() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentoDescontoIRS)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentoDescontoIRS, value)
			End Set
		End Property

		''' <summary>
		''' Index 62, the final column, with null read as 0.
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

		''' <summary>
		''' Same three-way setter as the other Double companions.
		''' </summary>
		<XmlIgnore()> _
		Public Property TaxaAplicadaAnosAnterioresHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TaxaAplicadaAnosAnteriores) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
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
		''' Typed accessors fetch metadata by index, not by name. Index 0 is valid only because
		''' FK_Vencimento is the first Add in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescontoPensoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescontoAnosAnterioresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DescontoSubFeriasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DescontoSubNatalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 is the Int32 DescontoCorrenteAno column.
		''' </summary>
		Public Shared ReadOnly Property DescontoCorrenteAnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property DescontoPensoesAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property ValorTributavelPensoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property ValorTributavelCorrenteAnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 is TotalRescicao; it is not the key, unlike index 9 in the sibling table class.
		''' </summary>
		Public Shared ReadOnly Property TotalRescicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property AcertoRetroativosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaAplicadaCorrenteAnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property TributavelSubFeriasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property TributavelSubNatalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property DescontoTrabSuplementarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property DescontoTrabSuplementarAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property CategoriaA68DescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property DescontoFeriasAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property DescontoNatalAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property TributavelRescicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property ValorTributavelAnosAnterioresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property DescontoRescisaoAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property TributavelTrabSuplementarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property AcertoRetroativosPensoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property DescontoA68AAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		''' <summary>
		''' Index 25 is the first of the string columns.
		''' </summary>
		Public Shared ReadOnly Property FTaxaTributavelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property FTaxaFeriasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		Public Shared ReadOnly Property FTaxaNatalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		Public Shared ReadOnly Property FTaxaPensoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		Public Shared ReadOnly Property FTaxaRescisaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		Public Shared ReadOnly Property FTaxaTrabSuplColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		Public Shared ReadOnly Property FTaxaA68Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(31)
			End Get
		End Property

		Public Shared ReadOnly Property FTaxaTributavelAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(32)
			End Get
		End Property

		Public Shared ReadOnly Property FTaxaTrabSuplAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(33)
			End Get
		End Property

		Public Shared ReadOnly Property FTaxaFeriasAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(34)
			End Get
		End Property

		Public Shared ReadOnly Property FTaxaNatalAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(35)
			End Get
		End Property

		Public Shared ReadOnly Property FTaxaPensoesAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(36)
			End Get
		End Property

		Public Shared ReadOnly Property FTaxaRescisaoAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(37)
			End Get
		End Property

		''' <summary>
		''' Index 38 is the last string column.
		''' </summary>
		Public Shared ReadOnly Property FTaxaA68AAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(38)
			End Get
		End Property

		''' <summary>
		''' Index 39 is where the Double columns resume.
		''' </summary>
		Public Shared ReadOnly Property TaxaAplicadaPensoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(39)
			End Get
		End Property

		Public Shared ReadOnly Property TaxalRescicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(40)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaAplicadaSubFeriasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(41)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaAplicadaSubNatalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(42)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaTrabSuplementarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(43)
			End Get
		End Property

		Public Shared ReadOnly Property TributavelTrabSuplementarAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(44)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaTrabSuplementarAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(45)
			End Get
		End Property

		''' <summary>
		''' Index 46 is CategoriaA23.
		''' </summary>
		Public Shared ReadOnly Property CategoriaA23Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(46)
			End Get
		End Property

		Public Shared ReadOnly Property CategoriaA68TributavelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(47)
			End Get
		End Property

		Public Shared ReadOnly Property CategoriaA68TaxaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(48)
			End Get
		End Property

		Public Shared ReadOnly Property TributavelFeriasAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(49)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaAplicadaFeriasAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(50)
			End Get
		End Property

		Public Shared ReadOnly Property TributavelNatalAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(51)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaAplicadaNatalAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(52)
			End Get
		End Property

		Public Shared ReadOnly Property TributavelPensoesAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(53)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaAplicadaPensoesAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(54)
			End Get
		End Property

		Public Shared ReadOnly Property TributavelRescisaoAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(55)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaAplicadaRescisaoAAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(56)
			End Get
		End Property

		Public Shared ReadOnly Property TributavelA68AAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(57)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaAplicadaA68AAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(58)
			End Get
		End Property

		Public Shared ReadOnly Property TributavelA23AAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(59)
			End Get
		End Property

		''' <summary>
		''' Index 60 is the last column before the key.
		''' </summary>
		Public Shared ReadOnly Property TributavelCalculoIRSRetroativosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(60)
			End Get
		End Property

		''' <summary>
		''' Index 61 is the key column. Any column inserted before it in GetTableSchema would shift
		''' this index.
		''' </summary>
		Public Shared ReadOnly Property Pk_VencimentoDescontoIRSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(61)
			End Get
		End Property

		''' <summary>
		''' Index 62 is the final entry of the 63-column list.
		''' </summary>
		Public Shared ReadOnly Property TaxaAplicadaAnosAnterioresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(62)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Table column names held as shared strings. Every accessor reads and writes through
		''' these, and they are the names to pass to the column-loading constructor.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure needs at least one instance member, and this field provides
			''' it.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Holds the table spelling "FK_Vencimento", which differs from the property name.
			''' </summary>
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared DescontoPensoes As String = "DescontoPensoes"
			Public Shared DescontoAnosAnteriores As String = "DescontoAnosAnteriores"
			Public Shared DescontoSubFerias As String = "DescontoSubFerias"
			Public Shared DescontoSubNatal As String = "DescontoSubNatal"
			''' <summary>
			''' The only Int32 column besides FK_Vencimento and the key.
			''' </summary>
			Public Shared DescontoCorrenteAno As String = "DescontoCorrenteAno"
			Public Shared DescontoPensoesAA As String = "DescontoPensoesAA"
			Public Shared ValorTributavelPensoes As String = "ValorTributavelPensoes"
			Public Shared ValorTributavelCorrenteAno As String = "ValorTributavelCorrenteAno"
			Public Shared TotalRescicao As String = "TotalRescicao"
			Public Shared AcertoRetroativos As String = "AcertoRetroativos"
			Public Shared TaxaAplicadaCorrenteAno As String = "TaxaAplicadaCorrenteAno"
			Public Shared TributavelSubFerias As String = "TributavelSubFerias"
			Public Shared TributavelSubNatal As String = "TributavelSubNatal"
			Public Shared DescontoTrabSuplementar As String = "DescontoTrabSuplementar"
			Public Shared DescontoTrabSuplementarAA As String = "DescontoTrabSuplementarAA"
			Public Shared CategoriaA68Desconto As String = "CategoriaA68Desconto"
			Public Shared DescontoFeriasAA As String = "DescontoFeriasAA"
			Public Shared DescontoNatalAA As String = "DescontoNatalAA"
			Public Shared TributavelRescicao As String = "TributavelRescicao"
			Public Shared ValorTributavelAnosAnteriores As String = "ValorTributavelAnosAnteriores"
			Public Shared DescontoRescisaoAA As String = "DescontoRescisaoAA"
			Public Shared TributavelTrabSuplementar As String = "TributavelTrabSuplementar"
			Public Shared AcertoRetroativosPensoes As String = "AcertoRetroativosPensoes"
			Public Shared DescontoA68AA As String = "DescontoA68AA"
			''' <summary>
			''' First of the string column names.
			''' </summary>
			Public Shared FTaxaTributavel As String = "FTaxaTributavel"
			Public Shared FTaxaFerias As String = "FTaxaFerias"
			Public Shared FTaxaNatal As String = "FTaxaNatal"
			Public Shared FTaxaPensoes As String = "FTaxaPensoes"
			Public Shared FTaxaRescisao As String = "FTaxaRescisao"
			Public Shared FTaxaTrabSupl As String = "FTaxaTrabSupl"
			Public Shared FTaxaA68 As String = "FTaxaA68"
			Public Shared FTaxaTributavelAA As String = "FTaxaTributavelAA"
			Public Shared FTaxaTrabSuplAA As String = "FTaxaTrabSuplAA"
			Public Shared FTaxaFeriasAA As String = "FTaxaFeriasAA"
			Public Shared FTaxaNatalAA As String = "FTaxaNatalAA"
			Public Shared FTaxaPensoesAA As String = "FTaxaPensoesAA"
			Public Shared FTaxaRescisaoAA As String = "FTaxaRescisaoAA"
			Public Shared FTaxaA68AA As String = "FTaxaA68AA"
			Public Shared TaxaAplicadaPensoes As String = "TaxaAplicadaPensoes"
			''' <summary>
			''' Spelled as in the table.
			''' </summary>
			Public Shared TaxalRescicao As String = "TaxalRescicao"
			Public Shared TaxaAplicadaSubFerias As String = "TaxaAplicadaSubFerias"
			Public Shared TaxaAplicadaSubNatal As String = "TaxaAplicadaSubNatal"
			Public Shared TaxaTrabSuplementar As String = "TaxaTrabSuplementar"
			Public Shared TributavelTrabSuplementarAA As String = "TributavelTrabSuplementarAA"
			Public Shared TaxaTrabSuplementarAA As String = "TaxaTrabSuplementarAA"
			Public Shared CategoriaA23 As String = "CategoriaA23"
			Public Shared CategoriaA68Tributavel As String = "CategoriaA68Tributavel"
			Public Shared CategoriaA68Taxa As String = "CategoriaA68Taxa"
			Public Shared TributavelFeriasAA As String = "TributavelFeriasAA"
			Public Shared TaxaAplicadaFeriasAA As String = "TaxaAplicadaFeriasAA"
			Public Shared TributavelNatalAA As String = "TributavelNatalAA"
			Public Shared TaxaAplicadaNatalAA As String = "TaxaAplicadaNatalAA"
			Public Shared TributavelPensoesAA As String = "TributavelPensoesAA"
			Public Shared TaxaAplicadaPensoesAA As String = "TaxaAplicadaPensoesAA"
			Public Shared TributavelRescisaoAA As String = "TributavelRescisaoAA"
			Public Shared TaxaAplicadaRescisaoAA As String = "TaxaAplicadaRescisaoAA"
			Public Shared TributavelA68AA As String = "TributavelA68AA"
			Public Shared TaxaAplicadaA68AA As String = "TaxaAplicadaA68AA"
			Public Shared TributavelA23AA As String = "TributavelA23AA"
			Public Shared TributavelCalculoIRSRetroativos As String = "TributavelCalculoIRSRetroativos"
			''' <summary>
			''' The key name uses the table's upper-case "PK_" prefix.
			''' </summary>
			Public Shared Pk_VencimentoDescontoIRS As String = "PK_VencimentoDescontoIRS"
			''' <summary>
			''' Last entry, matching index 62.
			''' </summary>
			Public Shared TaxaAplicadaAnosAnteriores As String = "TaxaAplicadaAnosAnteriores"
		End Structure
#End Region
	End Class
End Namespace
