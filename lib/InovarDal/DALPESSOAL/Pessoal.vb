Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the Pessoal table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Pessoal
		Inherits ActiveRecord(Of Pessoal)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds an empty row that has not been saved. SetSQLProps runs first so the shared table
		''' schema exists before SetDefaults touches any column. MarkNew runs last and flags the
		''' instance as new for the ActiveRecord base. The loading constructors further down never
		''' call MarkNew.
		''' </summary>
		Public Sub New()
			' Every constructor starts with this call. GetTableSchema builds the 176-column schema
			' only when IsSchemaInitialized is false, so later instances reuse the schema that is
			' already there.
			SetSQLProps()
			' Applies the base class defaults after the schema exists. The New(Boolean) overload
			' skips this step entirely.
			InitSetDefaults()
			' This call is what separates a blank record from a loaded one. The keyed constructors
			' leave that state to LoadByKey or LoadByParam instead.
			MarkNew()
		End Sub

		''' <summary>
		''' A second constructor for a blank row, where the flag chooses between ForceDefaults and
		''' nothing at all. InitSetDefaults is not called on either path. With False, every column
		''' starts unset rather than holding the values SetDefaults would give through New().
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			' Only True reaches ForceDefaults. False leaves every column without any default and
			' goes straight to MarkNew.
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			' Both branches end here, so the instance is marked new whether or not database
			' defaults were forced.
			MarkNew()
		End Sub

		''' <summary>
		''' Private wrapper over the base class SetDefaults. The parameterless constructor and both
		''' loading constructors call it. New(Boolean) does not.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads one existing row by its primary key. The order is schema, then SetDefaults, then
		''' LoadByKey, so the load runs against a populated schema. keyID is typed Object and is
		''' passed to LoadByKey exactly as the caller supplied it. No MarkNew call is made here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			' The key column that LoadByKey matches against is the one flagged IsPrimaryKey in
			' GetTableSchema, which is PK_Pessoal at position 0.
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column and value pair instead of the key. Pass one of the Columns structure
		''' strings, which hold the stored spellings such as "NOME". Property names such as Nome
		''' differ in case for many columns and should not be passed here.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			' The column name and value go to the base LoadByParam as given. The schema built by
			' SetSQLProps above is what gives that name its meaning.
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared and Protected so that the constructors and the Schema accessor can all trigger
		''' the build. It does nothing beyond forwarding to GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy entry point used by every typed column accessor and by CreateQuery. When BaseSchema
		''' is still Nothing, it runs the build first. Reading Schema before any Pessoal instance
		''' exists therefore still returns a populated table.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' BaseSchema is the shared slot that GetTableSchema fills as its last step.
				' Nothing here means no build has finished yet.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				' After the check above, the schema just built or cached is returned. The typed
				' accessors index straight into its Columns collection.
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Describes the whole Pessoal table in code: one TableColumn per stored column, added in a
		''' fixed order. That order carries weight, because the Typed Columns region reads columns
		''' by position, from 0 for PK_Pessoal up to 175 for Ts_Prog4T_Dias. Inserting, removing or
		''' reordering a block here shifts every later index those accessors use.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' Guard against rebuilding. When the flag reports an initialised schema, the method
			' returns without touching BaseSchema or the provider.
			If Not IsSchemaInitialized Then
				' The table is tied to the provider named "SubSonicProviderPessoal". The same
				' provider name and the table name "Pessoal" are used again for AddSchema at the
				' end of this method, so change all of them together.
				Dim schema As New TableSchema.Table("Pessoal", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				' Starts from an empty collection. Each Add below appends, so a column's position
				' equals its order of appearance in this method.
				schema.Columns = New TableSchema.TableColumnCollection()
				' Owner schema "dbo" is recorded on the table description used by queries built
				' from it.
				schema.SchemaName = "dbo"

				' Position 0 and the only key column: Int32, auto-increment, not nullable, primary
				' key. Every other column in this method is nullable and not part of the key. That
				' is why Pk_Pessoal is the only value property without a Nullable wrapper.
				Dim colvarPk_Pessoal As New TableSchema.TableColumn(schema)
				colvarPk_Pessoal.ColumnName = "PK_Pessoal"
				colvarPk_Pessoal.DataType = DbType.Int32
				colvarPk_Pessoal.MaxLength = 0
				' Marked as generated by the database. The other 175 columns all set AutoIncrement
				' to False.
				colvarPk_Pessoal.AutoIncrement = True
				' The single column declared non-nullable. This is why the Pk_Pessoal property
				' reads a plain Integer and has no HasValue companion.
				colvarPk_Pessoal.IsNullable = False
				' LoadByKey in the keyed constructor matches against the column flagged here.
				colvarPk_Pessoal.IsPrimaryKey = True
				colvarPk_Pessoal.IsForeignKey = False
				colvarPk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarPk_Pessoal)

				' Position 1, stored as "NOME": a nullable string. The Nome property passes it
				' through untouched, and NomeColumn reaches it by index 1.
				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "NOME"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 0
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				' Position 2, "DOCENTE", held as DbType.String rather than Boolean. The Docente
				' property therefore hands back text, and DocenteColumn finds it at index 2.
				Dim colvarDocente As New TableSchema.TableColumn(schema)
				colvarDocente.ColumnName = "DOCENTE"
				colvarDocente.DataType = DbType.String
				colvarDocente.MaxLength = 0
				colvarDocente.AutoIncrement = False
				colvarDocente.IsNullable = True
				colvarDocente.IsPrimaryKey = False
				colvarDocente.IsForeignKey = False
				colvarDocente.IsReadOnly = False
				schema.Columns.Add(colvarDocente)

				' Position 3, "NUMPROC", a nullable Int32. The Numproc property turns a null into
				' 0, so NumprocHasValue is the only way to tell the two apart.
				Dim colvarNumproc As New TableSchema.TableColumn(schema)
				colvarNumproc.ColumnName = "NUMPROC"
				colvarNumproc.DataType = DbType.Int32
				colvarNumproc.MaxLength = 0
				colvarNumproc.AutoIncrement = False
				colvarNumproc.IsNullable = True
				colvarNumproc.IsPrimaryKey = False
				colvarNumproc.IsForeignKey = False
				colvarNumproc.IsReadOnly = False
				schema.Columns.Add(colvarNumproc)

				' Position 4, "Deleted", a nullable Boolean. A null reads as False through
				' Deleted, so only DeletedHasValue shows whether the column holds anything.
				Dim colvarDeleted As New TableSchema.TableColumn(schema)
				colvarDeleted.ColumnName = "Deleted"
				colvarDeleted.DataType = DbType.Boolean
				colvarDeleted.MaxLength = 0
				colvarDeleted.AutoIncrement = False
				colvarDeleted.IsNullable = True
				colvarDeleted.IsPrimaryKey = False
				colvarDeleted.IsForeignKey = False
				colvarDeleted.IsReadOnly = False
				schema.Columns.Add(colvarDeleted)

				' Position 5, "Activo", a nullable Boolean with the same handling. Activo gives
				' False for null, and ActivoHasValue reports the null state.
				Dim colvarActivo As New TableSchema.TableColumn(schema)
				colvarActivo.ColumnName = "Activo"
				colvarActivo.DataType = DbType.Boolean
				colvarActivo.MaxLength = 0
				colvarActivo.AutoIncrement = False
				colvarActivo.IsNullable = True
				colvarActivo.IsPrimaryKey = False
				colvarActivo.IsForeignKey = False
				colvarActivo.IsReadOnly = False
				schema.Columns.Add(colvarActivo)

				' Position 6, "CF", a nullable Double. The Cf property substitutes 0 for null.
				Dim colvarCf As New TableSchema.TableColumn(schema)
				colvarCf.ColumnName = "CF"
				colvarCf.DataType = DbType.Double
				colvarCf.MaxLength = 0
				colvarCf.AutoIncrement = False
				colvarCf.IsNullable = True
				colvarCf.IsPrimaryKey = False
				colvarCf.IsForeignKey = False
				colvarCf.IsReadOnly = False
				schema.Columns.Add(colvarCf)

				' Position 7, a nullable string read by EmailInstitucional. The stored name and
				' the property name are spelled alike.
				Dim colvarEmailInstitucional As New TableSchema.TableColumn(schema)
				colvarEmailInstitucional.ColumnName = "EmailInstitucional"
				colvarEmailInstitucional.DataType = DbType.String
				colvarEmailInstitucional.MaxLength = 0
				colvarEmailInstitucional.AutoIncrement = False
				colvarEmailInstitucional.IsNullable = True
				colvarEmailInstitucional.IsPrimaryKey = False
				colvarEmailInstitucional.IsForeignKey = False
				colvarEmailInstitucional.IsReadOnly = False
				schema.Columns.Add(colvarEmailInstitucional)

				' Position 8, stored in capitals as "EMAIL" while the property is Email.
				' Columns.Email holds the capitalised text used for the column lookups.
				Dim colvarEmail As New TableSchema.TableColumn(schema)
				colvarEmail.ColumnName = "EMAIL"
				colvarEmail.DataType = DbType.String
				colvarEmail.MaxLength = 0
				colvarEmail.AutoIncrement = False
				colvarEmail.IsNullable = True
				colvarEmail.IsPrimaryKey = False
				colvarEmail.IsForeignKey = False
				colvarEmail.IsReadOnly = False
				schema.Columns.Add(colvarEmail)

				' Position 9, "ID_Categoria", a nullable Int32 mapped to Id_Categoria with 0
				' substituted for null.
				Dim colvarId_Categoria As New TableSchema.TableColumn(schema)
				colvarId_Categoria.ColumnName = "ID_Categoria"
				colvarId_Categoria.DataType = DbType.Int32
				colvarId_Categoria.MaxLength = 0
				colvarId_Categoria.AutoIncrement = False
				colvarId_Categoria.IsNullable = True
				colvarId_Categoria.IsPrimaryKey = False
				colvarId_Categoria.IsForeignKey = False
				colvarId_Categoria.IsReadOnly = False
				schema.Columns.Add(colvarId_Categoria)

				' Position 10, the first DateTime column. DataCessacaoFuncao returns New
				' DateTime(1900, 1, 1) when the stored value is null. That placeholder is also
				' what DataCessacaoFuncaoHasValue = True seeds.
				Dim colvarDataCessacaoFuncao As New TableSchema.TableColumn(schema)
				colvarDataCessacaoFuncao.ColumnName = "DataCessacaoFuncao"
				colvarDataCessacaoFuncao.DataType = DbType.DateTime
				colvarDataCessacaoFuncao.MaxLength = 0
				colvarDataCessacaoFuncao.AutoIncrement = False
				colvarDataCessacaoFuncao.IsNullable = True
				colvarDataCessacaoFuncao.IsPrimaryKey = False
				colvarDataCessacaoFuncao.IsForeignKey = False
				colvarDataCessacaoFuncao.IsReadOnly = False
				schema.Columns.Add(colvarDataCessacaoFuncao)

				' Position 11, "FK_TabelaUtilizadores", a nullable Int32 surfaced as
				' Fk_TabelaUtilizadores. 0 stands in for null.
				Dim colvarFk_TabelaUtilizadores As New TableSchema.TableColumn(schema)
				colvarFk_TabelaUtilizadores.ColumnName = "FK_TabelaUtilizadores"
				colvarFk_TabelaUtilizadores.DataType = DbType.Int32
				colvarFk_TabelaUtilizadores.MaxLength = 0
				colvarFk_TabelaUtilizadores.AutoIncrement = False
				colvarFk_TabelaUtilizadores.IsNullable = True
				colvarFk_TabelaUtilizadores.IsPrimaryKey = False
				colvarFk_TabelaUtilizadores.IsForeignKey = False
				colvarFk_TabelaUtilizadores.IsReadOnly = False
				schema.Columns.Add(colvarFk_TabelaUtilizadores)

				' Position 12, "GR", a nullable string read by the Gr property without any
				' substitution.
				Dim colvarGr As New TableSchema.TableColumn(schema)
				colvarGr.ColumnName = "GR"
				colvarGr.DataType = DbType.String
				colvarGr.MaxLength = 0
				colvarGr.AutoIncrement = False
				colvarGr.IsNullable = True
				colvarGr.IsPrimaryKey = False
				colvarGr.IsForeignKey = False
				colvarGr.IsReadOnly = False
				schema.Columns.Add(colvarGr)

				' Position 13, "Escola", a nullable Int32. The Escola property yields 0 for null.
				Dim colvarEscola As New TableSchema.TableColumn(schema)
				colvarEscola.ColumnName = "Escola"
				colvarEscola.DataType = DbType.Int32
				colvarEscola.MaxLength = 0
				colvarEscola.AutoIncrement = False
				colvarEscola.IsNullable = True
				colvarEscola.IsPrimaryKey = False
				colvarEscola.IsForeignKey = False
				colvarEscola.IsReadOnly = False
				schema.Columns.Add(colvarEscola)

				' Position 14, a nullable Boolean behind AbonadoNestaEscola, which reads as False
				' when null.
				Dim colvarAbonadoNestaEscola As New TableSchema.TableColumn(schema)
				colvarAbonadoNestaEscola.ColumnName = "AbonadoNestaEscola"
				colvarAbonadoNestaEscola.DataType = DbType.Boolean
				colvarAbonadoNestaEscola.MaxLength = 0
				colvarAbonadoNestaEscola.AutoIncrement = False
				colvarAbonadoNestaEscola.IsNullable = True
				colvarAbonadoNestaEscola.IsPrimaryKey = False
				colvarAbonadoNestaEscola.IsForeignKey = False
				colvarAbonadoNestaEscola.IsReadOnly = False
				schema.Columns.Add(colvarAbonadoNestaEscola)

				' Position 15, "Vinculo", a nullable Int32. SegundoVinculo at position 161 is a
				' separate column of the same type.
				Dim colvarVinculo As New TableSchema.TableColumn(schema)
				colvarVinculo.ColumnName = "Vinculo"
				colvarVinculo.DataType = DbType.Int32
				colvarVinculo.MaxLength = 0
				colvarVinculo.AutoIncrement = False
				colvarVinculo.IsNullable = True
				colvarVinculo.IsPrimaryKey = False
				colvarVinculo.IsForeignKey = False
				colvarVinculo.IsReadOnly = False
				schema.Columns.Add(colvarVinculo)

				' Position 16, NumeroIdentificacao, kept as a String. Leading zeros or letters in
				' the stored text come back exactly as stored.
				Dim colvarNumeroIdentificacao As New TableSchema.TableColumn(schema)
				colvarNumeroIdentificacao.ColumnName = "NumeroIdentificacao"
				colvarNumeroIdentificacao.DataType = DbType.String
				colvarNumeroIdentificacao.MaxLength = 0
				colvarNumeroIdentificacao.AutoIncrement = False
				colvarNumeroIdentificacao.IsNullable = True
				colvarNumeroIdentificacao.IsPrimaryKey = False
				colvarNumeroIdentificacao.IsForeignKey = False
				colvarNumeroIdentificacao.IsReadOnly = False
				schema.Columns.Add(colvarNumeroIdentificacao)

				' Position 17, "TAXAIRS", a nullable Double behind Taxairs with 0 substituted for
				' null.
				Dim colvarTaxairs As New TableSchema.TableColumn(schema)
				colvarTaxairs.ColumnName = "TAXAIRS"
				colvarTaxairs.DataType = DbType.Double
				colvarTaxairs.MaxLength = 0
				colvarTaxairs.AutoIncrement = False
				colvarTaxairs.IsNullable = True
				colvarTaxairs.IsPrimaryKey = False
				colvarTaxairs.IsForeignKey = False
				colvarTaxairs.IsReadOnly = False
				schema.Columns.Add(colvarTaxairs)

				' Position 18, "ID_CodPostal", a nullable Int32 behind Id_CodPostal.
				Dim colvarId_CodPostal As New TableSchema.TableColumn(schema)
				colvarId_CodPostal.ColumnName = "ID_CodPostal"
				colvarId_CodPostal.DataType = DbType.Int32
				colvarId_CodPostal.MaxLength = 0
				colvarId_CodPostal.AutoIncrement = False
				colvarId_CodPostal.IsNullable = True
				colvarId_CodPostal.IsPrimaryKey = False
				colvarId_CodPostal.IsForeignKey = False
				colvarId_CodPostal.IsReadOnly = False
				schema.Columns.Add(colvarId_CodPostal)

				' Position 19, "DATA_NAS", a nullable DateTime behind Data_Nas. A null reads as
				' the DateTime(1900, 1, 1) placeholder.
				Dim colvarData_Nas As New TableSchema.TableColumn(schema)
				colvarData_Nas.ColumnName = "DATA_NAS"
				colvarData_Nas.DataType = DbType.DateTime
				colvarData_Nas.MaxLength = 0
				colvarData_Nas.AutoIncrement = False
				colvarData_Nas.IsNullable = True
				colvarData_Nas.IsPrimaryKey = False
				colvarData_Nas.IsForeignKey = False
				colvarData_Nas.IsReadOnly = False
				schema.Columns.Add(colvarData_Nas)

				' Position 20, "DATA_VAL", a nullable DateTime behind Data_Val, with the same
				' placeholder rule on read.
				Dim colvarData_Val As New TableSchema.TableColumn(schema)
				colvarData_Val.ColumnName = "DATA_VAL"
				colvarData_Val.DataType = DbType.DateTime
				colvarData_Val.MaxLength = 0
				colvarData_Val.AutoIncrement = False
				colvarData_Val.IsNullable = True
				colvarData_Val.IsPrimaryKey = False
				colvarData_Val.IsForeignKey = False
				colvarData_Val.IsReadOnly = False
				schema.Columns.Add(colvarData_Val)

				' Position 21, "NIB", a nullable string behind Nib.
				Dim colvarNib As New TableSchema.TableColumn(schema)
				colvarNib.ColumnName = "NIB"
				colvarNib.DataType = DbType.String
				colvarNib.MaxLength = 0
				colvarNib.AutoIncrement = False
				colvarNib.IsNullable = True
				colvarNib.IsPrimaryKey = False
				colvarNib.IsForeignKey = False
				colvarNib.IsReadOnly = False
				schema.Columns.Add(colvarNib)

				' Position 22, "ID_EstadoCivil", a nullable Int32 behind Id_EstadoCivil.
				Dim colvarId_EstadoCivil As New TableSchema.TableColumn(schema)
				colvarId_EstadoCivil.ColumnName = "ID_EstadoCivil"
				colvarId_EstadoCivil.DataType = DbType.Int32
				colvarId_EstadoCivil.MaxLength = 0
				colvarId_EstadoCivil.AutoIncrement = False
				colvarId_EstadoCivil.IsNullable = True
				colvarId_EstadoCivil.IsPrimaryKey = False
				colvarId_EstadoCivil.IsForeignKey = False
				colvarId_EstadoCivil.IsReadOnly = False
				schema.Columns.Add(colvarId_EstadoCivil)

				' Position 23, "Iban", a nullable string. A second value of the same shape lives
				' in Iban_MultiMoeda at position 31.
				Dim colvarIban As New TableSchema.TableColumn(schema)
				colvarIban.ColumnName = "Iban"
				colvarIban.DataType = DbType.String
				colvarIban.MaxLength = 0
				colvarIban.AutoIncrement = False
				colvarIban.IsNullable = True
				colvarIban.IsPrimaryKey = False
				colvarIban.IsForeignKey = False
				colvarIban.IsReadOnly = False
				schema.Columns.Add(colvarIban)

				' Position 24, "NUMFIL", stored as Double rather than Int32. Numfil therefore
				' returns a Double, with 0 for null.
				Dim colvarNumfil As New TableSchema.TableColumn(schema)
				colvarNumfil.ColumnName = "NUMFIL"
				colvarNumfil.DataType = DbType.Double
				colvarNumfil.MaxLength = 0
				colvarNumfil.AutoIncrement = False
				colvarNumfil.IsNullable = True
				colvarNumfil.IsPrimaryKey = False
				colvarNumfil.IsForeignKey = False
				colvarNumfil.IsReadOnly = False
				schema.Columns.Add(colvarNumfil)

				' Position 25, "NUMTIT", also a Double, read through Numtit with 0 for null.
				Dim colvarNumtit As New TableSchema.TableColumn(schema)
				colvarNumtit.ColumnName = "NUMTIT"
				colvarNumtit.DataType = DbType.Double
				colvarNumtit.MaxLength = 0
				colvarNumtit.AutoIncrement = False
				colvarNumtit.IsNullable = True
				colvarNumtit.IsPrimaryKey = False
				colvarNumtit.IsForeignKey = False
				colvarNumtit.IsReadOnly = False
				schema.Columns.Add(colvarNumtit)

				' Position 26, "NFILDEF", a Double read through Nfildef.
				Dim colvarNfildef As New TableSchema.TableColumn(schema)
				colvarNfildef.ColumnName = "NFILDEF"
				colvarNfildef.DataType = DbType.Double
				colvarNfildef.MaxLength = 0
				colvarNfildef.AutoIncrement = False
				colvarNfildef.IsNullable = True
				colvarNfildef.IsPrimaryKey = False
				colvarNfildef.IsForeignKey = False
				colvarNfildef.IsReadOnly = False
				schema.Columns.Add(colvarNfildef)

				' Position 27, EntidadePatronalSS, held as a nullable Double. Its counterpart
				' EntidadePatronalCGA at position 37 uses the same type.
				Dim colvarEntidadePatronalSS As New TableSchema.TableColumn(schema)
				colvarEntidadePatronalSS.ColumnName = "EntidadePatronalSS"
				colvarEntidadePatronalSS.DataType = DbType.Double
				colvarEntidadePatronalSS.MaxLength = 0
				colvarEntidadePatronalSS.AutoIncrement = False
				colvarEntidadePatronalSS.IsNullable = True
				colvarEntidadePatronalSS.IsPrimaryKey = False
				colvarEntidadePatronalSS.IsForeignKey = False
				colvarEntidadePatronalSS.IsReadOnly = False
				schema.Columns.Add(colvarEntidadePatronalSS)

				' Position 28, "MORADA", a nullable string behind Morada.
				Dim colvarMorada As New TableSchema.TableColumn(schema)
				colvarMorada.ColumnName = "MORADA"
				colvarMorada.DataType = DbType.String
				colvarMorada.MaxLength = 0
				colvarMorada.AutoIncrement = False
				colvarMorada.IsNullable = True
				colvarMorada.IsPrimaryKey = False
				colvarMorada.IsForeignKey = False
				colvarMorada.IsReadOnly = False
				schema.Columns.Add(colvarMorada)

				' Position 29, "FK_TipoIdentificacao", a nullable Int32 behind
				' Fk_TipoIdentificacao.
				Dim colvarFk_TipoIdentificacao As New TableSchema.TableColumn(schema)
				colvarFk_TipoIdentificacao.ColumnName = "FK_TipoIdentificacao"
				colvarFk_TipoIdentificacao.DataType = DbType.Int32
				colvarFk_TipoIdentificacao.MaxLength = 0
				colvarFk_TipoIdentificacao.AutoIncrement = False
				colvarFk_TipoIdentificacao.IsNullable = True
				colvarFk_TipoIdentificacao.IsPrimaryKey = False
				colvarFk_TipoIdentificacao.IsForeignKey = False
				colvarFk_TipoIdentificacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoIdentificacao)

				' Position 30, Swift_Bic, a nullable string with the same spelling for column and
				' property.
				Dim colvarSwift_Bic As New TableSchema.TableColumn(schema)
				colvarSwift_Bic.ColumnName = "Swift_Bic"
				colvarSwift_Bic.DataType = DbType.String
				colvarSwift_Bic.MaxLength = 0
				colvarSwift_Bic.AutoIncrement = False
				colvarSwift_Bic.IsNullable = True
				colvarSwift_Bic.IsPrimaryKey = False
				colvarSwift_Bic.IsForeignKey = False
				colvarSwift_Bic.IsReadOnly = False
				schema.Columns.Add(colvarSwift_Bic)

				' Position 31, Iban_MultiMoeda, a nullable string.
				Dim colvarIban_MultiMoeda As New TableSchema.TableColumn(schema)
				colvarIban_MultiMoeda.ColumnName = "Iban_MultiMoeda"
				colvarIban_MultiMoeda.DataType = DbType.String
				colvarIban_MultiMoeda.MaxLength = 0
				colvarIban_MultiMoeda.AutoIncrement = False
				colvarIban_MultiMoeda.IsNullable = True
				colvarIban_MultiMoeda.IsPrimaryKey = False
				colvarIban_MultiMoeda.IsForeignKey = False
				colvarIban_MultiMoeda.IsReadOnly = False
				schema.Columns.Add(colvarIban_MultiMoeda)

				' Position 32, Swift_Bic_MultiMoeda, a nullable string.
				Dim colvarSwift_Bic_MultiMoeda As New TableSchema.TableColumn(schema)
				colvarSwift_Bic_MultiMoeda.ColumnName = "Swift_Bic_MultiMoeda"
				colvarSwift_Bic_MultiMoeda.DataType = DbType.String
				colvarSwift_Bic_MultiMoeda.MaxLength = 0
				colvarSwift_Bic_MultiMoeda.AutoIncrement = False
				colvarSwift_Bic_MultiMoeda.IsNullable = True
				colvarSwift_Bic_MultiMoeda.IsPrimaryKey = False
				colvarSwift_Bic_MultiMoeda.IsForeignKey = False
				colvarSwift_Bic_MultiMoeda.IsReadOnly = False
				schema.Columns.Add(colvarSwift_Bic_MultiMoeda)

				' Position 33, Nacionalidade, stored as Int32. The property returns a number, with
				' 0 for null, rather than text.
				Dim colvarNacionalidade As New TableSchema.TableColumn(schema)
				colvarNacionalidade.ColumnName = "Nacionalidade"
				colvarNacionalidade.DataType = DbType.Int32
				colvarNacionalidade.MaxLength = 0
				colvarNacionalidade.AutoIncrement = False
				colvarNacionalidade.IsNullable = True
				colvarNacionalidade.IsPrimaryKey = False
				colvarNacionalidade.IsForeignKey = False
				colvarNacionalidade.IsReadOnly = False
				schema.Columns.Add(colvarNacionalidade)

				' Position 34, "TELEF", a nullable string behind Telef.
				Dim colvarTelef As New TableSchema.TableColumn(schema)
				colvarTelef.ColumnName = "TELEF"
				colvarTelef.DataType = DbType.String
				colvarTelef.MaxLength = 0
				colvarTelef.AutoIncrement = False
				colvarTelef.IsNullable = True
				colvarTelef.IsPrimaryKey = False
				colvarTelef.IsForeignKey = False
				colvarTelef.IsReadOnly = False
				schema.Columns.Add(colvarTelef)

				' Position 35, TelemovelInstitucional, a nullable string. Telemovel at position 49
				' is a separate column.
				Dim colvarTelemovelInstitucional As New TableSchema.TableColumn(schema)
				colvarTelemovelInstitucional.ColumnName = "TelemovelInstitucional"
				colvarTelemovelInstitucional.DataType = DbType.String
				colvarTelemovelInstitucional.MaxLength = 0
				colvarTelemovelInstitucional.AutoIncrement = False
				colvarTelemovelInstitucional.IsNullable = True
				colvarTelemovelInstitucional.IsPrimaryKey = False
				colvarTelemovelInstitucional.IsForeignKey = False
				colvarTelemovelInstitucional.IsReadOnly = False
				schema.Columns.Add(colvarTelemovelInstitucional)

				' Position 36, "ID_FuncResponsavel", a nullable Int32 behind Id_FuncResponsavel.
				Dim colvarId_FuncResponsavel As New TableSchema.TableColumn(schema)
				colvarId_FuncResponsavel.ColumnName = "ID_FuncResponsavel"
				colvarId_FuncResponsavel.DataType = DbType.Int32
				colvarId_FuncResponsavel.MaxLength = 0
				colvarId_FuncResponsavel.AutoIncrement = False
				colvarId_FuncResponsavel.IsNullable = True
				colvarId_FuncResponsavel.IsPrimaryKey = False
				colvarId_FuncResponsavel.IsForeignKey = False
				colvarId_FuncResponsavel.IsReadOnly = False
				schema.Columns.Add(colvarId_FuncResponsavel)

				' Position 37, EntidadePatronalCGA, a nullable Double.
				Dim colvarEntidadePatronalCGA As New TableSchema.TableColumn(schema)
				colvarEntidadePatronalCGA.ColumnName = "EntidadePatronalCGA"
				colvarEntidadePatronalCGA.DataType = DbType.Double
				colvarEntidadePatronalCGA.MaxLength = 0
				colvarEntidadePatronalCGA.AutoIncrement = False
				colvarEntidadePatronalCGA.IsNullable = True
				colvarEntidadePatronalCGA.IsPrimaryKey = False
				colvarEntidadePatronalCGA.IsForeignKey = False
				colvarEntidadePatronalCGA.IsReadOnly = False
				schema.Columns.Add(colvarEntidadePatronalCGA)

				' Position 38, DataEntradaEscola, a nullable DateTime that reads as the 1900
				' placeholder when null.
				Dim colvarDataEntradaEscola As New TableSchema.TableColumn(schema)
				colvarDataEntradaEscola.ColumnName = "DataEntradaEscola"
				colvarDataEntradaEscola.DataType = DbType.DateTime
				colvarDataEntradaEscola.MaxLength = 0
				colvarDataEntradaEscola.AutoIncrement = False
				colvarDataEntradaEscola.IsNullable = True
				colvarDataEntradaEscola.IsPrimaryKey = False
				colvarDataEntradaEscola.IsForeignKey = False
				colvarDataEntradaEscola.IsReadOnly = False
				schema.Columns.Add(colvarDataEntradaEscola)

				' Position 39, "FK_FuncionarioResponsavelVenc", a nullable Int32 behind
				' Fk_FuncionarioResponsavelVenc.
				Dim colvarFk_FuncionarioResponsavelVenc As New TableSchema.TableColumn(schema)
				colvarFk_FuncionarioResponsavelVenc.ColumnName = "FK_FuncionarioResponsavelVenc"
				colvarFk_FuncionarioResponsavelVenc.DataType = DbType.Int32
				colvarFk_FuncionarioResponsavelVenc.MaxLength = 0
				colvarFk_FuncionarioResponsavelVenc.AutoIncrement = False
				colvarFk_FuncionarioResponsavelVenc.IsNullable = True
				colvarFk_FuncionarioResponsavelVenc.IsPrimaryKey = False
				colvarFk_FuncionarioResponsavelVenc.IsForeignKey = False
				colvarFk_FuncionarioResponsavelVenc.IsReadOnly = False
				schema.Columns.Add(colvarFk_FuncionarioResponsavelVenc)

				' Position 40, Situacao, a nullable Int32. DescricaoSituacao at position 99 is a
				' separate string column.
				Dim colvarSituacao As New TableSchema.TableColumn(schema)
				colvarSituacao.ColumnName = "Situacao"
				colvarSituacao.DataType = DbType.Int32
				colvarSituacao.MaxLength = 0
				colvarSituacao.AutoIncrement = False
				colvarSituacao.IsNullable = True
				colvarSituacao.IsPrimaryKey = False
				colvarSituacao.IsForeignKey = False
				colvarSituacao.IsReadOnly = False
				schema.Columns.Add(colvarSituacao)

				' Position 41, ExportaDadosSIGA, a nullable Boolean read as False when null.
				Dim colvarExportaDadosSIGA As New TableSchema.TableColumn(schema)
				colvarExportaDadosSIGA.ColumnName = "ExportaDadosSIGA"
				colvarExportaDadosSIGA.DataType = DbType.Boolean
				colvarExportaDadosSIGA.MaxLength = 0
				colvarExportaDadosSIGA.AutoIncrement = False
				colvarExportaDadosSIGA.IsNullable = True
				colvarExportaDadosSIGA.IsPrimaryKey = False
				colvarExportaDadosSIGA.IsForeignKey = False
				colvarExportaDadosSIGA.IsReadOnly = False
				schema.Columns.Add(colvarExportaDadosSIGA)

				' Position 42, "DATAINIC", a nullable DateTime behind Datainic.
				Dim colvarDatainic As New TableSchema.TableColumn(schema)
				colvarDatainic.ColumnName = "DATAINIC"
				colvarDatainic.DataType = DbType.DateTime
				colvarDatainic.MaxLength = 0
				colvarDatainic.AutoIncrement = False
				colvarDatainic.IsNullable = True
				colvarDatainic.IsPrimaryKey = False
				colvarDatainic.IsForeignKey = False
				colvarDatainic.IsReadOnly = False
				schema.Columns.Add(colvarDatainic)

				' Position 43, "INDICE", stored as Double, so fractional values pass through
				' Indice unchanged. RemunTransitoriaIndice at position 129 is an Int32 instead.
				Dim colvarIndice As New TableSchema.TableColumn(schema)
				colvarIndice.ColumnName = "INDICE"
				colvarIndice.DataType = DbType.Double
				colvarIndice.MaxLength = 0
				colvarIndice.AutoIncrement = False
				colvarIndice.IsNullable = True
				colvarIndice.IsPrimaryKey = False
				colvarIndice.IsForeignKey = False
				colvarIndice.IsReadOnly = False
				schema.Columns.Add(colvarIndice)

				' Position 44, Sexo, a nullable string.
				Dim colvarSexo As New TableSchema.TableColumn(schema)
				colvarSexo.ColumnName = "Sexo"
				colvarSexo.DataType = DbType.String
				colvarSexo.MaxLength = 0
				colvarSexo.AutoIncrement = False
				colvarSexo.IsNullable = True
				colvarSexo.IsPrimaryKey = False
				colvarSexo.IsForeignKey = False
				colvarSexo.IsReadOnly = False
				schema.Columns.Add(colvarSexo)

				' Position 45, ExportarParaIGEFE, a nullable Boolean.
				Dim colvarExportarParaIGEFE As New TableSchema.TableColumn(schema)
				colvarExportarParaIGEFE.ColumnName = "ExportarParaIGEFE"
				colvarExportarParaIGEFE.DataType = DbType.Boolean
				colvarExportarParaIGEFE.MaxLength = 0
				colvarExportarParaIGEFE.AutoIncrement = False
				colvarExportarParaIGEFE.IsNullable = True
				colvarExportarParaIGEFE.IsPrimaryKey = False
				colvarExportarParaIGEFE.IsForeignKey = False
				colvarExportarParaIGEFE.IsReadOnly = False
				schema.Columns.Add(colvarExportarParaIGEFE)

				' Position 46, ExportarParaMunicipio, a nullable Boolean.
				Dim colvarExportarParaMunicipio As New TableSchema.TableColumn(schema)
				colvarExportarParaMunicipio.ColumnName = "ExportarParaMunicipio"
				colvarExportarParaMunicipio.DataType = DbType.Boolean
				colvarExportarParaMunicipio.MaxLength = 0
				colvarExportarParaMunicipio.AutoIncrement = False
				colvarExportarParaMunicipio.IsNullable = True
				colvarExportarParaMunicipio.IsPrimaryKey = False
				colvarExportarParaMunicipio.IsForeignKey = False
				colvarExportarParaMunicipio.IsReadOnly = False
				schema.Columns.Add(colvarExportarParaMunicipio)

				' Position 47, CodProvimentoME, a string. Provimento at position 128 is a separate
				' Int32 column.
				Dim colvarCodProvimentoME As New TableSchema.TableColumn(schema)
				colvarCodProvimentoME.ColumnName = "CodProvimentoME"
				colvarCodProvimentoME.DataType = DbType.String
				colvarCodProvimentoME.MaxLength = 0
				colvarCodProvimentoME.AutoIncrement = False
				colvarCodProvimentoME.IsNullable = True
				colvarCodProvimentoME.IsPrimaryKey = False
				colvarCodProvimentoME.IsForeignKey = False
				colvarCodProvimentoME.IsReadOnly = False
				schema.Columns.Add(colvarCodProvimentoME)

				' Position 48, NumeroBeneficiarioSistSaude, kept as a string so its stored text is
				' not converted.
				Dim colvarNumeroBeneficiarioSistSaude As New TableSchema.TableColumn(schema)
				colvarNumeroBeneficiarioSistSaude.ColumnName = "NumeroBeneficiarioSistSaude"
				colvarNumeroBeneficiarioSistSaude.DataType = DbType.String
				colvarNumeroBeneficiarioSistSaude.MaxLength = 0
				colvarNumeroBeneficiarioSistSaude.AutoIncrement = False
				colvarNumeroBeneficiarioSistSaude.IsNullable = True
				colvarNumeroBeneficiarioSistSaude.IsPrimaryKey = False
				colvarNumeroBeneficiarioSistSaude.IsForeignKey = False
				colvarNumeroBeneficiarioSistSaude.IsReadOnly = False
				schema.Columns.Add(colvarNumeroBeneficiarioSistSaude)

				' Position 49, Telemovel, a nullable string.
				Dim colvarTelemovel As New TableSchema.TableColumn(schema)
				colvarTelemovel.ColumnName = "Telemovel"
				colvarTelemovel.DataType = DbType.String
				colvarTelemovel.MaxLength = 0
				colvarTelemovel.AutoIncrement = False
				colvarTelemovel.IsNullable = True
				colvarTelemovel.IsPrimaryKey = False
				colvarTelemovel.IsForeignKey = False
				colvarTelemovel.IsReadOnly = False
				schema.Columns.Add(colvarTelemovel)

				' Position 50, Ts_NumDias1P, a nullable Double. Because the type is Double, stored
				' values can carry fractions.
				Dim colvarTs_NumDias1P As New TableSchema.TableColumn(schema)
				colvarTs_NumDias1P.ColumnName = "Ts_NumDias1P"
				colvarTs_NumDias1P.DataType = DbType.Double
				colvarTs_NumDias1P.MaxLength = 0
				colvarTs_NumDias1P.AutoIncrement = False
				colvarTs_NumDias1P.IsNullable = True
				colvarTs_NumDias1P.IsPrimaryKey = False
				colvarTs_NumDias1P.IsForeignKey = False
				colvarTs_NumDias1P.IsReadOnly = False
				schema.Columns.Add(colvarTs_NumDias1P)

				' Position 51, Ts_NumDias2P, with the same Double handling and 0 for null.
				Dim colvarTs_NumDias2P As New TableSchema.TableColumn(schema)
				colvarTs_NumDias2P.ColumnName = "Ts_NumDias2P"
				colvarTs_NumDias2P.DataType = DbType.Double
				colvarTs_NumDias2P.MaxLength = 0
				colvarTs_NumDias2P.AutoIncrement = False
				colvarTs_NumDias2P.IsNullable = True
				colvarTs_NumDias2P.IsPrimaryKey = False
				colvarTs_NumDias2P.IsForeignKey = False
				colvarTs_NumDias2P.IsReadOnly = False
				schema.Columns.Add(colvarTs_NumDias2P)

				' Position 52, Ts_NumDiasTrans, a nullable Double.
				Dim colvarTs_NumDiasTrans As New TableSchema.TableColumn(schema)
				colvarTs_NumDiasTrans.ColumnName = "Ts_NumDiasTrans"
				colvarTs_NumDiasTrans.DataType = DbType.Double
				colvarTs_NumDiasTrans.MaxLength = 0
				colvarTs_NumDiasTrans.AutoIncrement = False
				colvarTs_NumDiasTrans.IsNullable = True
				colvarTs_NumDiasTrans.IsPrimaryKey = False
				colvarTs_NumDiasTrans.IsForeignKey = False
				colvarTs_NumDiasTrans.IsReadOnly = False
				schema.Columns.Add(colvarTs_NumDiasTrans)

				' Position 53, NumeroSSDescontaCGA, a nullable string.
				Dim colvarNumeroSSDescontaCGA As New TableSchema.TableColumn(schema)
				colvarNumeroSSDescontaCGA.ColumnName = "NumeroSSDescontaCGA"
				colvarNumeroSSDescontaCGA.DataType = DbType.String
				colvarNumeroSSDescontaCGA.MaxLength = 0
				colvarNumeroSSDescontaCGA.AutoIncrement = False
				colvarNumeroSSDescontaCGA.IsNullable = True
				colvarNumeroSSDescontaCGA.IsPrimaryKey = False
				colvarNumeroSSDescontaCGA.IsForeignKey = False
				colvarNumeroSSDescontaCGA.IsReadOnly = False
				schema.Columns.Add(colvarNumeroSSDescontaCGA)

				' Position 54, MyBrivozaID, a nullable string.
				Dim colvarMyBrivozaID As New TableSchema.TableColumn(schema)
				colvarMyBrivozaID.ColumnName = "MyBrivozaID"
				colvarMyBrivozaID.DataType = DbType.String
				colvarMyBrivozaID.MaxLength = 0
				colvarMyBrivozaID.AutoIncrement = False
				colvarMyBrivozaID.IsNullable = True
				colvarMyBrivozaID.IsPrimaryKey = False
				colvarMyBrivozaID.IsForeignKey = False
				colvarMyBrivozaID.IsReadOnly = False
				schema.Columns.Add(colvarMyBrivozaID)

				' Position 55, ModifiedOn, a nullable DateTime. Nothing in this file writes it, so
				' it changes only when something outside this file sets it.
				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				' Position 56, "DATA_EMI", a nullable DateTime behind Data_Emi.
				Dim colvarData_Emi As New TableSchema.TableColumn(schema)
				colvarData_Emi.ColumnName = "DATA_EMI"
				colvarData_Emi.DataType = DbType.DateTime
				colvarData_Emi.MaxLength = 0
				colvarData_Emi.AutoIncrement = False
				colvarData_Emi.IsNullable = True
				colvarData_Emi.IsPrimaryKey = False
				colvarData_Emi.IsForeignKey = False
				colvarData_Emi.IsReadOnly = False
				schema.Columns.Add(colvarData_Emi)

				' Position 57, CreatedOn, a nullable DateTime. CreatedBy at position 68 is the
				' string column stored beside it.
				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				' Position 58, CodMEGrupoDocenciaMusica, a nullable string.
				Dim colvarCodMEGrupoDocenciaMusica As New TableSchema.TableColumn(schema)
				colvarCodMEGrupoDocenciaMusica.ColumnName = "CodMEGrupoDocenciaMusica"
				colvarCodMEGrupoDocenciaMusica.DataType = DbType.String
				colvarCodMEGrupoDocenciaMusica.MaxLength = 0
				colvarCodMEGrupoDocenciaMusica.AutoIncrement = False
				colvarCodMEGrupoDocenciaMusica.IsNullable = True
				colvarCodMEGrupoDocenciaMusica.IsPrimaryKey = False
				colvarCodMEGrupoDocenciaMusica.IsForeignKey = False
				colvarCodMEGrupoDocenciaMusica.IsReadOnly = False
				schema.Columns.Add(colvarCodMEGrupoDocenciaMusica)

				' Position 59, CodMEGrupoDocenciaDanca, a nullable string.
				Dim colvarCodMEGrupoDocenciaDanca As New TableSchema.TableColumn(schema)
				colvarCodMEGrupoDocenciaDanca.ColumnName = "CodMEGrupoDocenciaDanca"
				colvarCodMEGrupoDocenciaDanca.DataType = DbType.String
				colvarCodMEGrupoDocenciaDanca.MaxLength = 0
				colvarCodMEGrupoDocenciaDanca.AutoIncrement = False
				colvarCodMEGrupoDocenciaDanca.IsNullable = True
				colvarCodMEGrupoDocenciaDanca.IsPrimaryKey = False
				colvarCodMEGrupoDocenciaDanca.IsForeignKey = False
				colvarCodMEGrupoDocenciaDanca.IsReadOnly = False
				schema.Columns.Add(colvarCodMEGrupoDocenciaDanca)

				' Position 60, NumeroFuncionarioMunicipio, held as a string.
				Dim colvarNumeroFuncionarioMunicipio As New TableSchema.TableColumn(schema)
				colvarNumeroFuncionarioMunicipio.ColumnName = "NumeroFuncionarioMunicipio"
				colvarNumeroFuncionarioMunicipio.DataType = DbType.String
				colvarNumeroFuncionarioMunicipio.MaxLength = 0
				colvarNumeroFuncionarioMunicipio.AutoIncrement = False
				colvarNumeroFuncionarioMunicipio.IsNullable = True
				colvarNumeroFuncionarioMunicipio.IsPrimaryKey = False
				colvarNumeroFuncionarioMunicipio.IsForeignKey = False
				colvarNumeroFuncionarioMunicipio.IsReadOnly = False
				schema.Columns.Add(colvarNumeroFuncionarioMunicipio)

				' Position 61, Nif_MultiMoeda, a nullable string.
				Dim colvarNif_MultiMoeda As New TableSchema.TableColumn(schema)
				colvarNif_MultiMoeda.ColumnName = "Nif_MultiMoeda"
				colvarNif_MultiMoeda.DataType = DbType.String
				colvarNif_MultiMoeda.MaxLength = 0
				colvarNif_MultiMoeda.AutoIncrement = False
				colvarNif_MultiMoeda.IsNullable = True
				colvarNif_MultiMoeda.IsPrimaryKey = False
				colvarNif_MultiMoeda.IsForeignKey = False
				colvarNif_MultiMoeda.IsReadOnly = False
				schema.Columns.Add(colvarNif_MultiMoeda)

				' Position 62, EscolaExerceAgrupamento, a nullable Boolean.
				Dim colvarEscolaExerceAgrupamento As New TableSchema.TableColumn(schema)
				colvarEscolaExerceAgrupamento.ColumnName = "EscolaExerceAgrupamento"
				colvarEscolaExerceAgrupamento.DataType = DbType.Boolean
				colvarEscolaExerceAgrupamento.MaxLength = 0
				colvarEscolaExerceAgrupamento.AutoIncrement = False
				colvarEscolaExerceAgrupamento.IsNullable = True
				colvarEscolaExerceAgrupamento.IsPrimaryKey = False
				colvarEscolaExerceAgrupamento.IsForeignKey = False
				colvarEscolaExerceAgrupamento.IsReadOnly = False
				schema.Columns.Add(colvarEscolaExerceAgrupamento)

				' Position 63, Ts_DiasRemanConcReposicao, a nullable Double.
				Dim colvarTs_DiasRemanConcReposicao As New TableSchema.TableColumn(schema)
				colvarTs_DiasRemanConcReposicao.ColumnName = "Ts_DiasRemanConcReposicao"
				colvarTs_DiasRemanConcReposicao.DataType = DbType.Double
				colvarTs_DiasRemanConcReposicao.MaxLength = 0
				colvarTs_DiasRemanConcReposicao.AutoIncrement = False
				colvarTs_DiasRemanConcReposicao.IsNullable = True
				colvarTs_DiasRemanConcReposicao.IsPrimaryKey = False
				colvarTs_DiasRemanConcReposicao.IsForeignKey = False
				colvarTs_DiasRemanConcReposicao.IsReadOnly = False
				schema.Columns.Add(colvarTs_DiasRemanConcReposicao)

				' Position 64, Ts_DiasNaoUtilDescong, a nullable Double.
				Dim colvarTs_DiasNaoUtilDescong As New TableSchema.TableColumn(schema)
				colvarTs_DiasNaoUtilDescong.ColumnName = "Ts_DiasNaoUtilDescong"
				colvarTs_DiasNaoUtilDescong.DataType = DbType.Double
				colvarTs_DiasNaoUtilDescong.MaxLength = 0
				colvarTs_DiasNaoUtilDescong.AutoIncrement = False
				colvarTs_DiasNaoUtilDescong.IsNullable = True
				colvarTs_DiasNaoUtilDescong.IsPrimaryKey = False
				colvarTs_DiasNaoUtilDescong.IsForeignKey = False
				colvarTs_DiasNaoUtilDescong.IsReadOnly = False
				schema.Columns.Add(colvarTs_DiasNaoUtilDescong)

				' Position 65, Ts_DiasEmListaProg57Esc, a nullable Double. The digits are part of
				' the stored name and must be kept exactly.
				Dim colvarTs_DiasEmListaProg57Esc As New TableSchema.TableColumn(schema)
				colvarTs_DiasEmListaProg57Esc.ColumnName = "Ts_DiasEmListaProg57Esc"
				colvarTs_DiasEmListaProg57Esc.DataType = DbType.Double
				colvarTs_DiasEmListaProg57Esc.MaxLength = 0
				colvarTs_DiasEmListaProg57Esc.AutoIncrement = False
				colvarTs_DiasEmListaProg57Esc.IsNullable = True
				colvarTs_DiasEmListaProg57Esc.IsPrimaryKey = False
				colvarTs_DiasEmListaProg57Esc.IsForeignKey = False
				colvarTs_DiasEmListaProg57Esc.IsReadOnly = False
				schema.Columns.Add(colvarTs_DiasEmListaProg57Esc)

				' Position 66, DataIngressoCarreira, a nullable DateTime.
				Dim colvarDataIngressoCarreira As New TableSchema.TableColumn(schema)
				colvarDataIngressoCarreira.ColumnName = "DataIngressoCarreira"
				colvarDataIngressoCarreira.DataType = DbType.DateTime
				colvarDataIngressoCarreira.MaxLength = 0
				colvarDataIngressoCarreira.AutoIncrement = False
				colvarDataIngressoCarreira.IsNullable = True
				colvarDataIngressoCarreira.IsPrimaryKey = False
				colvarDataIngressoCarreira.IsForeignKey = False
				colvarDataIngressoCarreira.IsReadOnly = False
				schema.Columns.Add(colvarDataIngressoCarreira)

				' Position 67, DescontaSS, a nullable Boolean.
				Dim colvarDescontaSS As New TableSchema.TableColumn(schema)
				colvarDescontaSS.ColumnName = "DescontaSS"
				colvarDescontaSS.DataType = DbType.Boolean
				colvarDescontaSS.MaxLength = 0
				colvarDescontaSS.AutoIncrement = False
				colvarDescontaSS.IsNullable = True
				colvarDescontaSS.IsPrimaryKey = False
				colvarDescontaSS.IsForeignKey = False
				colvarDescontaSS.IsReadOnly = False
				schema.Columns.Add(colvarDescontaSS)

				' Position 68, CreatedBy, a nullable string.
				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 0
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

				' Position 69, ModifiedBy, a nullable string.
				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

				' Position 70, "FK_MotivoCessacaoFuncao", a nullable Int32.
				' DescricaoCessacaoFuncoes at position 104 holds text separately.
				Dim colvarFk_MotivoCessacaoFuncao As New TableSchema.TableColumn(schema)
				colvarFk_MotivoCessacaoFuncao.ColumnName = "FK_MotivoCessacaoFuncao"
				colvarFk_MotivoCessacaoFuncao.DataType = DbType.Int32
				colvarFk_MotivoCessacaoFuncao.MaxLength = 0
				colvarFk_MotivoCessacaoFuncao.AutoIncrement = False
				colvarFk_MotivoCessacaoFuncao.IsNullable = True
				colvarFk_MotivoCessacaoFuncao.IsPrimaryKey = False
				colvarFk_MotivoCessacaoFuncao.IsForeignKey = False
				colvarFk_MotivoCessacaoFuncao.IsReadOnly = False
				schema.Columns.Add(colvarFk_MotivoCessacaoFuncao)

				' Position 71, InicioContrato, a nullable DateTime.
				Dim colvarInicioContrato As New TableSchema.TableColumn(schema)
				colvarInicioContrato.ColumnName = "InicioContrato"
				colvarInicioContrato.DataType = DbType.DateTime
				colvarInicioContrato.MaxLength = 0
				colvarInicioContrato.AutoIncrement = False
				colvarInicioContrato.IsNullable = True
				colvarInicioContrato.IsPrimaryKey = False
				colvarInicioContrato.IsForeignKey = False
				colvarInicioContrato.IsReadOnly = False
				schema.Columns.Add(colvarInicioContrato)

				' Position 72, TermoContrato, a nullable DateTime.
				Dim colvarTermoContrato As New TableSchema.TableColumn(schema)
				colvarTermoContrato.ColumnName = "TermoContrato"
				colvarTermoContrato.DataType = DbType.DateTime
				colvarTermoContrato.MaxLength = 0
				colvarTermoContrato.AutoIncrement = False
				colvarTermoContrato.IsNullable = True
				colvarTermoContrato.IsPrimaryKey = False
				colvarTermoContrato.IsForeignKey = False
				colvarTermoContrato.IsReadOnly = False
				schema.Columns.Add(colvarTermoContrato)

				' Position 73, SubstituicaoTemporaria, a nullable Boolean.
				Dim colvarSubstituicaoTemporaria As New TableSchema.TableColumn(schema)
				colvarSubstituicaoTemporaria.ColumnName = "SubstituicaoTemporaria"
				colvarSubstituicaoTemporaria.DataType = DbType.Boolean
				colvarSubstituicaoTemporaria.MaxLength = 0
				colvarSubstituicaoTemporaria.AutoIncrement = False
				colvarSubstituicaoTemporaria.IsNullable = True
				colvarSubstituicaoTemporaria.IsPrimaryKey = False
				colvarSubstituicaoTemporaria.IsForeignKey = False
				colvarSubstituicaoTemporaria.IsReadOnly = False
				schema.Columns.Add(colvarSubstituicaoTemporaria)

				' Position 74, Acumulacao, stored as a string, not a Boolean.
				Dim colvarAcumulacao As New TableSchema.TableColumn(schema)
				colvarAcumulacao.ColumnName = "Acumulacao"
				colvarAcumulacao.DataType = DbType.String
				colvarAcumulacao.MaxLength = 0
				colvarAcumulacao.AutoIncrement = False
				colvarAcumulacao.IsNullable = True
				colvarAcumulacao.IsPrimaryKey = False
				colvarAcumulacao.IsForeignKey = False
				colvarAcumulacao.IsReadOnly = False
				schema.Columns.Add(colvarAcumulacao)

				' Position 75, ApoioPre, a nullable Int32. It opens a run of twenty consecutive
				' Int32 columns, positions 75 through 94.
				Dim colvarApoioPre As New TableSchema.TableColumn(schema)
				colvarApoioPre.ColumnName = "ApoioPre"
				colvarApoioPre.DataType = DbType.Int32
				colvarApoioPre.MaxLength = 0
				colvarApoioPre.AutoIncrement = False
				colvarApoioPre.IsNullable = True
				colvarApoioPre.IsPrimaryKey = False
				colvarApoioPre.IsForeignKey = False
				colvarApoioPre.IsReadOnly = False
				schema.Columns.Add(colvarApoioPre)

				' Position 76, Apoio1Ciclo, a nullable Int32.
				Dim colvarApoio1Ciclo As New TableSchema.TableColumn(schema)
				colvarApoio1Ciclo.ColumnName = "Apoio1Ciclo"
				colvarApoio1Ciclo.DataType = DbType.Int32
				colvarApoio1Ciclo.MaxLength = 0
				colvarApoio1Ciclo.AutoIncrement = False
				colvarApoio1Ciclo.IsNullable = True
				colvarApoio1Ciclo.IsPrimaryKey = False
				colvarApoio1Ciclo.IsForeignKey = False
				colvarApoio1Ciclo.IsReadOnly = False
				schema.Columns.Add(colvarApoio1Ciclo)

				' Position 77, Apoio2Ciclo, a nullable Int32.
				Dim colvarApoio2Ciclo As New TableSchema.TableColumn(schema)
				colvarApoio2Ciclo.ColumnName = "Apoio2Ciclo"
				colvarApoio2Ciclo.DataType = DbType.Int32
				colvarApoio2Ciclo.MaxLength = 0
				colvarApoio2Ciclo.AutoIncrement = False
				colvarApoio2Ciclo.IsNullable = True
				colvarApoio2Ciclo.IsPrimaryKey = False
				colvarApoio2Ciclo.IsForeignKey = False
				colvarApoio2Ciclo.IsReadOnly = False
				schema.Columns.Add(colvarApoio2Ciclo)

				' Position 78, Apoio3Ciclo, a nullable Int32.
				Dim colvarApoio3Ciclo As New TableSchema.TableColumn(schema)
				colvarApoio3Ciclo.ColumnName = "Apoio3Ciclo"
				colvarApoio3Ciclo.DataType = DbType.Int32
				colvarApoio3Ciclo.MaxLength = 0
				colvarApoio3Ciclo.AutoIncrement = False
				colvarApoio3Ciclo.IsNullable = True
				colvarApoio3Ciclo.IsPrimaryKey = False
				colvarApoio3Ciclo.IsForeignKey = False
				colvarApoio3Ciclo.IsReadOnly = False
				schema.Columns.Add(colvarApoio3Ciclo)

				' Position 79, ApoioSec, a nullable Int32.
				Dim colvarApoioSec As New TableSchema.TableColumn(schema)
				colvarApoioSec.ColumnName = "ApoioSec"
				colvarApoioSec.DataType = DbType.Int32
				colvarApoioSec.MaxLength = 0
				colvarApoioSec.AutoIncrement = False
				colvarApoioSec.IsNullable = True
				colvarApoioSec.IsPrimaryKey = False
				colvarApoioSec.IsForeignKey = False
				colvarApoioSec.IsReadOnly = False
				schema.Columns.Add(colvarApoioSec)

				' Position 80, CLPre, a nullable Int32.
				Dim colvarCLPre As New TableSchema.TableColumn(schema)
				colvarCLPre.ColumnName = "CLPre"
				colvarCLPre.DataType = DbType.Int32
				colvarCLPre.MaxLength = 0
				colvarCLPre.AutoIncrement = False
				colvarCLPre.IsNullable = True
				colvarCLPre.IsPrimaryKey = False
				colvarCLPre.IsForeignKey = False
				colvarCLPre.IsReadOnly = False
				schema.Columns.Add(colvarCLPre)

				' Position 81, CL1Ciclo, a nullable Int32.
				Dim colvarCL1Ciclo As New TableSchema.TableColumn(schema)
				colvarCL1Ciclo.ColumnName = "CL1Ciclo"
				colvarCL1Ciclo.DataType = DbType.Int32
				colvarCL1Ciclo.MaxLength = 0
				colvarCL1Ciclo.AutoIncrement = False
				colvarCL1Ciclo.IsNullable = True
				colvarCL1Ciclo.IsPrimaryKey = False
				colvarCL1Ciclo.IsForeignKey = False
				colvarCL1Ciclo.IsReadOnly = False
				schema.Columns.Add(colvarCL1Ciclo)

				' Position 82, CL2Ciclo, a nullable Int32.
				Dim colvarCL2Ciclo As New TableSchema.TableColumn(schema)
				colvarCL2Ciclo.ColumnName = "CL2Ciclo"
				colvarCL2Ciclo.DataType = DbType.Int32
				colvarCL2Ciclo.MaxLength = 0
				colvarCL2Ciclo.AutoIncrement = False
				colvarCL2Ciclo.IsNullable = True
				colvarCL2Ciclo.IsPrimaryKey = False
				colvarCL2Ciclo.IsForeignKey = False
				colvarCL2Ciclo.IsReadOnly = False
				schema.Columns.Add(colvarCL2Ciclo)

				' Position 83, CL3Ciclo, a nullable Int32.
				Dim colvarCL3Ciclo As New TableSchema.TableColumn(schema)
				colvarCL3Ciclo.ColumnName = "CL3Ciclo"
				colvarCL3Ciclo.DataType = DbType.Int32
				colvarCL3Ciclo.MaxLength = 0
				colvarCL3Ciclo.AutoIncrement = False
				colvarCL3Ciclo.IsNullable = True
				colvarCL3Ciclo.IsPrimaryKey = False
				colvarCL3Ciclo.IsForeignKey = False
				colvarCL3Ciclo.IsReadOnly = False
				schema.Columns.Add(colvarCL3Ciclo)

				' Position 84, CLSec, a nullable Int32.
				Dim colvarCLSec As New TableSchema.TableColumn(schema)
				colvarCLSec.ColumnName = "CLSec"
				colvarCLSec.DataType = DbType.Int32
				colvarCLSec.MaxLength = 0
				colvarCLSec.AutoIncrement = False
				colvarCLSec.IsNullable = True
				colvarCLSec.IsPrimaryKey = False
				colvarCLSec.IsForeignKey = False
				colvarCLSec.IsReadOnly = False
				schema.Columns.Add(colvarCLSec)

				' Position 85, HorasNLectivas, a nullable Int32. Whole numbers only; any fraction
				' is lost before it reaches this column.
				Dim colvarHorasNLectivas As New TableSchema.TableColumn(schema)
				colvarHorasNLectivas.ColumnName = "HorasNLectivas"
				colvarHorasNLectivas.DataType = DbType.Int32
				colvarHorasNLectivas.MaxLength = 0
				colvarHorasNLectivas.AutoIncrement = False
				colvarHorasNLectivas.IsNullable = True
				colvarHorasNLectivas.IsPrimaryKey = False
				colvarHorasNLectivas.IsForeignKey = False
				colvarHorasNLectivas.IsReadOnly = False
				schema.Columns.Add(colvarHorasNLectivas)

				' Position 86, HorarioDoCiclo, a nullable Int32.
				Dim colvarHorarioDoCiclo As New TableSchema.TableColumn(schema)
				colvarHorarioDoCiclo.ColumnName = "HorarioDoCiclo"
				colvarHorarioDoCiclo.DataType = DbType.Int32
				colvarHorarioDoCiclo.MaxLength = 0
				colvarHorarioDoCiclo.AutoIncrement = False
				colvarHorarioDoCiclo.IsNullable = True
				colvarHorarioDoCiclo.IsPrimaryKey = False
				colvarHorarioDoCiclo.IsForeignKey = False
				colvarHorarioDoCiclo.IsReadOnly = False
				schema.Columns.Add(colvarHorarioDoCiclo)

				' Position 87, HorasAEC, a nullable Int32.
				Dim colvarHorasAEC As New TableSchema.TableColumn(schema)
				colvarHorasAEC.ColumnName = "HorasAEC"
				colvarHorasAEC.DataType = DbType.Int32
				colvarHorasAEC.MaxLength = 0
				colvarHorasAEC.AutoIncrement = False
				colvarHorasAEC.IsNullable = True
				colvarHorasAEC.IsPrimaryKey = False
				colvarHorasAEC.IsForeignKey = False
				colvarHorasAEC.IsReadOnly = False
				schema.Columns.Add(colvarHorasAEC)

				' Position 88, HorasCoadjuvacao, a nullable Int32.
				Dim colvarHorasCoadjuvacao As New TableSchema.TableColumn(schema)
				colvarHorasCoadjuvacao.ColumnName = "HorasCoadjuvacao"
				colvarHorasCoadjuvacao.DataType = DbType.Int32
				colvarHorasCoadjuvacao.MaxLength = 0
				colvarHorasCoadjuvacao.AutoIncrement = False
				colvarHorasCoadjuvacao.IsNullable = True
				colvarHorasCoadjuvacao.IsPrimaryKey = False
				colvarHorasCoadjuvacao.IsForeignKey = False
				colvarHorasCoadjuvacao.IsReadOnly = False
				schema.Columns.Add(colvarHorasCoadjuvacao)

				' Position 89, HorasCEF, a nullable Int32.
				Dim colvarHorasCEF As New TableSchema.TableColumn(schema)
				colvarHorasCEF.ColumnName = "HorasCEF"
				colvarHorasCEF.DataType = DbType.Int32
				colvarHorasCEF.MaxLength = 0
				colvarHorasCEF.AutoIncrement = False
				colvarHorasCEF.IsNullable = True
				colvarHorasCEF.IsPrimaryKey = False
				colvarHorasCEF.IsForeignKey = False
				colvarHorasCEF.IsReadOnly = False
				schema.Columns.Add(colvarHorasCEF)

				' Position 90, HorasEFA, a nullable Int32.
				Dim colvarHorasEFA As New TableSchema.TableColumn(schema)
				colvarHorasEFA.ColumnName = "HorasEFA"
				colvarHorasEFA.DataType = DbType.Int32
				colvarHorasEFA.MaxLength = 0
				colvarHorasEFA.AutoIncrement = False
				colvarHorasEFA.IsNullable = True
				colvarHorasEFA.IsPrimaryKey = False
				colvarHorasEFA.IsForeignKey = False
				colvarHorasEFA.IsReadOnly = False
				schema.Columns.Add(colvarHorasEFA)

				' Position 91, HorasProfissional, a nullable Int32.
				Dim colvarHorasProfissional As New TableSchema.TableColumn(schema)
				colvarHorasProfissional.ColumnName = "HorasProfissional"
				colvarHorasProfissional.DataType = DbType.Int32
				colvarHorasProfissional.MaxLength = 0
				colvarHorasProfissional.AutoIncrement = False
				colvarHorasProfissional.IsNullable = True
				colvarHorasProfissional.IsPrimaryKey = False
				colvarHorasProfissional.IsForeignKey = False
				colvarHorasProfissional.IsReadOnly = False
				schema.Columns.Add(colvarHorasProfissional)

				' Position 92, HorasVocacional, a nullable Int32.
				Dim colvarHorasVocacional As New TableSchema.TableColumn(schema)
				colvarHorasVocacional.ColumnName = "HorasVocacional"
				colvarHorasVocacional.DataType = DbType.Int32
				colvarHorasVocacional.MaxLength = 0
				colvarHorasVocacional.AutoIncrement = False
				colvarHorasVocacional.IsNullable = True
				colvarHorasVocacional.IsPrimaryKey = False
				colvarHorasVocacional.IsForeignKey = False
				colvarHorasVocacional.IsReadOnly = False
				schema.Columns.Add(colvarHorasVocacional)

				' Position 93, HorasCQEP, a nullable Int32.
				Dim colvarHorasCQEP As New TableSchema.TableColumn(schema)
				colvarHorasCQEP.ColumnName = "HorasCQEP"
				colvarHorasCQEP.DataType = DbType.Int32
				colvarHorasCQEP.MaxLength = 0
				colvarHorasCQEP.AutoIncrement = False
				colvarHorasCQEP.IsNullable = True
				colvarHorasCQEP.IsPrimaryKey = False
				colvarHorasCQEP.IsForeignKey = False
				colvarHorasCQEP.IsReadOnly = False
				schema.Columns.Add(colvarHorasCQEP)

				' Position 94, HorasPIEF, the last of the Int32 run that began at ApoioPre.
				Dim colvarHorasPIEF As New TableSchema.TableColumn(schema)
				colvarHorasPIEF.ColumnName = "HorasPIEF"
				colvarHorasPIEF.DataType = DbType.Int32
				colvarHorasPIEF.MaxLength = 0
				colvarHorasPIEF.AutoIncrement = False
				colvarHorasPIEF.IsNullable = True
				colvarHorasPIEF.IsPrimaryKey = False
				colvarHorasPIEF.IsForeignKey = False
				colvarHorasPIEF.IsReadOnly = False
				schema.Columns.Add(colvarHorasPIEF)

				' Position 95, "FK_QZPNovo", a nullable Int32 behind Fk_QZPNovo.
				Dim colvarFk_QZPNovo As New TableSchema.TableColumn(schema)
				colvarFk_QZPNovo.ColumnName = "FK_QZPNovo"
				colvarFk_QZPNovo.DataType = DbType.Int32
				colvarFk_QZPNovo.MaxLength = 0
				colvarFk_QZPNovo.AutoIncrement = False
				colvarFk_QZPNovo.IsNullable = True
				colvarFk_QZPNovo.IsPrimaryKey = False
				colvarFk_QZPNovo.IsForeignKey = False
				colvarFk_QZPNovo.IsReadOnly = False
				schema.Columns.Add(colvarFk_QZPNovo)

				' Position 96, Distrito, a nullable Int32.
				Dim colvarDistrito As New TableSchema.TableColumn(schema)
				colvarDistrito.ColumnName = "Distrito"
				colvarDistrito.DataType = DbType.Int32
				colvarDistrito.MaxLength = 0
				colvarDistrito.AutoIncrement = False
				colvarDistrito.IsNullable = True
				colvarDistrito.IsPrimaryKey = False
				colvarDistrito.IsForeignKey = False
				colvarDistrito.IsReadOnly = False
				schema.Columns.Add(colvarDistrito)

				' Position 97, Concelho, a nullable Int32.
				Dim colvarConcelho As New TableSchema.TableColumn(schema)
				colvarConcelho.ColumnName = "Concelho"
				colvarConcelho.DataType = DbType.Int32
				colvarConcelho.MaxLength = 0
				colvarConcelho.AutoIncrement = False
				colvarConcelho.IsNullable = True
				colvarConcelho.IsPrimaryKey = False
				colvarConcelho.IsForeignKey = False
				colvarConcelho.IsReadOnly = False
				schema.Columns.Add(colvarConcelho)

				' Position 98, Freguesia, a nullable Int32.
				Dim colvarFreguesia As New TableSchema.TableColumn(schema)
				colvarFreguesia.ColumnName = "Freguesia"
				colvarFreguesia.DataType = DbType.Int32
				colvarFreguesia.MaxLength = 0
				colvarFreguesia.AutoIncrement = False
				colvarFreguesia.IsNullable = True
				colvarFreguesia.IsPrimaryKey = False
				colvarFreguesia.IsForeignKey = False
				colvarFreguesia.IsReadOnly = False
				schema.Columns.Add(colvarFreguesia)

				' Position 99, DescricaoSituacao, a nullable string.
				Dim colvarDescricaoSituacao As New TableSchema.TableColumn(schema)
				colvarDescricaoSituacao.ColumnName = "DescricaoSituacao"
				colvarDescricaoSituacao.DataType = DbType.String
				colvarDescricaoSituacao.MaxLength = 0
				colvarDescricaoSituacao.AutoIncrement = False
				colvarDescricaoSituacao.IsNullable = True
				colvarDescricaoSituacao.IsPrimaryKey = False
				colvarDescricaoSituacao.IsForeignKey = False
				colvarDescricaoSituacao.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoSituacao)

				' Position 100, EscalaoReposicDefinitiva, a string. DataReposicDefinitiva at
				' position 133 is its DateTime neighbour by name.
				Dim colvarEscalaoReposicDefinitiva As New TableSchema.TableColumn(schema)
				colvarEscalaoReposicDefinitiva.ColumnName = "EscalaoReposicDefinitiva"
				colvarEscalaoReposicDefinitiva.DataType = DbType.String
				colvarEscalaoReposicDefinitiva.MaxLength = 0
				colvarEscalaoReposicDefinitiva.AutoIncrement = False
				colvarEscalaoReposicDefinitiva.IsNullable = True
				colvarEscalaoReposicDefinitiva.IsPrimaryKey = False
				colvarEscalaoReposicDefinitiva.IsForeignKey = False
				colvarEscalaoReposicDefinitiva.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoReposicDefinitiva)

				' Position 101, "DECDEF", a nullable string behind Decdef.
				Dim colvarDecdef As New TableSchema.TableColumn(schema)
				colvarDecdef.ColumnName = "DECDEF"
				colvarDecdef.DataType = DbType.String
				colvarDecdef.MaxLength = 0
				colvarDecdef.AutoIncrement = False
				colvarDecdef.IsNullable = True
				colvarDecdef.IsPrimaryKey = False
				colvarDecdef.IsForeignKey = False
				colvarDecdef.IsReadOnly = False
				schema.Columns.Add(colvarDecdef)

				' Position 102, Filiacao1, a nullable string.
				Dim colvarFiliacao1 As New TableSchema.TableColumn(schema)
				colvarFiliacao1.ColumnName = "Filiacao1"
				colvarFiliacao1.DataType = DbType.String
				colvarFiliacao1.MaxLength = 0
				colvarFiliacao1.AutoIncrement = False
				colvarFiliacao1.IsNullable = True
				colvarFiliacao1.IsPrimaryKey = False
				colvarFiliacao1.IsForeignKey = False
				colvarFiliacao1.IsReadOnly = False
				schema.Columns.Add(colvarFiliacao1)

				' Position 103, Filiacao2, a nullable string.
				Dim colvarFiliacao2 As New TableSchema.TableColumn(schema)
				colvarFiliacao2.ColumnName = "Filiacao2"
				colvarFiliacao2.DataType = DbType.String
				colvarFiliacao2.MaxLength = 0
				colvarFiliacao2.AutoIncrement = False
				colvarFiliacao2.IsNullable = True
				colvarFiliacao2.IsPrimaryKey = False
				colvarFiliacao2.IsForeignKey = False
				colvarFiliacao2.IsReadOnly = False
				schema.Columns.Add(colvarFiliacao2)

				' Position 104, DescricaoCessacaoFuncoes, a nullable string.
				Dim colvarDescricaoCessacaoFuncoes As New TableSchema.TableColumn(schema)
				colvarDescricaoCessacaoFuncoes.ColumnName = "DescricaoCessacaoFuncoes"
				colvarDescricaoCessacaoFuncoes.DataType = DbType.String
				colvarDescricaoCessacaoFuncoes.MaxLength = 0
				colvarDescricaoCessacaoFuncoes.AutoIncrement = False
				colvarDescricaoCessacaoFuncoes.IsNullable = True
				colvarDescricaoCessacaoFuncoes.IsPrimaryKey = False
				colvarDescricaoCessacaoFuncoes.IsForeignKey = False
				colvarDescricaoCessacaoFuncoes.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoCessacaoFuncoes)

				' Position 105, TipoRendimentoIRS, a nullable string.
				Dim colvarTipoRendimentoIRS As New TableSchema.TableColumn(schema)
				colvarTipoRendimentoIRS.ColumnName = "TipoRendimentoIRS"
				colvarTipoRendimentoIRS.DataType = DbType.String
				colvarTipoRendimentoIRS.MaxLength = 0
				colvarTipoRendimentoIRS.AutoIncrement = False
				colvarTipoRendimentoIRS.IsNullable = True
				colvarTipoRendimentoIRS.IsPrimaryKey = False
				colvarTipoRendimentoIRS.IsForeignKey = False
				colvarTipoRendimentoIRS.IsReadOnly = False
				schema.Columns.Add(colvarTipoRendimentoIRS)

				' Position 106, ConjugueDeficiente, stored as a string rather than a Boolean.
				Dim colvarConjugueDeficiente As New TableSchema.TableColumn(schema)
				colvarConjugueDeficiente.ColumnName = "ConjugueDeficiente"
				colvarConjugueDeficiente.DataType = DbType.String
				colvarConjugueDeficiente.MaxLength = 0
				colvarConjugueDeficiente.AutoIncrement = False
				colvarConjugueDeficiente.IsNullable = True
				colvarConjugueDeficiente.IsPrimaryKey = False
				colvarConjugueDeficiente.IsForeignKey = False
				colvarConjugueDeficiente.IsReadOnly = False
				schema.Columns.Add(colvarConjugueDeficiente)

				' Position 107, RegCrim_Descricao, a string. RegCrim_Emissao and RegCrim_Validade
				' at positions 147 and 148 are DateTime columns.
				Dim colvarRegCrim_Descricao As New TableSchema.TableColumn(schema)
				colvarRegCrim_Descricao.ColumnName = "RegCrim_Descricao"
				colvarRegCrim_Descricao.DataType = DbType.String
				colvarRegCrim_Descricao.MaxLength = 0
				colvarRegCrim_Descricao.AutoIncrement = False
				colvarRegCrim_Descricao.IsNullable = True
				colvarRegCrim_Descricao.IsPrimaryKey = False
				colvarRegCrim_Descricao.IsForeignKey = False
				colvarRegCrim_Descricao.IsReadOnly = False
				schema.Columns.Add(colvarRegCrim_Descricao)

				' Position 108, Estagio_Instituicao, a nullable string.
				Dim colvarEstagio_Instituicao As New TableSchema.TableColumn(schema)
				colvarEstagio_Instituicao.ColumnName = "Estagio_Instituicao"
				colvarEstagio_Instituicao.DataType = DbType.String
				colvarEstagio_Instituicao.MaxLength = 0
				colvarEstagio_Instituicao.AutoIncrement = False
				colvarEstagio_Instituicao.IsNullable = True
				colvarEstagio_Instituicao.IsPrimaryKey = False
				colvarEstagio_Instituicao.IsForeignKey = False
				colvarEstagio_Instituicao.IsReadOnly = False
				schema.Columns.Add(colvarEstagio_Instituicao)

				' Position 109, DataRemuneracaoTransitoria, a nullable DateTime.
				Dim colvarDataRemuneracaoTransitoria As New TableSchema.TableColumn(schema)
				colvarDataRemuneracaoTransitoria.ColumnName = "DataRemuneracaoTransitoria"
				colvarDataRemuneracaoTransitoria.DataType = DbType.DateTime
				colvarDataRemuneracaoTransitoria.MaxLength = 0
				colvarDataRemuneracaoTransitoria.AutoIncrement = False
				colvarDataRemuneracaoTransitoria.IsNullable = True
				colvarDataRemuneracaoTransitoria.IsPrimaryKey = False
				colvarDataRemuneracaoTransitoria.IsForeignKey = False
				colvarDataRemuneracaoTransitoria.IsReadOnly = False
				schema.Columns.Add(colvarDataRemuneracaoTransitoria)

				' Position 110, "DATASAI", a nullable DateTime behind Datasai.
				Dim colvarDatasai As New TableSchema.TableColumn(schema)
				colvarDatasai.ColumnName = "DATASAI"
				colvarDatasai.DataType = DbType.DateTime
				colvarDatasai.MaxLength = 0
				colvarDatasai.AutoIncrement = False
				colvarDatasai.IsNullable = True
				colvarDatasai.IsPrimaryKey = False
				colvarDatasai.IsForeignKey = False
				colvarDatasai.IsReadOnly = False
				schema.Columns.Add(colvarDatasai)

				' Position 111, Falecimento, a nullable DateTime.
				Dim colvarFalecimento As New TableSchema.TableColumn(schema)
				colvarFalecimento.ColumnName = "Falecimento"
				colvarFalecimento.DataType = DbType.DateTime
				colvarFalecimento.MaxLength = 0
				colvarFalecimento.AutoIncrement = False
				colvarFalecimento.IsNullable = True
				colvarFalecimento.IsPrimaryKey = False
				colvarFalecimento.IsForeignKey = False
				colvarFalecimento.IsReadOnly = False
				schema.Columns.Add(colvarFalecimento)

				' Position 112, LimiteIdade, a nullable DateTime.
				Dim colvarLimiteIdade As New TableSchema.TableColumn(schema)
				colvarLimiteIdade.ColumnName = "LimiteIdade"
				colvarLimiteIdade.DataType = DbType.DateTime
				colvarLimiteIdade.MaxLength = 0
				colvarLimiteIdade.AutoIncrement = False
				colvarLimiteIdade.IsNullable = True
				colvarLimiteIdade.IsPrimaryKey = False
				colvarLimiteIdade.IsForeignKey = False
				colvarLimiteIdade.IsReadOnly = False
				schema.Columns.Add(colvarLimiteIdade)

				' Position 113, AposentacaoData, a nullable DateTime. AposentacaoDR at position
				' 121 is a string.
				Dim colvarAposentacaoData As New TableSchema.TableColumn(schema)
				colvarAposentacaoData.ColumnName = "AposentacaoData"
				colvarAposentacaoData.DataType = DbType.DateTime
				colvarAposentacaoData.MaxLength = 0
				colvarAposentacaoData.AutoIncrement = False
				colvarAposentacaoData.IsNullable = True
				colvarAposentacaoData.IsPrimaryKey = False
				colvarAposentacaoData.IsForeignKey = False
				colvarAposentacaoData.IsReadOnly = False
				schema.Columns.Add(colvarAposentacaoData)

				' Position 114, Exoneracao, a nullable DateTime. ExoneracaoDR at position 120 is a
				' string.
				Dim colvarExoneracao As New TableSchema.TableColumn(schema)
				colvarExoneracao.ColumnName = "Exoneracao"
				colvarExoneracao.DataType = DbType.DateTime
				colvarExoneracao.MaxLength = 0
				colvarExoneracao.AutoIncrement = False
				colvarExoneracao.IsNullable = True
				colvarExoneracao.IsPrimaryKey = False
				colvarExoneracao.IsForeignKey = False
				colvarExoneracao.IsReadOnly = False
				schema.Columns.Add(colvarExoneracao)

				' Position 115, RemuneracaoTransitoria, a nullable Double.
				Dim colvarRemuneracaoTransitoria As New TableSchema.TableColumn(schema)
				colvarRemuneracaoTransitoria.ColumnName = "RemuneracaoTransitoria"
				colvarRemuneracaoTransitoria.DataType = DbType.Double
				colvarRemuneracaoTransitoria.MaxLength = 0
				colvarRemuneracaoTransitoria.AutoIncrement = False
				colvarRemuneracaoTransitoria.IsNullable = True
				colvarRemuneracaoTransitoria.IsPrimaryKey = False
				colvarRemuneracaoTransitoria.IsForeignKey = False
				colvarRemuneracaoTransitoria.IsReadOnly = False
				schema.Columns.Add(colvarRemuneracaoTransitoria)

				' Position 116, NumeroMecanografico, a nullable string.
				Dim colvarNumeroMecanografico As New TableSchema.TableColumn(schema)
				colvarNumeroMecanografico.ColumnName = "NumeroMecanografico"
				colvarNumeroMecanografico.DataType = DbType.String
				colvarNumeroMecanografico.MaxLength = 0
				colvarNumeroMecanografico.AutoIncrement = False
				colvarNumeroMecanografico.IsNullable = True
				colvarNumeroMecanografico.IsPrimaryKey = False
				colvarNumeroMecanografico.IsForeignKey = False
				colvarNumeroMecanografico.IsReadOnly = False
				schema.Columns.Add(colvarNumeroMecanografico)

				' Position 117, TipoVencimentoMultimoeda, a nullable string.
				Dim colvarTipoVencimentoMultimoeda As New TableSchema.TableColumn(schema)
				colvarTipoVencimentoMultimoeda.ColumnName = "TipoVencimentoMultimoeda"
				colvarTipoVencimentoMultimoeda.DataType = DbType.String
				colvarTipoVencimentoMultimoeda.MaxLength = 0
				colvarTipoVencimentoMultimoeda.AutoIncrement = False
				colvarTipoVencimentoMultimoeda.IsNullable = True
				colvarTipoVencimentoMultimoeda.IsPrimaryKey = False
				colvarTipoVencimentoMultimoeda.IsForeignKey = False
				colvarTipoVencimentoMultimoeda.IsReadOnly = False
				schema.Columns.Add(colvarTipoVencimentoMultimoeda)

				' Position 118, IsentoIRS, a nullable Boolean.
				Dim colvarIsentoIRS As New TableSchema.TableColumn(schema)
				colvarIsentoIRS.ColumnName = "IsentoIRS"
				colvarIsentoIRS.DataType = DbType.Boolean
				colvarIsentoIRS.MaxLength = 0
				colvarIsentoIRS.AutoIncrement = False
				colvarIsentoIRS.IsNullable = True
				colvarIsentoIRS.IsPrimaryKey = False
				colvarIsentoIRS.IsForeignKey = False
				colvarIsentoIRS.IsReadOnly = False
				schema.Columns.Add(colvarIsentoIRS)

				' Position 119, ProcessoTransferido, a string.
				Dim colvarProcessoTransferido As New TableSchema.TableColumn(schema)
				colvarProcessoTransferido.ColumnName = "ProcessoTransferido"
				colvarProcessoTransferido.DataType = DbType.String
				colvarProcessoTransferido.MaxLength = 0
				colvarProcessoTransferido.AutoIncrement = False
				colvarProcessoTransferido.IsNullable = True
				colvarProcessoTransferido.IsPrimaryKey = False
				colvarProcessoTransferido.IsForeignKey = False
				colvarProcessoTransferido.IsReadOnly = False
				schema.Columns.Add(colvarProcessoTransferido)

				' Position 120, ExoneracaoDR, a nullable string.
				Dim colvarExoneracaoDR As New TableSchema.TableColumn(schema)
				colvarExoneracaoDR.ColumnName = "ExoneracaoDR"
				colvarExoneracaoDR.DataType = DbType.String
				colvarExoneracaoDR.MaxLength = 0
				colvarExoneracaoDR.AutoIncrement = False
				colvarExoneracaoDR.IsNullable = True
				colvarExoneracaoDR.IsPrimaryKey = False
				colvarExoneracaoDR.IsForeignKey = False
				colvarExoneracaoDR.IsReadOnly = False
				schema.Columns.Add(colvarExoneracaoDR)

				' Position 121, AposentacaoDR, a nullable string.
				Dim colvarAposentacaoDR As New TableSchema.TableColumn(schema)
				colvarAposentacaoDR.ColumnName = "AposentacaoDR"
				colvarAposentacaoDR.DataType = DbType.String
				colvarAposentacaoDR.MaxLength = 0
				colvarAposentacaoDR.AutoIncrement = False
				colvarAposentacaoDR.IsNullable = True
				colvarAposentacaoDR.IsPrimaryKey = False
				colvarAposentacaoDR.IsForeignKey = False
				colvarAposentacaoDR.IsReadOnly = False
				schema.Columns.Add(colvarAposentacaoDR)

				' Position 122, DataParaProximaProgressao, a nullable DateTime.
				Dim colvarDataParaProximaProgressao As New TableSchema.TableColumn(schema)
				colvarDataParaProximaProgressao.ColumnName = "DataParaProximaProgressao"
				colvarDataParaProximaProgressao.DataType = DbType.DateTime
				colvarDataParaProximaProgressao.MaxLength = 0
				colvarDataParaProximaProgressao.AutoIncrement = False
				colvarDataParaProximaProgressao.IsNullable = True
				colvarDataParaProximaProgressao.IsPrimaryKey = False
				colvarDataParaProximaProgressao.IsForeignKey = False
				colvarDataParaProximaProgressao.IsReadOnly = False
				schema.Columns.Add(colvarDataParaProximaProgressao)

				' Position 123, IdMotivoAlteracaoEntidadeOrigem, a nullable Int32.
				Dim colvarIdMotivoAlteracaoEntidadeOrigem As New TableSchema.TableColumn(schema)
				colvarIdMotivoAlteracaoEntidadeOrigem.ColumnName = "IdMotivoAlteracaoEntidadeOrigem"
				colvarIdMotivoAlteracaoEntidadeOrigem.DataType = DbType.Int32
				colvarIdMotivoAlteracaoEntidadeOrigem.MaxLength = 0
				colvarIdMotivoAlteracaoEntidadeOrigem.AutoIncrement = False
				colvarIdMotivoAlteracaoEntidadeOrigem.IsNullable = True
				colvarIdMotivoAlteracaoEntidadeOrigem.IsPrimaryKey = False
				colvarIdMotivoAlteracaoEntidadeOrigem.IsForeignKey = False
				colvarIdMotivoAlteracaoEntidadeOrigem.IsReadOnly = False
				schema.Columns.Add(colvarIdMotivoAlteracaoEntidadeOrigem)

				' Position 124, IdMotivoEntradaEntidadeExercicioFuncoes, a nullable Int32.
				Dim colvarIdMotivoEntradaEntidadeExercicioFuncoes As New TableSchema.TableColumn(schema)
				colvarIdMotivoEntradaEntidadeExercicioFuncoes.ColumnName = "IdMotivoEntradaEntidadeExercicioFuncoes"
				colvarIdMotivoEntradaEntidadeExercicioFuncoes.DataType = DbType.Int32
				colvarIdMotivoEntradaEntidadeExercicioFuncoes.MaxLength = 0
				colvarIdMotivoEntradaEntidadeExercicioFuncoes.AutoIncrement = False
				colvarIdMotivoEntradaEntidadeExercicioFuncoes.IsNullable = True
				colvarIdMotivoEntradaEntidadeExercicioFuncoes.IsPrimaryKey = False
				colvarIdMotivoEntradaEntidadeExercicioFuncoes.IsForeignKey = False
				colvarIdMotivoEntradaEntidadeExercicioFuncoes.IsReadOnly = False
				schema.Columns.Add(colvarIdMotivoEntradaEntidadeExercicioFuncoes)

				' Position 125, IdTipoMudancaSituacao, a nullable Int32.
				Dim colvarIdTipoMudancaSituacao As New TableSchema.TableColumn(schema)
				colvarIdTipoMudancaSituacao.ColumnName = "IdTipoMudancaSituacao"
				colvarIdTipoMudancaSituacao.DataType = DbType.Int32
				colvarIdTipoMudancaSituacao.MaxLength = 0
				colvarIdTipoMudancaSituacao.AutoIncrement = False
				colvarIdTipoMudancaSituacao.IsNullable = True
				colvarIdTipoMudancaSituacao.IsPrimaryKey = False
				colvarIdTipoMudancaSituacao.IsForeignKey = False
				colvarIdTipoMudancaSituacao.IsReadOnly = False
				schema.Columns.Add(colvarIdTipoMudancaSituacao)

				' Position 126, ValidadeTipoIdentNaoAplica, a nullable Boolean.
				Dim colvarValidadeTipoIdentNaoAplica As New TableSchema.TableColumn(schema)
				colvarValidadeTipoIdentNaoAplica.ColumnName = "ValidadeTipoIdentNaoAplica"
				colvarValidadeTipoIdentNaoAplica.DataType = DbType.Boolean
				colvarValidadeTipoIdentNaoAplica.MaxLength = 0
				colvarValidadeTipoIdentNaoAplica.AutoIncrement = False
				colvarValidadeTipoIdentNaoAplica.IsNullable = True
				colvarValidadeTipoIdentNaoAplica.IsPrimaryKey = False
				colvarValidadeTipoIdentNaoAplica.IsForeignKey = False
				colvarValidadeTipoIdentNaoAplica.IsReadOnly = False
				schema.Columns.Add(colvarValidadeTipoIdentNaoAplica)

				' Position 127, "ESCALAO", a nullable string behind Escalao.
				Dim colvarEscalao As New TableSchema.TableColumn(schema)
				colvarEscalao.ColumnName = "ESCALAO"
				colvarEscalao.DataType = DbType.String
				colvarEscalao.MaxLength = 0
				colvarEscalao.AutoIncrement = False
				colvarEscalao.IsNullable = True
				colvarEscalao.IsPrimaryKey = False
				colvarEscalao.IsForeignKey = False
				colvarEscalao.IsReadOnly = False
				schema.Columns.Add(colvarEscalao)

				' Position 128, Provimento, a nullable Int32.
				Dim colvarProvimento As New TableSchema.TableColumn(schema)
				colvarProvimento.ColumnName = "Provimento"
				colvarProvimento.DataType = DbType.Int32
				colvarProvimento.MaxLength = 0
				colvarProvimento.AutoIncrement = False
				colvarProvimento.IsNullable = True
				colvarProvimento.IsPrimaryKey = False
				colvarProvimento.IsForeignKey = False
				colvarProvimento.IsReadOnly = False
				schema.Columns.Add(colvarProvimento)

				' Position 129, RemunTransitoriaIndice, an Int32, unlike the Double INDICE column
				' at position 43.
				Dim colvarRemunTransitoriaIndice As New TableSchema.TableColumn(schema)
				colvarRemunTransitoriaIndice.ColumnName = "RemunTransitoriaIndice"
				colvarRemunTransitoriaIndice.DataType = DbType.Int32
				colvarRemunTransitoriaIndice.MaxLength = 0
				colvarRemunTransitoriaIndice.AutoIncrement = False
				colvarRemunTransitoriaIndice.IsNullable = True
				colvarRemunTransitoriaIndice.IsPrimaryKey = False
				colvarRemunTransitoriaIndice.IsForeignKey = False
				colvarRemunTransitoriaIndice.IsReadOnly = False
				schema.Columns.Add(colvarRemunTransitoriaIndice)

				' Position 130, RemunTransitoriaIntervalo, a nullable Int32.
				Dim colvarRemunTransitoriaIntervalo As New TableSchema.TableColumn(schema)
				colvarRemunTransitoriaIntervalo.ColumnName = "RemunTransitoriaIntervalo"
				colvarRemunTransitoriaIntervalo.DataType = DbType.Int32
				colvarRemunTransitoriaIntervalo.MaxLength = 0
				colvarRemunTransitoriaIntervalo.AutoIncrement = False
				colvarRemunTransitoriaIntervalo.IsNullable = True
				colvarRemunTransitoriaIntervalo.IsPrimaryKey = False
				colvarRemunTransitoriaIntervalo.IsForeignKey = False
				colvarRemunTransitoriaIntervalo.IsReadOnly = False
				schema.Columns.Add(colvarRemunTransitoriaIntervalo)

				' Position 131, VinculoEntidadeME, a string, while Vinculo at position 15 is an
				' Int32.
				Dim colvarVinculoEntidadeME As New TableSchema.TableColumn(schema)
				colvarVinculoEntidadeME.ColumnName = "VinculoEntidadeME"
				colvarVinculoEntidadeME.DataType = DbType.String
				colvarVinculoEntidadeME.MaxLength = 0
				colvarVinculoEntidadeME.AutoIncrement = False
				colvarVinculoEntidadeME.IsNullable = True
				colvarVinculoEntidadeME.IsPrimaryKey = False
				colvarVinculoEntidadeME.IsForeignKey = False
				colvarVinculoEntidadeME.IsReadOnly = False
				schema.Columns.Add(colvarVinculoEntidadeME)

				' Position 132, CentroCustos_Poc, a nullable string.
				Dim colvarCentroCustos_Poc As New TableSchema.TableColumn(schema)
				colvarCentroCustos_Poc.ColumnName = "CentroCustos_Poc"
				colvarCentroCustos_Poc.DataType = DbType.String
				colvarCentroCustos_Poc.MaxLength = 0
				colvarCentroCustos_Poc.AutoIncrement = False
				colvarCentroCustos_Poc.IsNullable = True
				colvarCentroCustos_Poc.IsPrimaryKey = False
				colvarCentroCustos_Poc.IsForeignKey = False
				colvarCentroCustos_Poc.IsReadOnly = False
				schema.Columns.Add(colvarCentroCustos_Poc)

				' Position 133, DataReposicDefinitiva, a nullable DateTime.
				Dim colvarDataReposicDefinitiva As New TableSchema.TableColumn(schema)
				colvarDataReposicDefinitiva.ColumnName = "DataReposicDefinitiva"
				colvarDataReposicDefinitiva.DataType = DbType.DateTime
				colvarDataReposicDefinitiva.MaxLength = 0
				colvarDataReposicDefinitiva.AutoIncrement = False
				colvarDataReposicDefinitiva.IsNullable = True
				colvarDataReposicDefinitiva.IsPrimaryKey = False
				colvarDataReposicDefinitiva.IsForeignKey = False
				colvarDataReposicDefinitiva.IsReadOnly = False
				schema.Columns.Add(colvarDataReposicDefinitiva)

				' Position 134, ObservacoesDoHorario, a nullable string.
				Dim colvarObservacoesDoHorario As New TableSchema.TableColumn(schema)
				colvarObservacoesDoHorario.ColumnName = "ObservacoesDoHorario"
				colvarObservacoesDoHorario.DataType = DbType.String
				colvarObservacoesDoHorario.MaxLength = 0
				colvarObservacoesDoHorario.AutoIncrement = False
				colvarObservacoesDoHorario.IsNullable = True
				colvarObservacoesDoHorario.IsPrimaryKey = False
				colvarObservacoesDoHorario.IsForeignKey = False
				colvarObservacoesDoHorario.IsReadOnly = False
				schema.Columns.Add(colvarObservacoesDoHorario)

				' Position 135, TabelaOrigemIRS, a nullable Int32.
				Dim colvarTabelaOrigemIRS As New TableSchema.TableColumn(schema)
				colvarTabelaOrigemIRS.ColumnName = "TabelaOrigemIRS"
				colvarTabelaOrigemIRS.DataType = DbType.Int32
				colvarTabelaOrigemIRS.MaxLength = 0
				colvarTabelaOrigemIRS.AutoIncrement = False
				colvarTabelaOrigemIRS.IsNullable = True
				colvarTabelaOrigemIRS.IsPrimaryKey = False
				colvarTabelaOrigemIRS.IsForeignKey = False
				colvarTabelaOrigemIRS.IsReadOnly = False
				schema.Columns.Add(colvarTabelaOrigemIRS)

				' Position 136, NumArquivo, a string. ID_Arquivo at position 150 is a separate
				' Int32.
				Dim colvarNumArquivo As New TableSchema.TableColumn(schema)
				colvarNumArquivo.ColumnName = "NumArquivo"
				colvarNumArquivo.DataType = DbType.String
				colvarNumArquivo.MaxLength = 0
				colvarNumArquivo.AutoIncrement = False
				colvarNumArquivo.IsNullable = True
				colvarNumArquivo.IsPrimaryKey = False
				colvarNumArquivo.IsForeignKey = False
				colvarNumArquivo.IsReadOnly = False
				schema.Columns.Add(colvarNumArquivo)

				' Position 137, DataConcProf, a nullable DateTime.
				Dim colvarDataConcProf As New TableSchema.TableColumn(schema)
				colvarDataConcProf.ColumnName = "DataConcProf"
				colvarDataConcProf.DataType = DbType.DateTime
				colvarDataConcProf.MaxLength = 0
				colvarDataConcProf.AutoIncrement = False
				colvarDataConcProf.IsNullable = True
				colvarDataConcProf.IsPrimaryKey = False
				colvarDataConcProf.IsForeignKey = False
				colvarDataConcProf.IsReadOnly = False
				schema.Columns.Add(colvarDataConcProf)

				' Position 138, GrauIncapacidade, a nullable Int32.
				Dim colvarGrauIncapacidade As New TableSchema.TableColumn(schema)
				colvarGrauIncapacidade.ColumnName = "GrauIncapacidade"
				colvarGrauIncapacidade.DataType = DbType.Int32
				colvarGrauIncapacidade.MaxLength = 0
				colvarGrauIncapacidade.AutoIncrement = False
				colvarGrauIncapacidade.IsNullable = True
				colvarGrauIncapacidade.IsPrimaryKey = False
				colvarGrauIncapacidade.IsForeignKey = False
				colvarGrauIncapacidade.IsReadOnly = False
				schema.Columns.Add(colvarGrauIncapacidade)

				' Position 139, "OBS", a nullable string behind Obs.
				Dim colvarObs As New TableSchema.TableColumn(schema)
				colvarObs.ColumnName = "OBS"
				colvarObs.DataType = DbType.String
				colvarObs.MaxLength = 0
				colvarObs.AutoIncrement = False
				colvarObs.IsNullable = True
				colvarObs.IsPrimaryKey = False
				colvarObs.IsForeignKey = False
				colvarObs.IsReadOnly = False
				schema.Columns.Add(colvarObs)

				' Position 140, IRSArt12A, a nullable Boolean.
				Dim colvarIRSArt12A As New TableSchema.TableColumn(schema)
				colvarIRSArt12A.ColumnName = "IRSArt12A"
				colvarIRSArt12A.DataType = DbType.Boolean
				colvarIRSArt12A.MaxLength = 0
				colvarIRSArt12A.AutoIncrement = False
				colvarIRSArt12A.IsNullable = True
				colvarIRSArt12A.IsPrimaryKey = False
				colvarIRSArt12A.IsForeignKey = False
				colvarIRSArt12A.IsReadOnly = False
				schema.Columns.Add(colvarIRSArt12A)

				' Position 141, ReduzTaxaCreditoHabit, a nullable Boolean.
				Dim colvarReduzTaxaCreditoHabit As New TableSchema.TableColumn(schema)
				colvarReduzTaxaCreditoHabit.ColumnName = "ReduzTaxaCreditoHabit"
				colvarReduzTaxaCreditoHabit.DataType = DbType.Boolean
				colvarReduzTaxaCreditoHabit.MaxLength = 0
				colvarReduzTaxaCreditoHabit.AutoIncrement = False
				colvarReduzTaxaCreditoHabit.IsNullable = True
				colvarReduzTaxaCreditoHabit.IsPrimaryKey = False
				colvarReduzTaxaCreditoHabit.IsForeignKey = False
				colvarReduzTaxaCreditoHabit.IsReadOnly = False
				schema.Columns.Add(colvarReduzTaxaCreditoHabit)

				' Position 142, IRSJovem, a nullable Boolean. IRSJovemReducao at the next position
				' holds a Double beside it.
				Dim colvarIRSJovem As New TableSchema.TableColumn(schema)
				colvarIRSJovem.ColumnName = "IRSJovem"
				colvarIRSJovem.DataType = DbType.Boolean
				colvarIRSJovem.MaxLength = 0
				colvarIRSJovem.AutoIncrement = False
				colvarIRSJovem.IsNullable = True
				colvarIRSJovem.IsPrimaryKey = False
				colvarIRSJovem.IsForeignKey = False
				colvarIRSJovem.IsReadOnly = False
				schema.Columns.Add(colvarIRSJovem)

				' Position 143, IRSJovemReducao, a nullable Double.
				Dim colvarIRSJovemReducao As New TableSchema.TableColumn(schema)
				colvarIRSJovemReducao.ColumnName = "IRSJovemReducao"
				colvarIRSJovemReducao.DataType = DbType.Double
				colvarIRSJovemReducao.MaxLength = 0
				colvarIRSJovemReducao.AutoIncrement = False
				colvarIRSJovemReducao.IsNullable = True
				colvarIRSJovemReducao.IsPrimaryKey = False
				colvarIRSJovemReducao.IsForeignKey = False
				colvarIRSJovemReducao.IsReadOnly = False
				schema.Columns.Add(colvarIRSJovemReducao)

				' Position 144, IRSAdicionalParcAbater, a nullable Double.
				Dim colvarIRSAdicionalParcAbater As New TableSchema.TableColumn(schema)
				colvarIRSAdicionalParcAbater.ColumnName = "IRSAdicionalParcAbater"
				colvarIRSAdicionalParcAbater.DataType = DbType.Double
				colvarIRSAdicionalParcAbater.MaxLength = 0
				colvarIRSAdicionalParcAbater.AutoIncrement = False
				colvarIRSAdicionalParcAbater.IsNullable = True
				colvarIRSAdicionalParcAbater.IsPrimaryKey = False
				colvarIRSAdicionalParcAbater.IsForeignKey = False
				colvarIRSAdicionalParcAbater.IsReadOnly = False
				schema.Columns.Add(colvarIRSAdicionalParcAbater)

				' Position 145, DocenteContrAposAposent, a nullable Boolean.
				Dim colvarDocenteContrAposAposent As New TableSchema.TableColumn(schema)
				colvarDocenteContrAposAposent.ColumnName = "DocenteContrAposAposent"
				colvarDocenteContrAposAposent.DataType = DbType.Boolean
				colvarDocenteContrAposAposent.MaxLength = 0
				colvarDocenteContrAposAposent.AutoIncrement = False
				colvarDocenteContrAposAposent.IsNullable = True
				colvarDocenteContrAposAposent.IsPrimaryKey = False
				colvarDocenteContrAposAposent.IsForeignKey = False
				colvarDocenteContrAposAposent.IsReadOnly = False
				schema.Columns.Add(colvarDocenteContrAposAposent)

				' Position 146, VencimentoBaseParaVencExtra, a nullable Double.
				Dim colvarVencimentoBaseParaVencExtra As New TableSchema.TableColumn(schema)
				colvarVencimentoBaseParaVencExtra.ColumnName = "VencimentoBaseParaVencExtra"
				colvarVencimentoBaseParaVencExtra.DataType = DbType.Double
				colvarVencimentoBaseParaVencExtra.MaxLength = 0
				colvarVencimentoBaseParaVencExtra.AutoIncrement = False
				colvarVencimentoBaseParaVencExtra.IsNullable = True
				colvarVencimentoBaseParaVencExtra.IsPrimaryKey = False
				colvarVencimentoBaseParaVencExtra.IsForeignKey = False
				colvarVencimentoBaseParaVencExtra.IsReadOnly = False
				schema.Columns.Add(colvarVencimentoBaseParaVencExtra)

				' Position 147, RegCrim_Emissao, a nullable DateTime.
				Dim colvarRegCrim_Emissao As New TableSchema.TableColumn(schema)
				colvarRegCrim_Emissao.ColumnName = "RegCrim_Emissao"
				colvarRegCrim_Emissao.DataType = DbType.DateTime
				colvarRegCrim_Emissao.MaxLength = 0
				colvarRegCrim_Emissao.AutoIncrement = False
				colvarRegCrim_Emissao.IsNullable = True
				colvarRegCrim_Emissao.IsPrimaryKey = False
				colvarRegCrim_Emissao.IsForeignKey = False
				colvarRegCrim_Emissao.IsReadOnly = False
				schema.Columns.Add(colvarRegCrim_Emissao)

				' Position 148, RegCrim_Validade, a nullable DateTime.
				Dim colvarRegCrim_Validade As New TableSchema.TableColumn(schema)
				colvarRegCrim_Validade.ColumnName = "RegCrim_Validade"
				colvarRegCrim_Validade.DataType = DbType.DateTime
				colvarRegCrim_Validade.MaxLength = 0
				colvarRegCrim_Validade.AutoIncrement = False
				colvarRegCrim_Validade.IsNullable = True
				colvarRegCrim_Validade.IsPrimaryKey = False
				colvarRegCrim_Validade.IsForeignKey = False
				colvarRegCrim_Validade.IsReadOnly = False
				schema.Columns.Add(colvarRegCrim_Validade)

				' Position 149, Ts_NumDiasArt74, a nullable Double.
				Dim colvarTs_NumDiasArt74 As New TableSchema.TableColumn(schema)
				colvarTs_NumDiasArt74.ColumnName = "Ts_NumDiasArt74"
				colvarTs_NumDiasArt74.DataType = DbType.Double
				colvarTs_NumDiasArt74.MaxLength = 0
				colvarTs_NumDiasArt74.AutoIncrement = False
				colvarTs_NumDiasArt74.IsNullable = True
				colvarTs_NumDiasArt74.IsPrimaryKey = False
				colvarTs_NumDiasArt74.IsForeignKey = False
				colvarTs_NumDiasArt74.IsReadOnly = False
				schema.Columns.Add(colvarTs_NumDiasArt74)

				' Position 150, "ID_Arquivo", a nullable Int32 behind Id_Arquivo.
				Dim colvarId_Arquivo As New TableSchema.TableColumn(schema)
				colvarId_Arquivo.ColumnName = "ID_Arquivo"
				colvarId_Arquivo.DataType = DbType.Int32
				colvarId_Arquivo.MaxLength = 0
				colvarId_Arquivo.AutoIncrement = False
				colvarId_Arquivo.IsNullable = True
				colvarId_Arquivo.IsPrimaryKey = False
				colvarId_Arquivo.IsForeignKey = False
				colvarId_Arquivo.IsReadOnly = False
				schema.Columns.Add(colvarId_Arquivo)

				' Position 151, ProfessorTitular, a nullable Boolean.
				Dim colvarProfessorTitular As New TableSchema.TableColumn(schema)
				colvarProfessorTitular.ColumnName = "ProfessorTitular"
				colvarProfessorTitular.DataType = DbType.Boolean
				colvarProfessorTitular.MaxLength = 0
				colvarProfessorTitular.AutoIncrement = False
				colvarProfessorTitular.IsNullable = True
				colvarProfessorTitular.IsPrimaryKey = False
				colvarProfessorTitular.IsForeignKey = False
				colvarProfessorTitular.IsReadOnly = False
				schema.Columns.Add(colvarProfessorTitular)

				' Position 152, NumeroAnosPermEscalao, a nullable Int32.
				Dim colvarNumeroAnosPermEscalao As New TableSchema.TableColumn(schema)
				colvarNumeroAnosPermEscalao.ColumnName = "NumeroAnosPermEscalao"
				colvarNumeroAnosPermEscalao.DataType = DbType.Int32
				colvarNumeroAnosPermEscalao.MaxLength = 0
				colvarNumeroAnosPermEscalao.AutoIncrement = False
				colvarNumeroAnosPermEscalao.IsNullable = True
				colvarNumeroAnosPermEscalao.IsPrimaryKey = False
				colvarNumeroAnosPermEscalao.IsForeignKey = False
				colvarNumeroAnosPermEscalao.IsReadOnly = False
				schema.Columns.Add(colvarNumeroAnosPermEscalao)

				' Position 153, RecebeDuodecimosSFN, a nullable Boolean.
				Dim colvarRecebeDuodecimosSFN As New TableSchema.TableColumn(schema)
				colvarRecebeDuodecimosSFN.ColumnName = "RecebeDuodecimosSFN"
				colvarRecebeDuodecimosSFN.DataType = DbType.Boolean
				colvarRecebeDuodecimosSFN.MaxLength = 0
				colvarRecebeDuodecimosSFN.AutoIncrement = False
				colvarRecebeDuodecimosSFN.IsNullable = True
				colvarRecebeDuodecimosSFN.IsPrimaryKey = False
				colvarRecebeDuodecimosSFN.IsForeignKey = False
				colvarRecebeDuodecimosSFN.IsReadOnly = False
				schema.Columns.Add(colvarRecebeDuodecimosSFN)

				' Position 154, RecebeSubFeriasMultimoeda, a nullable Boolean.
				Dim colvarRecebeSubFeriasMultimoeda As New TableSchema.TableColumn(schema)
				colvarRecebeSubFeriasMultimoeda.ColumnName = "RecebeSubFeriasMultimoeda"
				colvarRecebeSubFeriasMultimoeda.DataType = DbType.Boolean
				colvarRecebeSubFeriasMultimoeda.MaxLength = 0
				colvarRecebeSubFeriasMultimoeda.AutoIncrement = False
				colvarRecebeSubFeriasMultimoeda.IsNullable = True
				colvarRecebeSubFeriasMultimoeda.IsPrimaryKey = False
				colvarRecebeSubFeriasMultimoeda.IsForeignKey = False
				colvarRecebeSubFeriasMultimoeda.IsReadOnly = False
				schema.Columns.Add(colvarRecebeSubFeriasMultimoeda)

				' Position 155, RecebeSubNatalMultimoeda, a nullable Boolean.
				Dim colvarRecebeSubNatalMultimoeda As New TableSchema.TableColumn(schema)
				colvarRecebeSubNatalMultimoeda.ColumnName = "RecebeSubNatalMultimoeda"
				colvarRecebeSubNatalMultimoeda.DataType = DbType.Boolean
				colvarRecebeSubNatalMultimoeda.MaxLength = 0
				colvarRecebeSubNatalMultimoeda.AutoIncrement = False
				colvarRecebeSubNatalMultimoeda.IsNullable = True
				colvarRecebeSubNatalMultimoeda.IsPrimaryKey = False
				colvarRecebeSubNatalMultimoeda.IsForeignKey = False
				colvarRecebeSubNatalMultimoeda.IsReadOnly = False
				schema.Columns.Add(colvarRecebeSubNatalMultimoeda)

				' Position 156, Ts_Prog1T_Indice, stored as a string even though Ts_Prog1T_Dias is
				' an Int32. Callers parse it themselves if they need a number.
				Dim colvarTs_Prog1T_Indice As New TableSchema.TableColumn(schema)
				colvarTs_Prog1T_Indice.ColumnName = "Ts_Prog1T_Indice"
				colvarTs_Prog1T_Indice.DataType = DbType.String
				colvarTs_Prog1T_Indice.MaxLength = 0
				colvarTs_Prog1T_Indice.AutoIncrement = False
				colvarTs_Prog1T_Indice.IsNullable = True
				colvarTs_Prog1T_Indice.IsPrimaryKey = False
				colvarTs_Prog1T_Indice.IsForeignKey = False
				colvarTs_Prog1T_Indice.IsReadOnly = False
				schema.Columns.Add(colvarTs_Prog1T_Indice)

				' Position 157, Ts_Prog2T_Indice, also a string.
				Dim colvarTs_Prog2T_Indice As New TableSchema.TableColumn(schema)
				colvarTs_Prog2T_Indice.ColumnName = "Ts_Prog2T_Indice"
				colvarTs_Prog2T_Indice.DataType = DbType.String
				colvarTs_Prog2T_Indice.MaxLength = 0
				colvarTs_Prog2T_Indice.AutoIncrement = False
				colvarTs_Prog2T_Indice.IsNullable = True
				colvarTs_Prog2T_Indice.IsPrimaryKey = False
				colvarTs_Prog2T_Indice.IsForeignKey = False
				colvarTs_Prog2T_Indice.IsReadOnly = False
				schema.Columns.Add(colvarTs_Prog2T_Indice)

				' Position 158, Ts_Prog3T_Indice, a string.
				Dim colvarTs_Prog3T_Indice As New TableSchema.TableColumn(schema)
				colvarTs_Prog3T_Indice.ColumnName = "Ts_Prog3T_Indice"
				colvarTs_Prog3T_Indice.DataType = DbType.String
				colvarTs_Prog3T_Indice.MaxLength = 0
				colvarTs_Prog3T_Indice.AutoIncrement = False
				colvarTs_Prog3T_Indice.IsNullable = True
				colvarTs_Prog3T_Indice.IsPrimaryKey = False
				colvarTs_Prog3T_Indice.IsForeignKey = False
				colvarTs_Prog3T_Indice.IsReadOnly = False
				schema.Columns.Add(colvarTs_Prog3T_Indice)

				' Position 159, Ts_Prog4T_Indice, a string.
				Dim colvarTs_Prog4T_Indice As New TableSchema.TableColumn(schema)
				colvarTs_Prog4T_Indice.ColumnName = "Ts_Prog4T_Indice"
				colvarTs_Prog4T_Indice.DataType = DbType.String
				colvarTs_Prog4T_Indice.MaxLength = 0
				colvarTs_Prog4T_Indice.AutoIncrement = False
				colvarTs_Prog4T_Indice.IsNullable = True
				colvarTs_Prog4T_Indice.IsPrimaryKey = False
				colvarTs_Prog4T_Indice.IsForeignKey = False
				colvarTs_Prog4T_Indice.IsReadOnly = False
				schema.Columns.Add(colvarTs_Prog4T_Indice)

				' Position 160, HorasLectivas, a nullable Int32. It sits far from HorasNLectivas
				' at 85, so their indexes are not adjacent.
				Dim colvarHorasLectivas As New TableSchema.TableColumn(schema)
				colvarHorasLectivas.ColumnName = "HorasLectivas"
				colvarHorasLectivas.DataType = DbType.Int32
				colvarHorasLectivas.MaxLength = 0
				colvarHorasLectivas.AutoIncrement = False
				colvarHorasLectivas.IsNullable = True
				colvarHorasLectivas.IsPrimaryKey = False
				colvarHorasLectivas.IsForeignKey = False
				colvarHorasLectivas.IsReadOnly = False
				schema.Columns.Add(colvarHorasLectivas)

				' Position 161, SegundoVinculo, a nullable Int32.
				Dim colvarSegundoVinculo As New TableSchema.TableColumn(schema)
				colvarSegundoVinculo.ColumnName = "SegundoVinculo"
				colvarSegundoVinculo.DataType = DbType.Int32
				colvarSegundoVinculo.MaxLength = 0
				colvarSegundoVinculo.AutoIncrement = False
				colvarSegundoVinculo.IsNullable = True
				colvarSegundoVinculo.IsPrimaryKey = False
				colvarSegundoVinculo.IsForeignKey = False
				colvarSegundoVinculo.IsReadOnly = False
				schema.Columns.Add(colvarSegundoVinculo)

				' Position 162, Ts_CalculoCongelamento1P, a nullable Double.
				Dim colvarTs_CalculoCongelamento1P As New TableSchema.TableColumn(schema)
				colvarTs_CalculoCongelamento1P.ColumnName = "Ts_CalculoCongelamento1P"
				colvarTs_CalculoCongelamento1P.DataType = DbType.Double
				colvarTs_CalculoCongelamento1P.MaxLength = 0
				colvarTs_CalculoCongelamento1P.AutoIncrement = False
				colvarTs_CalculoCongelamento1P.IsNullable = True
				colvarTs_CalculoCongelamento1P.IsPrimaryKey = False
				colvarTs_CalculoCongelamento1P.IsForeignKey = False
				colvarTs_CalculoCongelamento1P.IsReadOnly = False
				schema.Columns.Add(colvarTs_CalculoCongelamento1P)

				' Position 163, Ts_CalculoCongelamento2P, a nullable Double.
				Dim colvarTs_CalculoCongelamento2P As New TableSchema.TableColumn(schema)
				colvarTs_CalculoCongelamento2P.ColumnName = "Ts_CalculoCongelamento2P"
				colvarTs_CalculoCongelamento2P.DataType = DbType.Double
				colvarTs_CalculoCongelamento2P.MaxLength = 0
				colvarTs_CalculoCongelamento2P.AutoIncrement = False
				colvarTs_CalculoCongelamento2P.IsNullable = True
				colvarTs_CalculoCongelamento2P.IsPrimaryKey = False
				colvarTs_CalculoCongelamento2P.IsForeignKey = False
				colvarTs_CalculoCongelamento2P.IsReadOnly = False
				schema.Columns.Add(colvarTs_CalculoCongelamento2P)

				' Position 164, Ts_BeneficiaDL74, a nullable Boolean.
				Dim colvarTs_BeneficiaDL74 As New TableSchema.TableColumn(schema)
				colvarTs_BeneficiaDL74.ColumnName = "Ts_BeneficiaDL74"
				colvarTs_BeneficiaDL74.DataType = DbType.Boolean
				colvarTs_BeneficiaDL74.MaxLength = 0
				colvarTs_BeneficiaDL74.AutoIncrement = False
				colvarTs_BeneficiaDL74.IsNullable = True
				colvarTs_BeneficiaDL74.IsPrimaryKey = False
				colvarTs_BeneficiaDL74.IsForeignKey = False
				colvarTs_BeneficiaDL74.IsReadOnly = False
				schema.Columns.Add(colvarTs_BeneficiaDL74)

				' Position 165, Ts_FormacaoB18002577F, a nullable Boolean. Ts_DataB18002577F at
				' position 167 carries the matching DateTime.
				Dim colvarTs_FormacaoB18002577F As New TableSchema.TableColumn(schema)
				colvarTs_FormacaoB18002577F.ColumnName = "Ts_FormacaoB18002577F"
				colvarTs_FormacaoB18002577F.DataType = DbType.Boolean
				colvarTs_FormacaoB18002577F.MaxLength = 0
				colvarTs_FormacaoB18002577F.AutoIncrement = False
				colvarTs_FormacaoB18002577F.IsNullable = True
				colvarTs_FormacaoB18002577F.IsPrimaryKey = False
				colvarTs_FormacaoB18002577F.IsForeignKey = False
				colvarTs_FormacaoB18002577F.IsReadOnly = False
				schema.Columns.Add(colvarTs_FormacaoB18002577F)

				' Position 166, Ts_CumpreModuloArt37ECD, a nullable Boolean.
				Dim colvarTs_CumpreModuloArt37ECD As New TableSchema.TableColumn(schema)
				colvarTs_CumpreModuloArt37ECD.ColumnName = "Ts_CumpreModuloArt37ECD"
				colvarTs_CumpreModuloArt37ECD.DataType = DbType.Boolean
				colvarTs_CumpreModuloArt37ECD.MaxLength = 0
				colvarTs_CumpreModuloArt37ECD.AutoIncrement = False
				colvarTs_CumpreModuloArt37ECD.IsNullable = True
				colvarTs_CumpreModuloArt37ECD.IsPrimaryKey = False
				colvarTs_CumpreModuloArt37ECD.IsForeignKey = False
				colvarTs_CumpreModuloArt37ECD.IsReadOnly = False
				schema.Columns.Add(colvarTs_CumpreModuloArt37ECD)

				' Position 167, Ts_DataB18002577F, a nullable DateTime.
				Dim colvarTs_DataB18002577F As New TableSchema.TableColumn(schema)
				colvarTs_DataB18002577F.ColumnName = "Ts_DataB18002577F"
				colvarTs_DataB18002577F.DataType = DbType.DateTime
				colvarTs_DataB18002577F.MaxLength = 0
				colvarTs_DataB18002577F.AutoIncrement = False
				colvarTs_DataB18002577F.IsNullable = True
				colvarTs_DataB18002577F.IsPrimaryKey = False
				colvarTs_DataB18002577F.IsForeignKey = False
				colvarTs_DataB18002577F.IsReadOnly = False
				schema.Columns.Add(colvarTs_DataB18002577F)

				' Position 168, Ts_Prog1T_Data, a nullable DateTime. From here the Data and Dias
				' columns alternate, DateTime then Int32, for groups 1T to 4T.
				Dim colvarTs_Prog1T_Data As New TableSchema.TableColumn(schema)
				colvarTs_Prog1T_Data.ColumnName = "Ts_Prog1T_Data"
				colvarTs_Prog1T_Data.DataType = DbType.DateTime
				colvarTs_Prog1T_Data.MaxLength = 0
				colvarTs_Prog1T_Data.AutoIncrement = False
				colvarTs_Prog1T_Data.IsNullable = True
				colvarTs_Prog1T_Data.IsPrimaryKey = False
				colvarTs_Prog1T_Data.IsForeignKey = False
				colvarTs_Prog1T_Data.IsReadOnly = False
				schema.Columns.Add(colvarTs_Prog1T_Data)

				' Position 169, Ts_Prog1T_Dias, a nullable Int32.
				Dim colvarTs_Prog1T_Dias As New TableSchema.TableColumn(schema)
				colvarTs_Prog1T_Dias.ColumnName = "Ts_Prog1T_Dias"
				colvarTs_Prog1T_Dias.DataType = DbType.Int32
				colvarTs_Prog1T_Dias.MaxLength = 0
				colvarTs_Prog1T_Dias.AutoIncrement = False
				colvarTs_Prog1T_Dias.IsNullable = True
				colvarTs_Prog1T_Dias.IsPrimaryKey = False
				colvarTs_Prog1T_Dias.IsForeignKey = False
				colvarTs_Prog1T_Dias.IsReadOnly = False
				schema.Columns.Add(colvarTs_Prog1T_Dias)

				' Position 170, Ts_Prog2T_Data, a nullable DateTime.
				Dim colvarTs_Prog2T_Data As New TableSchema.TableColumn(schema)
				colvarTs_Prog2T_Data.ColumnName = "Ts_Prog2T_Data"
				colvarTs_Prog2T_Data.DataType = DbType.DateTime
				colvarTs_Prog2T_Data.MaxLength = 0
				colvarTs_Prog2T_Data.AutoIncrement = False
				colvarTs_Prog2T_Data.IsNullable = True
				colvarTs_Prog2T_Data.IsPrimaryKey = False
				colvarTs_Prog2T_Data.IsForeignKey = False
				colvarTs_Prog2T_Data.IsReadOnly = False
				schema.Columns.Add(colvarTs_Prog2T_Data)

				' Position 171, Ts_Prog2T_Dias, a nullable Int32.
				Dim colvarTs_Prog2T_Dias As New TableSchema.TableColumn(schema)
				colvarTs_Prog2T_Dias.ColumnName = "Ts_Prog2T_Dias"
				colvarTs_Prog2T_Dias.DataType = DbType.Int32
				colvarTs_Prog2T_Dias.MaxLength = 0
				colvarTs_Prog2T_Dias.AutoIncrement = False
				colvarTs_Prog2T_Dias.IsNullable = True
				colvarTs_Prog2T_Dias.IsPrimaryKey = False
				colvarTs_Prog2T_Dias.IsForeignKey = False
				colvarTs_Prog2T_Dias.IsReadOnly = False
				schema.Columns.Add(colvarTs_Prog2T_Dias)

				' Position 172, Ts_Prog3T_Data, a nullable DateTime.
				Dim colvarTs_Prog3T_Data As New TableSchema.TableColumn(schema)
				colvarTs_Prog3T_Data.ColumnName = "Ts_Prog3T_Data"
				colvarTs_Prog3T_Data.DataType = DbType.DateTime
				colvarTs_Prog3T_Data.MaxLength = 0
				colvarTs_Prog3T_Data.AutoIncrement = False
				colvarTs_Prog3T_Data.IsNullable = True
				colvarTs_Prog3T_Data.IsPrimaryKey = False
				colvarTs_Prog3T_Data.IsForeignKey = False
				colvarTs_Prog3T_Data.IsReadOnly = False
				schema.Columns.Add(colvarTs_Prog3T_Data)

				' Position 173, Ts_Prog3T_Dias, a nullable Int32.
				Dim colvarTs_Prog3T_Dias As New TableSchema.TableColumn(schema)
				colvarTs_Prog3T_Dias.ColumnName = "Ts_Prog3T_Dias"
				colvarTs_Prog3T_Dias.DataType = DbType.Int32
				colvarTs_Prog3T_Dias.MaxLength = 0
				colvarTs_Prog3T_Dias.AutoIncrement = False
				colvarTs_Prog3T_Dias.IsNullable = True
				colvarTs_Prog3T_Dias.IsPrimaryKey = False
				colvarTs_Prog3T_Dias.IsForeignKey = False
				colvarTs_Prog3T_Dias.IsReadOnly = False
				schema.Columns.Add(colvarTs_Prog3T_Dias)

				' Position 174, Ts_Prog4T_Data, a nullable DateTime.
				Dim colvarTs_Prog4T_Data As New TableSchema.TableColumn(schema)
				colvarTs_Prog4T_Data.ColumnName = "Ts_Prog4T_Data"
				colvarTs_Prog4T_Data.DataType = DbType.DateTime
				colvarTs_Prog4T_Data.MaxLength = 0
				colvarTs_Prog4T_Data.AutoIncrement = False
				colvarTs_Prog4T_Data.IsNullable = True
				colvarTs_Prog4T_Data.IsPrimaryKey = False
				colvarTs_Prog4T_Data.IsForeignKey = False
				colvarTs_Prog4T_Data.IsReadOnly = False
				schema.Columns.Add(colvarTs_Prog4T_Data)

				' Position 175, the last column: Ts_Prog4T_Dias, a nullable Int32. A new column
				' added after this block would take position 176.
				Dim colvarTs_Prog4T_Dias As New TableSchema.TableColumn(schema)
				colvarTs_Prog4T_Dias.ColumnName = "Ts_Prog4T_Dias"
				colvarTs_Prog4T_Dias.DataType = DbType.Int32
				colvarTs_Prog4T_Dias.MaxLength = 0
				colvarTs_Prog4T_Dias.AutoIncrement = False
				colvarTs_Prog4T_Dias.IsNullable = True
				colvarTs_Prog4T_Dias.IsPrimaryKey = False
				colvarTs_Prog4T_Dias.IsForeignKey = False
				colvarTs_Prog4T_Dias.IsReadOnly = False
				schema.Columns.Add(colvarTs_Prog4T_Dias)

				' Publishes the finished schema to the shared slot that the Schema accessor
				' checks. It is reached only after all 176 Add calls, so readers never see
				' BaseSchema set to a partial column list by this method.
				BaseSchema = schema
				' Registers the same schema object with the named provider under "Pessoal". This
				' matches the provider and table names used when the table object was created
				' above.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("Pessoal", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table. Going through Schema means calling it before any
		''' instance exists still builds the schema first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key property reads a plain Integer, with no Nullable wrapper and no HasValue
		''' companion, because the column is declared non-nullable. The XML attribute keeps the
		''' property spelling "Pk_Pessoal", not the stored "PK_Pessoal".
		''' </summary>
		<XmlAttribute("Pk_Pessoal")> _
		Public Property Pk_Pessoal() As Integer
			Get
				' Columns.Pk_Pessoal supplies the stored name "PK_Pessoal" for the lookup. The
				' property name itself is never used to find the column.
				Return GetColumnValue(Of Integer)(Columns.Pk_Pessoal)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Pessoal, value)
			End Set
		End Property

		''' <summary>
		''' String columns pass straight through GetColumnValue(Of String) and SetColumnValue, with
		''' no substitute value and no HasValue companion. A stored null is therefore visible to
		''' callers through the string itself.
		''' </summary>
		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property

		''' <summary>
		''' Text column "DOCENTE": reads and writes go through Columns.Docente without conversion.
		''' </summary>
		<XmlAttribute("Docente")> _
		Public Property Docente() As String
			Get
				Return GetColumnValue(Of String)(Columns.Docente)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Docente, value)
			End Set
		End Property

		''' <summary>
		''' First instance of the nullable wrapper used by every Integer, Double, Boolean and
		''' DateTime column except the key. The getter reads a Nullable and returns 0 for null, so a
		''' stored 0 and a null look the same here. The setter always stores a real number.
		''' </summary>
		<XmlAttribute("Numproc")> _
		Public Property Numproc() As Integer
			Get
				' Reading as Nullable(Of Integer) lets a database null arrive as Nothing instead
				' of failing a cast to Integer.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numproc)
				' This is where the null information is dropped. Code that must tell a missing
				' NUMPROC from 0 reads NumprocHasValue instead.
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Writes the number as given. There is no way to store null through this setter;
				' that path is NumprocHasValue = False.
				SetColumnValue(Columns.Numproc, value)
			End Set
		End Property

		''' <summary>
		''' Companion flag for NUMPROC. Reading it reports whether the stored value is non-null.
		''' XmlIgnore keeps it out of XML, so a serialised record carries only Numproc. A null
		''' therefore serialises as 0 and comes back as a stored 0 after deserialisation.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumprocHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Numproc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numproc)
				If Not value Then
					' Passing Nothing writes a real null. Assigning 0 through the Numproc property
					' would leave the flag True.
					SetColumnValue(Columns.Numproc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Numproc, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper: a null "Deleted" column reads as False. False and missing cannot be
		''' told apart without DeletedHasValue.
		''' </summary>
		<XmlAttribute("Deleted")> _
		Public Property Deleted() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Deleted)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				' Always stores True or False. Clearing to null needs DeletedHasValue = False.
				SetColumnValue(Columns.Deleted, value)
			End Set
		End Property

		''' <summary>
		''' False clears "Deleted" to null. True seeds False only when the column is currently null.
		''' An existing True stays True.
		''' </summary>
		<XmlIgnore()> _
		Public Property DeletedHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Deleted) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Deleted)
				If Not value Then
					SetColumnValue(Columns.Deleted, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Deleted, False)
				End If
			End Set
		End Property

		''' <summary>
		''' "Activo" reads as False when null, the same as an explicit False.
		''' </summary>
		<XmlAttribute("Activo")> _
		Public Property Activo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Activo, value)
			End Set
		End Property

		''' <summary>
		''' Turning this on over a null stores False. Turning it off stores null regardless of the
		''' previous value.
		''' </summary>
		<XmlIgnore()> _
		Public Property ActivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If Not value Then
					SetColumnValue(Columns.Activo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Double wrapper for "CF": a null reads as 0.0 and the setter always writes a number.
		''' </summary>
		<XmlAttribute("Cf")> _
		Public Property Cf() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Cf)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Cf, value)
			End Set
		End Property

		''' <summary>
		''' A null CF serialises to XML as 0 because this flag is ignored by the serializer, and it
		''' deserialises as a stored 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property CfHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Cf) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Cf)
				If Not value Then
					SetColumnValue(Columns.Cf, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Cf, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Plain string passthrough using the stored name "EmailInstitucional".
		''' </summary>
		<XmlAttribute("EmailInstitucional")> _
		Public Property EmailInstitucional() As String
			Get
				Return GetColumnValue(Of String)(Columns.EmailInstitucional)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmailInstitucional, value)
			End Set
		End Property

		''' <summary>
		''' Email reads and writes the column stored as "EMAIL", looked up through Columns.Email.
		''' </summary>
		<XmlAttribute("Email")> _
		Public Property Email() As String
			Get
				Return GetColumnValue(Of String)(Columns.Email)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Email, value)
			End Set
		End Property

		''' <summary>
		''' Integer wrapper over "ID_Categoria": null becomes 0.
		''' </summary>
		<XmlAttribute("Id_Categoria")> _
		Public Property Id_Categoria() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Categoria)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Categoria, value)
			End Set
		End Property

		''' <summary>
		''' Three-way setter as for NUMPROC: False stores null, True seeds 0 only over a null, and
		''' True over a set value changes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_CategoriaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Categoria) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Categoria)
				If Not value Then
					SetColumnValue(Columns.Id_Categoria, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Categoria, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper. A null returns New DateTime(1900, 1, 1), so a real stored value equal
		''' to that placeholder is indistinguishable from null through this property.
		''' </summary>
		<XmlAttribute("DataCessacaoFuncao")> _
		Public Property DataCessacaoFuncao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataCessacaoFuncao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Stores the DateTime as given. Writing the placeholder value here stores it as a
				' real date, not a null.
				SetColumnValue(Columns.DataCessacaoFuncao, value)
			End Set
		End Property

		''' <summary>
		''' When set to True over a null, this seeds the same DateTime(1900, 1, 1) placeholder the
		''' getter returns. The flag then reads True while the date still looks unset.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataCessacaoFuncaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataCessacaoFuncao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataCessacaoFuncao)
				If Not value Then
					SetColumnValue(Columns.DataCessacaoFuncao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataCessacaoFuncao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper over "FK_TabelaUtilizadores", with 0 for null.
		''' </summary>
		<XmlAttribute("Fk_TabelaUtilizadores")> _
		Public Property Fk_TabelaUtilizadores() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TabelaUtilizadores)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TabelaUtilizadores, value)
			End Set
		End Property

		''' <summary>
		''' False writes null to "FK_TabelaUtilizadores". True seeds 0 only when the column is
		''' empty.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TabelaUtilizadoresHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TabelaUtilizadores) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TabelaUtilizadores)
				If Not value Then
					SetColumnValue(Columns.Fk_TabelaUtilizadores, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TabelaUtilizadores, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Text passthrough for the "GR" column via Columns.Gr.
		''' </summary>
		<XmlAttribute("Gr")> _
		Public Property Gr() As String
			Get
				Return GetColumnValue(Of String)(Columns.Gr)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Gr, value)
			End Set
		End Property

		''' <summary>
		''' Integer wrapper over "Escola": null reads as 0.
		''' </summary>
		<XmlAttribute("Escola")> _
		Public Property Escola() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Escola, value)
			End Set
		End Property

		''' <summary>
		''' Distinguishes a null Escola from 0. It is ignored by XML serialisation, so the
		''' distinction does not survive an XML round trip.
		''' </summary>
		<XmlIgnore()> _
		Public Property EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Escola)
				If Not value Then
					SetColumnValue(Columns.Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Escola, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper: a null AbonadoNestaEscola reads as False.
		''' </summary>
		<XmlAttribute("AbonadoNestaEscola")> _
		Public Property AbonadoNestaEscola() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AbonadoNestaEscola)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AbonadoNestaEscola, value)
			End Set
		End Property

		''' <summary>
		''' False stores null. True stores False only if nothing is stored yet.
		''' </summary>
		<XmlIgnore()> _
		Public Property AbonadoNestaEscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AbonadoNestaEscola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AbonadoNestaEscola)
				If Not value Then
					SetColumnValue(Columns.AbonadoNestaEscola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AbonadoNestaEscola, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for "Vinculo", with 0 for null.
		''' </summary>
		<XmlAttribute("Vinculo")> _
		Public Property Vinculo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Vinculo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Vinculo, value)
			End Set
		End Property

		''' <summary>
		''' Seeding with 0 happens only when Vinculo is null. An existing value is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property VinculoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Vinculo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Vinculo)
				If Not value Then
					SetColumnValue(Columns.Vinculo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Vinculo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for NumeroIdentificacao, with no trimming or conversion.
		''' </summary>
		<XmlAttribute("NumeroIdentificacao")> _
		Public Property NumeroIdentificacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumeroIdentificacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumeroIdentificacao, value)
			End Set
		End Property

		''' <summary>
		''' Double wrapper for "TAXAIRS": null reads as 0, which is also a valid stored rate. Check
		''' TaxairsHasValue before treating 0 as absent.
		''' </summary>
		<XmlAttribute("Taxairs")> _
		Public Property Taxairs() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Taxairs)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Taxairs, value)
			End Set
		End Property

		''' <summary>
		''' False writes null to TAXAIRS. True writes 0 only over a null.
		''' </summary>
		<XmlIgnore()> _
		Public Property TaxairsHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Taxairs) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Taxairs)
				If Not value Then
					SetColumnValue(Columns.Taxairs, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Taxairs, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for "ID_CodPostal", with 0 for null.
		''' </summary>
		<XmlAttribute("Id_CodPostal")> _
		Public Property Id_CodPostal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_CodPostal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_CodPostal, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ID_CodPostal, following the same three-way setter rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_CodPostalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_CodPostal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_CodPostal)
				If Not value Then
					SetColumnValue(Columns.Id_CodPostal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_CodPostal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for "DATA_NAS": null reads as DateTime(1900, 1, 1).
		''' </summary>
		<XmlAttribute("Data_Nas")> _
		Public Property Data_Nas() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Nas)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data_Nas, value)
			End Set
		End Property

		''' <summary>
		''' Turning the flag on over a null stores the 1900 placeholder as a real date in DATA_NAS.
		''' </summary>
		<XmlIgnore()> _
		Public Property Data_NasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Nas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Nas)
				If Not value Then
					SetColumnValue(Columns.Data_Nas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data_Nas, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for "DATA_VAL", using the same 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("Data_Val")> _
		Public Property Data_Val() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Val)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data_Val, value)
			End Set
		End Property

		''' <summary>
		''' False clears DATA_VAL to null. True seeds the placeholder only if empty.
		''' </summary>
		<XmlIgnore()> _
		Public Property Data_ValHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Val) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Val)
				If Not value Then
					SetColumnValue(Columns.Data_Val, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data_Val, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for "NIB".
		''' </summary>
		<XmlAttribute("Nib")> _
		Public Property Nib() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nib)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nib, value)
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for "ID_EstadoCivil", with 0 for null.
		''' </summary>
		<XmlAttribute("Id_EstadoCivil")> _
		Public Property Id_EstadoCivil() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_EstadoCivil)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_EstadoCivil, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ID_EstadoCivil: False stores null, and True seeds 0 only over a null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_EstadoCivilHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_EstadoCivil) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_EstadoCivil)
				If Not value Then
					SetColumnValue(Columns.Id_EstadoCivil, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_EstadoCivil, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for "Iban".
		''' </summary>
		<XmlAttribute("Iban")> _
		Public Property Iban() As String
			Get
				Return GetColumnValue(Of String)(Columns.Iban)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Iban, value)
			End Set
		End Property

		''' <summary>
		''' Double wrapper for "NUMFIL". It returns Double, not Integer, so callers that expect
		''' whole numbers must round or cast themselves.
		''' </summary>
		<XmlAttribute("Numfil")> _
		Public Property Numfil() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Numfil)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Numfil, value)
			End Set
		End Property

		''' <summary>
		''' False writes null to NUMFIL. True seeds 0.0 only over a null.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumfilHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Numfil) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Numfil)
				If Not value Then
					SetColumnValue(Columns.Numfil, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Numfil, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double wrapper for "NUMTIT", with 0 for null.
		''' </summary>
		<XmlAttribute("Numtit")> _
		Public Property Numtit() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Numtit)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Numtit, value)
			End Set
		End Property

		''' <summary>
		''' Flag for NUMTIT using the same rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumtitHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Numtit) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Numtit)
				If Not value Then
					SetColumnValue(Columns.Numtit, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Numtit, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double wrapper for "NFILDEF", with 0 for null.
		''' </summary>
		<XmlAttribute("Nfildef")> _
		Public Property Nfildef() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Nfildef)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Nfildef, value)
			End Set
		End Property

		''' <summary>
		''' Flag for NFILDEF: setting True over a stored value leaves it unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property NfildefHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Nfildef) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Nfildef)
				If Not value Then
					SetColumnValue(Columns.Nfildef, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nfildef, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double wrapper for EntidadePatronalSS: null reads as 0.
		''' </summary>
		<XmlAttribute("EntidadePatronalSS")> _
		Public Property EntidadePatronalSS() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.EntidadePatronalSS)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.EntidadePatronalSS, value)
			End Set
		End Property

		''' <summary>
		''' Flag for EntidadePatronalSS, excluded from XML by XmlIgnore.
		''' </summary>
		<XmlIgnore()> _
		Public Property EntidadePatronalSSHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.EntidadePatronalSS) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.EntidadePatronalSS)
				If Not value Then
					SetColumnValue(Columns.EntidadePatronalSS, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EntidadePatronalSS, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for "MORADA".
		''' </summary>
		<XmlAttribute("Morada")> _
		Public Property Morada() As String
			Get
				Return GetColumnValue(Of String)(Columns.Morada)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Morada, value)
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for "FK_TipoIdentificacao", with 0 for null.
		''' </summary>
		<XmlAttribute("Fk_TipoIdentificacao")> _
		Public Property Fk_TipoIdentificacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoIdentificacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoIdentificacao, value)
			End Set
		End Property

		''' <summary>
		''' False writes null to FK_TipoIdentificacao. True seeds 0 only if empty.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TipoIdentificacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoIdentificacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoIdentificacao)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoIdentificacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoIdentificacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for Swift_Bic.
		''' </summary>
		<XmlAttribute("Swift_Bic")> _
		Public Property Swift_Bic() As String
			Get
				Return GetColumnValue(Of String)(Columns.Swift_Bic)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Swift_Bic, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for Iban_MultiMoeda.
		''' </summary>
		<XmlAttribute("Iban_MultiMoeda")> _
		Public Property Iban_MultiMoeda() As String
			Get
				Return GetColumnValue(Of String)(Columns.Iban_MultiMoeda)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Iban_MultiMoeda, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for Swift_Bic_MultiMoeda.
		''' </summary>
		<XmlAttribute("Swift_Bic_MultiMoeda")> _
		Public Property Swift_Bic_MultiMoeda() As String
			Get
				Return GetColumnValue(Of String)(Columns.Swift_Bic_MultiMoeda)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Swift_Bic_MultiMoeda, value)
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for Nacionalidade: a null reads as 0.
		''' </summary>
		<XmlAttribute("Nacionalidade")> _
		Public Property Nacionalidade() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Nacionalidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Nacionalidade, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Nacionalidade, following the three-way setter rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property NacionalidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Nacionalidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Nacionalidade)
				If Not value Then
					SetColumnValue(Columns.Nacionalidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nacionalidade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for "TELEF".
		''' </summary>
		<XmlAttribute("Telef")> _
		Public Property Telef() As String
			Get
				Return GetColumnValue(Of String)(Columns.Telef)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Telef, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for TelemovelInstitucional.
		''' </summary>
		<XmlAttribute("TelemovelInstitucional")> _
		Public Property TelemovelInstitucional() As String
			Get
				Return GetColumnValue(Of String)(Columns.TelemovelInstitucional)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TelemovelInstitucional, value)
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for "ID_FuncResponsavel", with 0 for null.
		''' </summary>
		<XmlAttribute("Id_FuncResponsavel")> _
		Public Property Id_FuncResponsavel() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_FuncResponsavel)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_FuncResponsavel, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ID_FuncResponsavel: False stores null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_FuncResponsavelHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_FuncResponsavel) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_FuncResponsavel)
				If Not value Then
					SetColumnValue(Columns.Id_FuncResponsavel, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_FuncResponsavel, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double wrapper for EntidadePatronalCGA, with 0 for null.
		''' </summary>
		<XmlAttribute("EntidadePatronalCGA")> _
		Public Property EntidadePatronalCGA() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.EntidadePatronalCGA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.EntidadePatronalCGA, value)
			End Set
		End Property

		''' <summary>
		''' Flag for EntidadePatronalCGA. Seeding with 0 happens only over a null.
		''' </summary>
		<XmlIgnore()> _
		Public Property EntidadePatronalCGAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.EntidadePatronalCGA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.EntidadePatronalCGA)
				If Not value Then
					SetColumnValue(Columns.EntidadePatronalCGA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EntidadePatronalCGA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for DataEntradaEscola: null returns the 1900 placeholder.
		''' </summary>
		<XmlAttribute("DataEntradaEscola")> _
		Public Property DataEntradaEscola() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEntradaEscola)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataEntradaEscola, value)
			End Set
		End Property

		''' <summary>
		''' Flag for DataEntradaEscola. True over a null stores the placeholder as a real date.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataEntradaEscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEntradaEscola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEntradaEscola)
				If Not value Then
					SetColumnValue(Columns.DataEntradaEscola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataEntradaEscola, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for "FK_FuncionarioResponsavelVenc", with 0 for null.
		''' </summary>
		<XmlAttribute("Fk_FuncionarioResponsavelVenc")> _
		Public Property Fk_FuncionarioResponsavelVenc() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FuncionarioResponsavelVenc)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FuncionarioResponsavelVenc, value)
			End Set
		End Property

		''' <summary>
		''' Flag for FK_FuncionarioResponsavelVenc, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FuncionarioResponsavelVencHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FuncionarioResponsavelVenc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FuncionarioResponsavelVenc)
				If Not value Then
					SetColumnValue(Columns.Fk_FuncionarioResponsavelVenc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FuncionarioResponsavelVenc, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for Situacao: null reads as 0, which cannot be told apart from a stored
		''' 0 without SituacaoHasValue.
		''' </summary>
		<XmlAttribute("Situacao")> _
		Public Property Situacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Situacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Situacao, value)
			End Set
		End Property

		''' <summary>
		''' False clears Situacao to null. True seeds 0 only when it is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property SituacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Situacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Situacao)
				If Not value Then
					SetColumnValue(Columns.Situacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Situacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper for ExportaDadosSIGA: null reads as False.
		''' </summary>
		<XmlAttribute("ExportaDadosSIGA")> _
		Public Property ExportaDadosSIGA() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportaDadosSIGA)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ExportaDadosSIGA, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ExportaDadosSIGA. True over a null stores an explicit False.
		''' </summary>
		<XmlIgnore()> _
		Public Property ExportaDadosSIGAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportaDadosSIGA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportaDadosSIGA)
				If Not value Then
					SetColumnValue(Columns.ExportaDadosSIGA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ExportaDadosSIGA, False)
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for "DATAINIC", with the 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("Datainic")> _
		Public Property Datainic() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Datainic)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Datainic, value)
			End Set
		End Property

		''' <summary>
		''' Flag for DATAINIC, following the usual three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property DatainicHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Datainic) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Datainic)
				If Not value Then
					SetColumnValue(Columns.Datainic, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Datainic, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Double wrapper for "INDICE", with 0 for null. Fractions are kept because the type is
		''' Double.
		''' </summary>
		<XmlAttribute("Indice")> _
		Public Property Indice() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Indice)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Indice, value)
			End Set
		End Property

		''' <summary>
		''' Flag for INDICE. False writes null.
		''' </summary>
		<XmlIgnore()> _
		Public Property IndiceHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Indice) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Indice)
				If Not value Then
					SetColumnValue(Columns.Indice, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Indice, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for Sexo.
		''' </summary>
		<XmlAttribute("Sexo")> _
		Public Property Sexo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sexo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sexo, value)
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper for ExportarParaIGEFE, with False for null.
		''' </summary>
		<XmlAttribute("ExportarParaIGEFE")> _
		Public Property ExportarParaIGEFE() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarParaIGEFE)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ExportarParaIGEFE, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ExportarParaIGEFE. Seeds False only over a null.
		''' </summary>
		<XmlIgnore()> _
		Public Property ExportarParaIGEFEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarParaIGEFE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarParaIGEFE)
				If Not value Then
					SetColumnValue(Columns.ExportarParaIGEFE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ExportarParaIGEFE, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper for ExportarParaMunicipio, with False for null.
		''' </summary>
		<XmlAttribute("ExportarParaMunicipio")> _
		Public Property ExportarParaMunicipio() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarParaMunicipio)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ExportarParaMunicipio, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ExportarParaMunicipio, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property ExportarParaMunicipioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarParaMunicipio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarParaMunicipio)
				If Not value Then
					SetColumnValue(Columns.ExportarParaMunicipio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ExportarParaMunicipio, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for CodProvimentoME.
		''' </summary>
		<XmlAttribute("CodProvimentoME")> _
		Public Property CodProvimentoME() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodProvimentoME)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodProvimentoME, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for NumeroBeneficiarioSistSaude.
		''' </summary>
		<XmlAttribute("NumeroBeneficiarioSistSaude")> _
		Public Property NumeroBeneficiarioSistSaude() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumeroBeneficiarioSistSaude)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumeroBeneficiarioSistSaude, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for Telemovel.
		''' </summary>
		<XmlAttribute("Telemovel")> _
		Public Property Telemovel() As String
			Get
				Return GetColumnValue(Of String)(Columns.Telemovel)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Telemovel, value)
			End Set
		End Property

		''' <summary>
		''' Double wrapper for Ts_NumDias1P: a null day count reads as 0.
		''' </summary>
		<XmlAttribute("Ts_NumDias1P")> _
		Public Property Ts_NumDias1P() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ts_NumDias1P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Ts_NumDias1P, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_NumDias1P. Needed to tell a null count from a stored 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_NumDias1PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Ts_NumDias1P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ts_NumDias1P)
				If Not value Then
					SetColumnValue(Columns.Ts_NumDias1P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_NumDias1P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double wrapper for Ts_NumDias2P, with 0 for null.
		''' </summary>
		<XmlAttribute("Ts_NumDias2P")> _
		Public Property Ts_NumDias2P() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ts_NumDias2P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Ts_NumDias2P, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_NumDias2P, following the same rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_NumDias2PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Ts_NumDias2P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ts_NumDias2P)
				If Not value Then
					SetColumnValue(Columns.Ts_NumDias2P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_NumDias2P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double wrapper for Ts_NumDiasTrans, with 0 for null.
		''' </summary>
		<XmlAttribute("Ts_NumDiasTrans")> _
		Public Property Ts_NumDiasTrans() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ts_NumDiasTrans)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Ts_NumDiasTrans, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_NumDiasTrans. False stores null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_NumDiasTransHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Ts_NumDiasTrans) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ts_NumDiasTrans)
				If Not value Then
					SetColumnValue(Columns.Ts_NumDiasTrans, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_NumDiasTrans, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for NumeroSSDescontaCGA.
		''' </summary>
		<XmlAttribute("NumeroSSDescontaCGA")> _
		Public Property NumeroSSDescontaCGA() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumeroSSDescontaCGA)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumeroSSDescontaCGA, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for MyBrivozaID.
		''' </summary>
		<XmlAttribute("MyBrivozaID")> _
		Public Property MyBrivozaID() As String
			Get
				Return GetColumnValue(Of String)(Columns.MyBrivozaID)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MyBrivozaID, value)
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for ModifiedOn: a null reads as the 1900 placeholder, not as a missing
		''' value.
		''' </summary>
		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ModifiedOn. Turning it on over a null stores the placeholder.
		''' </summary>
		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for "DATA_EMI", with the 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("Data_Emi")> _
		Public Property Data_Emi() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Emi)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data_Emi, value)
			End Set
		End Property

		''' <summary>
		''' Flag for DATA_EMI, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Data_EmiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Emi) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Emi)
				If Not value Then
					SetColumnValue(Columns.Data_Emi, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data_Emi, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for CreatedOn: null reads as the 1900 placeholder.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		''' <summary>
		''' Flag for CreatedOn. An existing timestamp is kept when set to True.
		''' </summary>
		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for CodMEGrupoDocenciaMusica.
		''' </summary>
		<XmlAttribute("CodMEGrupoDocenciaMusica")> _
		Public Property CodMEGrupoDocenciaMusica() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodMEGrupoDocenciaMusica)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodMEGrupoDocenciaMusica, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for CodMEGrupoDocenciaDanca.
		''' </summary>
		<XmlAttribute("CodMEGrupoDocenciaDanca")> _
		Public Property CodMEGrupoDocenciaDanca() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodMEGrupoDocenciaDanca)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodMEGrupoDocenciaDanca, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for NumeroFuncionarioMunicipio.
		''' </summary>
		<XmlAttribute("NumeroFuncionarioMunicipio")> _
		Public Property NumeroFuncionarioMunicipio() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumeroFuncionarioMunicipio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumeroFuncionarioMunicipio, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for Nif_MultiMoeda.
		''' </summary>
		<XmlAttribute("Nif_MultiMoeda")> _
		Public Property Nif_MultiMoeda() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nif_MultiMoeda)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nif_MultiMoeda, value)
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper for EscolaExerceAgrupamento, with False for null.
		''' </summary>
		<XmlAttribute("EscolaExerceAgrupamento")> _
		Public Property EscolaExerceAgrupamento() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EscolaExerceAgrupamento)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EscolaExerceAgrupamento, value)
			End Set
		End Property

		''' <summary>
		''' Flag for EscolaExerceAgrupamento. False stores null.
		''' </summary>
		<XmlIgnore()> _
		Public Property EscolaExerceAgrupamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EscolaExerceAgrupamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EscolaExerceAgrupamento)
				If Not value Then
					SetColumnValue(Columns.EscolaExerceAgrupamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EscolaExerceAgrupamento, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Double wrapper for Ts_DiasRemanConcReposicao, with 0 for null.
		''' </summary>
		<XmlAttribute("Ts_DiasRemanConcReposicao")> _
		Public Property Ts_DiasRemanConcReposicao() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ts_DiasRemanConcReposicao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Ts_DiasRemanConcReposicao, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_DiasRemanConcReposicao, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_DiasRemanConcReposicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Ts_DiasRemanConcReposicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ts_DiasRemanConcReposicao)
				If Not value Then
					SetColumnValue(Columns.Ts_DiasRemanConcReposicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_DiasRemanConcReposicao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double wrapper for Ts_DiasNaoUtilDescong, with 0 for null.
		''' </summary>
		<XmlAttribute("Ts_DiasNaoUtilDescong")> _
		Public Property Ts_DiasNaoUtilDescong() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ts_DiasNaoUtilDescong)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Ts_DiasNaoUtilDescong, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_DiasNaoUtilDescong. Seeds 0 only over a null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_DiasNaoUtilDescongHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Ts_DiasNaoUtilDescong) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ts_DiasNaoUtilDescong)
				If Not value Then
					SetColumnValue(Columns.Ts_DiasNaoUtilDescong, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_DiasNaoUtilDescong, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double wrapper for Ts_DiasEmListaProg57Esc, with 0 for null.
		''' </summary>
		<XmlAttribute("Ts_DiasEmListaProg57Esc")> _
		Public Property Ts_DiasEmListaProg57Esc() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ts_DiasEmListaProg57Esc)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Ts_DiasEmListaProg57Esc, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_DiasEmListaProg57Esc, following the same rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_DiasEmListaProg57EscHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Ts_DiasEmListaProg57Esc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ts_DiasEmListaProg57Esc)
				If Not value Then
					SetColumnValue(Columns.Ts_DiasEmListaProg57Esc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_DiasEmListaProg57Esc, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for DataIngressoCarreira, with the 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("DataIngressoCarreira")> _
		Public Property DataIngressoCarreira() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataIngressoCarreira)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataIngressoCarreira, value)
			End Set
		End Property

		''' <summary>
		''' Flag for DataIngressoCarreira, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataIngressoCarreiraHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataIngressoCarreira) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataIngressoCarreira)
				If Not value Then
					SetColumnValue(Columns.DataIngressoCarreira, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataIngressoCarreira, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper for DescontaSS: null reads as False.
		''' </summary>
		<XmlAttribute("DescontaSS")> _
		Public Property DescontaSS() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.DescontaSS)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.DescontaSS, value)
			End Set
		End Property

		''' <summary>
		''' Flag for DescontaSS. True over a null writes an explicit False.
		''' </summary>
		<XmlIgnore()> _
		Public Property DescontaSSHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.DescontaSS) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.DescontaSS)
				If Not value Then
					SetColumnValue(Columns.DescontaSS, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontaSS, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for CreatedBy.
		''' </summary>
		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for ModifiedBy.
		''' </summary>
		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for "FK_MotivoCessacaoFuncao", with 0 for null.
		''' </summary>
		<XmlAttribute("Fk_MotivoCessacaoFuncao")> _
		Public Property Fk_MotivoCessacaoFuncao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoCessacaoFuncao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MotivoCessacaoFuncao, value)
			End Set
		End Property

		''' <summary>
		''' Flag for FK_MotivoCessacaoFuncao. False stores null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MotivoCessacaoFuncaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoCessacaoFuncao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoCessacaoFuncao)
				If Not value Then
					SetColumnValue(Columns.Fk_MotivoCessacaoFuncao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MotivoCessacaoFuncao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for InicioContrato, with the 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("InicioContrato")> _
		Public Property InicioContrato() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.InicioContrato)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.InicioContrato, value)
			End Set
		End Property

		''' <summary>
		''' Flag for InicioContrato, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property InicioContratoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.InicioContrato) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.InicioContrato)
				If Not value Then
					SetColumnValue(Columns.InicioContrato, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.InicioContrato, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for TermoContrato. A null end date reads as the 1900 placeholder, which
		''' compares earlier than any real later date.
		''' </summary>
		<XmlAttribute("TermoContrato")> _
		Public Property TermoContrato() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.TermoContrato)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.TermoContrato, value)
			End Set
		End Property

		''' <summary>
		''' Flag for TermoContrato. Read this before comparing dates, to skip the null case.
		''' </summary>
		<XmlIgnore()> _
		Public Property TermoContratoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.TermoContrato) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.TermoContrato)
				If Not value Then
					SetColumnValue(Columns.TermoContrato, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TermoContrato, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper for SubstituicaoTemporaria, with False for null.
		''' </summary>
		<XmlAttribute("SubstituicaoTemporaria")> _
		Public Property SubstituicaoTemporaria() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SubstituicaoTemporaria)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SubstituicaoTemporaria, value)
			End Set
		End Property

		''' <summary>
		''' Flag for SubstituicaoTemporaria, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property SubstituicaoTemporariaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SubstituicaoTemporaria) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SubstituicaoTemporaria)
				If Not value Then
					SetColumnValue(Columns.SubstituicaoTemporaria, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SubstituicaoTemporaria, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for Acumulacao.
		''' </summary>
		<XmlAttribute("Acumulacao")> _
		Public Property Acumulacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Acumulacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Acumulacao, value)
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for ApoioPre, with 0 for null.
		''' </summary>
		<XmlAttribute("ApoioPre")> _
		Public Property ApoioPre() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ApoioPre)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ApoioPre, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ApoioPre. False stores null.
		''' </summary>
		<XmlIgnore()> _
		Public Property ApoioPreHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ApoioPre) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ApoioPre)
				If Not value Then
					SetColumnValue(Columns.ApoioPre, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ApoioPre, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for Apoio1Ciclo, with 0 for null.
		''' </summary>
		<XmlAttribute("Apoio1Ciclo")> _
		Public Property Apoio1Ciclo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Apoio1Ciclo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Apoio1Ciclo, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Apoio1Ciclo, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Apoio1CicloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Apoio1Ciclo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Apoio1Ciclo)
				If Not value Then
					SetColumnValue(Columns.Apoio1Ciclo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Apoio1Ciclo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for Apoio2Ciclo, with 0 for null.
		''' </summary>
		<XmlAttribute("Apoio2Ciclo")> _
		Public Property Apoio2Ciclo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Apoio2Ciclo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Apoio2Ciclo, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Apoio2Ciclo, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Apoio2CicloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Apoio2Ciclo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Apoio2Ciclo)
				If Not value Then
					SetColumnValue(Columns.Apoio2Ciclo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Apoio2Ciclo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for Apoio3Ciclo, with 0 for null.
		''' </summary>
		<XmlAttribute("Apoio3Ciclo")> _
		Public Property Apoio3Ciclo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Apoio3Ciclo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Apoio3Ciclo, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Apoio3Ciclo, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Apoio3CicloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Apoio3Ciclo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Apoio3Ciclo)
				If Not value Then
					SetColumnValue(Columns.Apoio3Ciclo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Apoio3Ciclo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for ApoioSec, with 0 for null.
		''' </summary>
		<XmlAttribute("ApoioSec")> _
		Public Property ApoioSec() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ApoioSec)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ApoioSec, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ApoioSec, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property ApoioSecHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ApoioSec) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ApoioSec)
				If Not value Then
					SetColumnValue(Columns.ApoioSec, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ApoioSec, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for CLPre, with 0 for null.
		''' </summary>
		<XmlAttribute("CLPre")> _
		Public Property CLPre() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CLPre)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CLPre, value)
			End Set
		End Property

		''' <summary>
		''' Flag for CLPre, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property CLPreHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CLPre) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CLPre)
				If Not value Then
					SetColumnValue(Columns.CLPre, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CLPre, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for CL1Ciclo, with 0 for null.
		''' </summary>
		<XmlAttribute("CL1Ciclo")> _
		Public Property CL1Ciclo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CL1Ciclo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CL1Ciclo, value)
			End Set
		End Property

		''' <summary>
		''' Flag for CL1Ciclo, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property CL1CicloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CL1Ciclo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CL1Ciclo)
				If Not value Then
					SetColumnValue(Columns.CL1Ciclo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CL1Ciclo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for CL2Ciclo, with 0 for null.
		''' </summary>
		<XmlAttribute("CL2Ciclo")> _
		Public Property CL2Ciclo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CL2Ciclo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CL2Ciclo, value)
			End Set
		End Property

		''' <summary>
		''' Flag for CL2Ciclo, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property CL2CicloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CL2Ciclo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CL2Ciclo)
				If Not value Then
					SetColumnValue(Columns.CL2Ciclo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CL2Ciclo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for CL3Ciclo, with 0 for null.
		''' </summary>
		<XmlAttribute("CL3Ciclo")> _
		Public Property CL3Ciclo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CL3Ciclo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CL3Ciclo, value)
			End Set
		End Property

		''' <summary>
		''' Flag for CL3Ciclo, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property CL3CicloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CL3Ciclo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CL3Ciclo)
				If Not value Then
					SetColumnValue(Columns.CL3Ciclo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CL3Ciclo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for CLSec, with 0 for null.
		''' </summary>
		<XmlAttribute("CLSec")> _
		Public Property CLSec() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CLSec)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CLSec, value)
			End Set
		End Property

		''' <summary>
		''' Flag for CLSec, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property CLSecHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CLSec) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CLSec)
				If Not value Then
					SetColumnValue(Columns.CLSec, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CLSec, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for HorasNLectivas. A null hour count reads as 0 hours.
		''' </summary>
		<XmlAttribute("HorasNLectivas")> _
		Public Property HorasNLectivas() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasNLectivas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.HorasNLectivas, value)
			End Set
		End Property

		''' <summary>
		''' Flag for HorasNLectivas. It is the only way to see that no hours were recorded.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorasNLectivasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.HorasNLectivas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasNLectivas)
				If Not value Then
					SetColumnValue(Columns.HorasNLectivas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasNLectivas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for HorarioDoCiclo, with 0 for null.
		''' </summary>
		<XmlAttribute("HorarioDoCiclo")> _
		Public Property HorarioDoCiclo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorarioDoCiclo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.HorarioDoCiclo, value)
			End Set
		End Property

		''' <summary>
		''' Flag for HorarioDoCiclo, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorarioDoCicloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.HorarioDoCiclo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorarioDoCiclo)
				If Not value Then
					SetColumnValue(Columns.HorarioDoCiclo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorarioDoCiclo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for HorasAEC, with 0 for null.
		''' </summary>
		<XmlAttribute("HorasAEC")> _
		Public Property HorasAEC() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasAEC)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.HorasAEC, value)
			End Set
		End Property

		''' <summary>
		''' Flag for HorasAEC, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorasAECHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.HorasAEC) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasAEC)
				If Not value Then
					SetColumnValue(Columns.HorasAEC, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasAEC, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for HorasCoadjuvacao, with 0 for null.
		''' </summary>
		<XmlAttribute("HorasCoadjuvacao")> _
		Public Property HorasCoadjuvacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasCoadjuvacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.HorasCoadjuvacao, value)
			End Set
		End Property

		''' <summary>
		''' Flag for HorasCoadjuvacao, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorasCoadjuvacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.HorasCoadjuvacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasCoadjuvacao)
				If Not value Then
					SetColumnValue(Columns.HorasCoadjuvacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasCoadjuvacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for HorasCEF, with 0 for null.
		''' </summary>
		<XmlAttribute("HorasCEF")> _
		Public Property HorasCEF() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasCEF)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.HorasCEF, value)
			End Set
		End Property

		''' <summary>
		''' Flag for HorasCEF, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorasCEFHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.HorasCEF) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasCEF)
				If Not value Then
					SetColumnValue(Columns.HorasCEF, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasCEF, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for HorasEFA, with 0 for null.
		''' </summary>
		<XmlAttribute("HorasEFA")> _
		Public Property HorasEFA() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasEFA)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.HorasEFA, value)
			End Set
		End Property

		''' <summary>
		''' Flag for HorasEFA, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorasEFAHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.HorasEFA) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasEFA)
				If Not value Then
					SetColumnValue(Columns.HorasEFA, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasEFA, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for HorasProfissional, with 0 for null.
		''' </summary>
		<XmlAttribute("HorasProfissional")> _
		Public Property HorasProfissional() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasProfissional)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.HorasProfissional, value)
			End Set
		End Property

		''' <summary>
		''' Flag for HorasProfissional, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorasProfissionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.HorasProfissional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasProfissional)
				If Not value Then
					SetColumnValue(Columns.HorasProfissional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasProfissional, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for HorasVocacional, with 0 for null.
		''' </summary>
		<XmlAttribute("HorasVocacional")> _
		Public Property HorasVocacional() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasVocacional)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.HorasVocacional, value)
			End Set
		End Property

		''' <summary>
		''' Flag for HorasVocacional, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorasVocacionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.HorasVocacional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasVocacional)
				If Not value Then
					SetColumnValue(Columns.HorasVocacional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasVocacional, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for HorasCQEP, with 0 for null.
		''' </summary>
		<XmlAttribute("HorasCQEP")> _
		Public Property HorasCQEP() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasCQEP)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.HorasCQEP, value)
			End Set
		End Property

		''' <summary>
		''' Flag for HorasCQEP, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorasCQEPHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.HorasCQEP) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasCQEP)
				If Not value Then
					SetColumnValue(Columns.HorasCQEP, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasCQEP, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for HorasPIEF, with 0 for null.
		''' </summary>
		<XmlAttribute("HorasPIEF")> _
		Public Property HorasPIEF() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasPIEF)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.HorasPIEF, value)
			End Set
		End Property

		''' <summary>
		''' Flag for HorasPIEF, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorasPIEFHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.HorasPIEF) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasPIEF)
				If Not value Then
					SetColumnValue(Columns.HorasPIEF, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasPIEF, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for "FK_QZPNovo", with 0 for null.
		''' </summary>
		<XmlAttribute("Fk_QZPNovo")> _
		Public Property Fk_QZPNovo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_QZPNovo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_QZPNovo, value)
			End Set
		End Property

		''' <summary>
		''' Flag for FK_QZPNovo. False writes null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_QZPNovoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_QZPNovo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_QZPNovo)
				If Not value Then
					SetColumnValue(Columns.Fk_QZPNovo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_QZPNovo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for Distrito, with 0 for null.
		''' </summary>
		<XmlAttribute("Distrito")> _
		Public Property Distrito() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Distrito)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Distrito, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Distrito, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property DistritoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Distrito) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Distrito)
				If Not value Then
					SetColumnValue(Columns.Distrito, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Distrito, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for Concelho, with 0 for null.
		''' </summary>
		<XmlAttribute("Concelho")> _
		Public Property Concelho() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Concelho)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Concelho, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Concelho, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property ConcelhoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Concelho) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Concelho)
				If Not value Then
					SetColumnValue(Columns.Concelho, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Concelho, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for Freguesia, with 0 for null.
		''' </summary>
		<XmlAttribute("Freguesia")> _
		Public Property Freguesia() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Freguesia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Freguesia, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Freguesia, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property FreguesiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Freguesia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Freguesia)
				If Not value Then
					SetColumnValue(Columns.Freguesia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Freguesia, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for DescricaoSituacao.
		''' </summary>
		<XmlAttribute("DescricaoSituacao")> _
		Public Property DescricaoSituacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoSituacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoSituacao, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for EscalaoReposicDefinitiva.
		''' </summary>
		<XmlAttribute("EscalaoReposicDefinitiva")> _
		Public Property EscalaoReposicDefinitiva() As String
			Get
				Return GetColumnValue(Of String)(Columns.EscalaoReposicDefinitiva)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoReposicDefinitiva, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for the column stored as "DECDEF".
		''' </summary>
		<XmlAttribute("Decdef")> _
		Public Property Decdef() As String
			Get
				Return GetColumnValue(Of String)(Columns.Decdef)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Decdef, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for Filiacao1.
		''' </summary>
		<XmlAttribute("Filiacao1")> _
		Public Property Filiacao1() As String
			Get
				Return GetColumnValue(Of String)(Columns.Filiacao1)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Filiacao1, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for Filiacao2.
		''' </summary>
		<XmlAttribute("Filiacao2")> _
		Public Property Filiacao2() As String
			Get
				Return GetColumnValue(Of String)(Columns.Filiacao2)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Filiacao2, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for DescricaoCessacaoFuncoes.
		''' </summary>
		<XmlAttribute("DescricaoCessacaoFuncoes")> _
		Public Property DescricaoCessacaoFuncoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoCessacaoFuncoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoCessacaoFuncoes, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for TipoRendimentoIRS.
		''' </summary>
		<XmlAttribute("TipoRendimentoIRS")> _
		Public Property TipoRendimentoIRS() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoRendimentoIRS)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoRendimentoIRS, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for ConjugueDeficiente.
		''' </summary>
		<XmlAttribute("ConjugueDeficiente")> _
		Public Property ConjugueDeficiente() As String
			Get
				Return GetColumnValue(Of String)(Columns.ConjugueDeficiente)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ConjugueDeficiente, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for RegCrim_Descricao.
		''' </summary>
		<XmlAttribute("RegCrim_Descricao")> _
		Public Property RegCrim_Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.RegCrim_Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.RegCrim_Descricao, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for Estagio_Instituicao.
		''' </summary>
		<XmlAttribute("Estagio_Instituicao")> _
		Public Property Estagio_Instituicao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Estagio_Instituicao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Estagio_Instituicao, value)
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for DataRemuneracaoTransitoria, with the 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("DataRemuneracaoTransitoria")> _
		Public Property DataRemuneracaoTransitoria() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRemuneracaoTransitoria)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataRemuneracaoTransitoria, value)
			End Set
		End Property

		''' <summary>
		''' Flag for DataRemuneracaoTransitoria, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataRemuneracaoTransitoriaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRemuneracaoTransitoria) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRemuneracaoTransitoria)
				If Not value Then
					SetColumnValue(Columns.DataRemuneracaoTransitoria, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataRemuneracaoTransitoria, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for "DATASAI", with the 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("Datasai")> _
		Public Property Datasai() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Datasai)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Datasai, value)
			End Set
		End Property

		''' <summary>
		''' Flag for DATASAI. True over a null stores the placeholder as a real value.
		''' </summary>
		<XmlIgnore()> _
		Public Property DatasaiHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Datasai) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Datasai)
				If Not value Then
					SetColumnValue(Columns.Datasai, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Datasai, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for Falecimento, with the 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("Falecimento")> _
		Public Property Falecimento() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Falecimento)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Falecimento, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Falecimento. Check it, not the date, to see whether a value was recorded.
		''' </summary>
		<XmlIgnore()> _
		Public Property FalecimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Falecimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Falecimento)
				If Not value Then
					SetColumnValue(Columns.Falecimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Falecimento, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for LimiteIdade, with the 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("LimiteIdade")> _
		Public Property LimiteIdade() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.LimiteIdade)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.LimiteIdade, value)
			End Set
		End Property

		''' <summary>
		''' Flag for LimiteIdade, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property LimiteIdadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.LimiteIdade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.LimiteIdade)
				If Not value Then
					SetColumnValue(Columns.LimiteIdade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LimiteIdade, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for AposentacaoData, with the 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("AposentacaoData")> _
		Public Property AposentacaoData() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.AposentacaoData)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.AposentacaoData, value)
			End Set
		End Property

		''' <summary>
		''' Flag for AposentacaoData, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property AposentacaoDataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.AposentacaoData) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.AposentacaoData)
				If Not value Then
					SetColumnValue(Columns.AposentacaoData, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AposentacaoData, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for Exoneracao, with the 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("Exoneracao")> _
		Public Property Exoneracao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Exoneracao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Exoneracao, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Exoneracao, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property ExoneracaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Exoneracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Exoneracao)
				If Not value Then
					SetColumnValue(Columns.Exoneracao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Exoneracao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Double wrapper for RemuneracaoTransitoria, with 0 for null.
		''' </summary>
		<XmlAttribute("RemuneracaoTransitoria")> _
		Public Property RemuneracaoTransitoria() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.RemuneracaoTransitoria)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.RemuneracaoTransitoria, value)
			End Set
		End Property

		''' <summary>
		''' Flag for RemuneracaoTransitoria. False stores null.
		''' </summary>
		<XmlIgnore()> _
		Public Property RemuneracaoTransitoriaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.RemuneracaoTransitoria) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.RemuneracaoTransitoria)
				If Not value Then
					SetColumnValue(Columns.RemuneracaoTransitoria, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RemuneracaoTransitoria, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for NumeroMecanografico.
		''' </summary>
		<XmlAttribute("NumeroMecanografico")> _
		Public Property NumeroMecanografico() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumeroMecanografico)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumeroMecanografico, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for TipoVencimentoMultimoeda.
		''' </summary>
		<XmlAttribute("TipoVencimentoMultimoeda")> _
		Public Property TipoVencimentoMultimoeda() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoVencimentoMultimoeda)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoVencimentoMultimoeda, value)
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper for IsentoIRS. A null reads as False, the same as not exempt.
		''' </summary>
		<XmlAttribute("IsentoIRS")> _
		Public Property IsentoIRS() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.IsentoIRS)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.IsentoIRS, value)
			End Set
		End Property

		''' <summary>
		''' Flag for IsentoIRS, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property IsentoIRSHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.IsentoIRS) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.IsentoIRS)
				If Not value Then
					SetColumnValue(Columns.IsentoIRS, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IsentoIRS, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for ProcessoTransferido.
		''' </summary>
		<XmlAttribute("ProcessoTransferido")> _
		Public Property ProcessoTransferido() As String
			Get
				Return GetColumnValue(Of String)(Columns.ProcessoTransferido)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ProcessoTransferido, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for ExoneracaoDR.
		''' </summary>
		<XmlAttribute("ExoneracaoDR")> _
		Public Property ExoneracaoDR() As String
			Get
				Return GetColumnValue(Of String)(Columns.ExoneracaoDR)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ExoneracaoDR, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for AposentacaoDR.
		''' </summary>
		<XmlAttribute("AposentacaoDR")> _
		Public Property AposentacaoDR() As String
			Get
				Return GetColumnValue(Of String)(Columns.AposentacaoDR)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AposentacaoDR, value)
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for DataParaProximaProgressao, with the 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("DataParaProximaProgressao")> _
		Public Property DataParaProximaProgressao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataParaProximaProgressao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataParaProximaProgressao, value)
			End Set
		End Property

		''' <summary>
		''' Flag for DataParaProximaProgressao, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataParaProximaProgressaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataParaProximaProgressao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataParaProximaProgressao)
				If Not value Then
					SetColumnValue(Columns.DataParaProximaProgressao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataParaProximaProgressao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for IdMotivoAlteracaoEntidadeOrigem, with 0 for null.
		''' </summary>
		<XmlAttribute("IdMotivoAlteracaoEntidadeOrigem")> _
		Public Property IdMotivoAlteracaoEntidadeOrigem() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdMotivoAlteracaoEntidadeOrigem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IdMotivoAlteracaoEntidadeOrigem, value)
			End Set
		End Property

		''' <summary>
		''' Flag for IdMotivoAlteracaoEntidadeOrigem, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property IdMotivoAlteracaoEntidadeOrigemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IdMotivoAlteracaoEntidadeOrigem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdMotivoAlteracaoEntidadeOrigem)
				If Not value Then
					SetColumnValue(Columns.IdMotivoAlteracaoEntidadeOrigem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IdMotivoAlteracaoEntidadeOrigem, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for IdMotivoEntradaEntidadeExercicioFuncoes, with 0 for null.
		''' </summary>
		<XmlAttribute("IdMotivoEntradaEntidadeExercicioFuncoes")> _
		Public Property IdMotivoEntradaEntidadeExercicioFuncoes() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdMotivoEntradaEntidadeExercicioFuncoes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IdMotivoEntradaEntidadeExercicioFuncoes, value)
			End Set
		End Property

		''' <summary>
		''' Flag for IdMotivoEntradaEntidadeExercicioFuncoes, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property IdMotivoEntradaEntidadeExercicioFuncoesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IdMotivoEntradaEntidadeExercicioFuncoes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdMotivoEntradaEntidadeExercicioFuncoes)
				If Not value Then
					SetColumnValue(Columns.IdMotivoEntradaEntidadeExercicioFuncoes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IdMotivoEntradaEntidadeExercicioFuncoes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for IdTipoMudancaSituacao, with 0 for null.
		''' </summary>
		<XmlAttribute("IdTipoMudancaSituacao")> _
		Public Property IdTipoMudancaSituacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdTipoMudancaSituacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IdTipoMudancaSituacao, value)
			End Set
		End Property

		''' <summary>
		''' Flag for IdTipoMudancaSituacao, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property IdTipoMudancaSituacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IdTipoMudancaSituacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdTipoMudancaSituacao)
				If Not value Then
					SetColumnValue(Columns.IdTipoMudancaSituacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IdTipoMudancaSituacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper for ValidadeTipoIdentNaoAplica, with False for null.
		''' </summary>
		<XmlAttribute("ValidadeTipoIdentNaoAplica")> _
		Public Property ValidadeTipoIdentNaoAplica() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ValidadeTipoIdentNaoAplica)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ValidadeTipoIdentNaoAplica, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ValidadeTipoIdentNaoAplica, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValidadeTipoIdentNaoAplicaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ValidadeTipoIdentNaoAplica) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ValidadeTipoIdentNaoAplica)
				If Not value Then
					SetColumnValue(Columns.ValidadeTipoIdentNaoAplica, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValidadeTipoIdentNaoAplica, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for the column stored as "ESCALAO".
		''' </summary>
		<XmlAttribute("Escalao")> _
		Public Property Escalao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Escalao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Escalao, value)
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for Provimento, with 0 for null.
		''' </summary>
		<XmlAttribute("Provimento")> _
		Public Property Provimento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Provimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Provimento, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Provimento, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property ProvimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Provimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Provimento)
				If Not value Then
					SetColumnValue(Columns.Provimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Provimento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for RemunTransitoriaIndice, with 0 for null.
		''' </summary>
		<XmlAttribute("RemunTransitoriaIndice")> _
		Public Property RemunTransitoriaIndice() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.RemunTransitoriaIndice)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.RemunTransitoriaIndice, value)
			End Set
		End Property

		''' <summary>
		''' Flag for RemunTransitoriaIndice, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property RemunTransitoriaIndiceHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.RemunTransitoriaIndice) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.RemunTransitoriaIndice)
				If Not value Then
					SetColumnValue(Columns.RemunTransitoriaIndice, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RemunTransitoriaIndice, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for RemunTransitoriaIntervalo, with 0 for null.
		''' </summary>
		<XmlAttribute("RemunTransitoriaIntervalo")> _
		Public Property RemunTransitoriaIntervalo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.RemunTransitoriaIntervalo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.RemunTransitoriaIntervalo, value)
			End Set
		End Property

		''' <summary>
		''' Flag for RemunTransitoriaIntervalo, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property RemunTransitoriaIntervaloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.RemunTransitoriaIntervalo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.RemunTransitoriaIntervalo)
				If Not value Then
					SetColumnValue(Columns.RemunTransitoriaIntervalo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RemunTransitoriaIntervalo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for VinculoEntidadeME.
		''' </summary>
		<XmlAttribute("VinculoEntidadeME")> _
		Public Property VinculoEntidadeME() As String
			Get
				Return GetColumnValue(Of String)(Columns.VinculoEntidadeME)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.VinculoEntidadeME, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for CentroCustos_Poc.
		''' </summary>
		<XmlAttribute("CentroCustos_Poc")> _
		Public Property CentroCustos_Poc() As String
			Get
				Return GetColumnValue(Of String)(Columns.CentroCustos_Poc)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CentroCustos_Poc, value)
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for DataReposicDefinitiva, with the 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("DataReposicDefinitiva")> _
		Public Property DataReposicDefinitiva() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataReposicDefinitiva)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataReposicDefinitiva, value)
			End Set
		End Property

		''' <summary>
		''' Flag for DataReposicDefinitiva, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataReposicDefinitivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataReposicDefinitiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataReposicDefinitiva)
				If Not value Then
					SetColumnValue(Columns.DataReposicDefinitiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataReposicDefinitiva, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for ObservacoesDoHorario.
		''' </summary>
		<XmlAttribute("ObservacoesDoHorario")> _
		Public Property ObservacoesDoHorario() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObservacoesDoHorario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObservacoesDoHorario, value)
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for TabelaOrigemIRS, with 0 for null.
		''' </summary>
		<XmlAttribute("TabelaOrigemIRS")> _
		Public Property TabelaOrigemIRS() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TabelaOrigemIRS)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TabelaOrigemIRS, value)
			End Set
		End Property

		''' <summary>
		''' Flag for TabelaOrigemIRS, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property TabelaOrigemIRSHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TabelaOrigemIRS) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TabelaOrigemIRS)
				If Not value Then
					SetColumnValue(Columns.TabelaOrigemIRS, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TabelaOrigemIRS, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for NumArquivo.
		''' </summary>
		<XmlAttribute("NumArquivo")> _
		Public Property NumArquivo() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumArquivo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumArquivo, value)
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for DataConcProf, with the 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("DataConcProf")> _
		Public Property DataConcProf() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConcProf)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataConcProf, value)
			End Set
		End Property

		''' <summary>
		''' Flag for DataConcProf, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataConcProfHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConcProf) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConcProf)
				If Not value Then
					SetColumnValue(Columns.DataConcProf, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataConcProf, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for GrauIncapacidade. A null reads as 0, which is also a plausible
		''' stored degree.
		''' </summary>
		<XmlAttribute("GrauIncapacidade")> _
		Public Property GrauIncapacidade() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.GrauIncapacidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.GrauIncapacidade, value)
			End Set
		End Property

		''' <summary>
		''' Flag for GrauIncapacidade. It separates an unrecorded value from a stored 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property GrauIncapacidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.GrauIncapacidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.GrauIncapacidade)
				If Not value Then
					SetColumnValue(Columns.GrauIncapacidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.GrauIncapacidade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for the column stored as "OBS".
		''' </summary>
		<XmlAttribute("Obs")> _
		Public Property Obs() As String
			Get
				Return GetColumnValue(Of String)(Columns.Obs)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Obs, value)
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper for IRSArt12A, with False for null.
		''' </summary>
		<XmlAttribute("IRSArt12A")> _
		Public Property IRSArt12A() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.IRSArt12A)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.IRSArt12A, value)
			End Set
		End Property

		''' <summary>
		''' Flag for IRSArt12A, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property IRSArt12AHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.IRSArt12A) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.IRSArt12A)
				If Not value Then
					SetColumnValue(Columns.IRSArt12A, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IRSArt12A, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper for ReduzTaxaCreditoHabit, with False for null.
		''' </summary>
		<XmlAttribute("ReduzTaxaCreditoHabit")> _
		Public Property ReduzTaxaCreditoHabit() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ReduzTaxaCreditoHabit)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ReduzTaxaCreditoHabit, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ReduzTaxaCreditoHabit, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property ReduzTaxaCreditoHabitHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ReduzTaxaCreditoHabit) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ReduzTaxaCreditoHabit)
				If Not value Then
					SetColumnValue(Columns.ReduzTaxaCreditoHabit, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ReduzTaxaCreditoHabit, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper for IRSJovem, with False for null.
		''' </summary>
		<XmlAttribute("IRSJovem")> _
		Public Property IRSJovem() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.IRSJovem)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.IRSJovem, value)
			End Set
		End Property

		''' <summary>
		''' Flag for IRSJovem, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property IRSJovemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.IRSJovem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.IRSJovem)
				If Not value Then
					SetColumnValue(Columns.IRSJovem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IRSJovem, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Double wrapper for IRSJovemReducao, with 0 for null.
		''' </summary>
		<XmlAttribute("IRSJovemReducao")> _
		Public Property IRSJovemReducao() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.IRSJovemReducao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.IRSJovemReducao, value)
			End Set
		End Property

		''' <summary>
		''' Flag for IRSJovemReducao, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property IRSJovemReducaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.IRSJovemReducao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.IRSJovemReducao)
				If Not value Then
					SetColumnValue(Columns.IRSJovemReducao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IRSJovemReducao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double wrapper for IRSAdicionalParcAbater, with 0 for null.
		''' </summary>
		<XmlAttribute("IRSAdicionalParcAbater")> _
		Public Property IRSAdicionalParcAbater() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.IRSAdicionalParcAbater)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.IRSAdicionalParcAbater, value)
			End Set
		End Property

		''' <summary>
		''' Flag for IRSAdicionalParcAbater, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property IRSAdicionalParcAbaterHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.IRSAdicionalParcAbater) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.IRSAdicionalParcAbater)
				If Not value Then
					SetColumnValue(Columns.IRSAdicionalParcAbater, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IRSAdicionalParcAbater, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper for DocenteContrAposAposent, with False for null.
		''' </summary>
		<XmlAttribute("DocenteContrAposAposent")> _
		Public Property DocenteContrAposAposent() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.DocenteContrAposAposent)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.DocenteContrAposAposent, value)
			End Set
		End Property

		''' <summary>
		''' Flag for DocenteContrAposAposent, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property DocenteContrAposAposentHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.DocenteContrAposAposent) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.DocenteContrAposAposent)
				If Not value Then
					SetColumnValue(Columns.DocenteContrAposAposent, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DocenteContrAposAposent, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Double wrapper for VencimentoBaseParaVencExtra, with 0 for null.
		''' </summary>
		<XmlAttribute("VencimentoBaseParaVencExtra")> _
		Public Property VencimentoBaseParaVencExtra() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBaseParaVencExtra)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.VencimentoBaseParaVencExtra, value)
			End Set
		End Property

		''' <summary>
		''' Flag for VencimentoBaseParaVencExtra, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property VencimentoBaseParaVencExtraHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBaseParaVencExtra) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.VencimentoBaseParaVencExtra)
				If Not value Then
					SetColumnValue(Columns.VencimentoBaseParaVencExtra, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.VencimentoBaseParaVencExtra, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for RegCrim_Emissao, with the 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("RegCrim_Emissao")> _
		Public Property RegCrim_Emissao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.RegCrim_Emissao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.RegCrim_Emissao, value)
			End Set
		End Property

		''' <summary>
		''' Flag for RegCrim_Emissao, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property RegCrim_EmissaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.RegCrim_Emissao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.RegCrim_Emissao)
				If Not value Then
					SetColumnValue(Columns.RegCrim_Emissao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RegCrim_Emissao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for RegCrim_Validade. A null validity reads as the 1900 placeholder,
		''' which sorts before any real date.
		''' </summary>
		<XmlAttribute("RegCrim_Validade")> _
		Public Property RegCrim_Validade() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.RegCrim_Validade)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.RegCrim_Validade, value)
			End Set
		End Property

		''' <summary>
		''' Flag for RegCrim_Validade. Check it before comparing the date.
		''' </summary>
		<XmlIgnore()> _
		Public Property RegCrim_ValidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.RegCrim_Validade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.RegCrim_Validade)
				If Not value Then
					SetColumnValue(Columns.RegCrim_Validade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RegCrim_Validade, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Double wrapper for Ts_NumDiasArt74, with 0 for null.
		''' </summary>
		<XmlAttribute("Ts_NumDiasArt74")> _
		Public Property Ts_NumDiasArt74() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ts_NumDiasArt74)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Ts_NumDiasArt74, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_NumDiasArt74, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_NumDiasArt74HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Ts_NumDiasArt74) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ts_NumDiasArt74)
				If Not value Then
					SetColumnValue(Columns.Ts_NumDiasArt74, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_NumDiasArt74, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for "ID_Arquivo", with 0 for null.
		''' </summary>
		<XmlAttribute("Id_Arquivo")> _
		Public Property Id_Arquivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Arquivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Arquivo, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ID_Arquivo, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_ArquivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Arquivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Arquivo)
				If Not value Then
					SetColumnValue(Columns.Id_Arquivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Arquivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper for ProfessorTitular, with False for null.
		''' </summary>
		<XmlAttribute("ProfessorTitular")> _
		Public Property ProfessorTitular() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ProfessorTitular)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ProfessorTitular, value)
			End Set
		End Property

		''' <summary>
		''' Flag for ProfessorTitular, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property ProfessorTitularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ProfessorTitular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ProfessorTitular)
				If Not value Then
					SetColumnValue(Columns.ProfessorTitular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ProfessorTitular, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for NumeroAnosPermEscalao, with 0 for null.
		''' </summary>
		<XmlAttribute("NumeroAnosPermEscalao")> _
		Public Property NumeroAnosPermEscalao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroAnosPermEscalao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroAnosPermEscalao, value)
			End Set
		End Property

		''' <summary>
		''' Flag for NumeroAnosPermEscalao, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroAnosPermEscalaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroAnosPermEscalao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroAnosPermEscalao)
				If Not value Then
					SetColumnValue(Columns.NumeroAnosPermEscalao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroAnosPermEscalao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper for RecebeDuodecimosSFN, with False for null.
		''' </summary>
		<XmlAttribute("RecebeDuodecimosSFN")> _
		Public Property RecebeDuodecimosSFN() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RecebeDuodecimosSFN)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RecebeDuodecimosSFN, value)
			End Set
		End Property

		''' <summary>
		''' Flag for RecebeDuodecimosSFN, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property RecebeDuodecimosSFNHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RecebeDuodecimosSFN) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RecebeDuodecimosSFN)
				If Not value Then
					SetColumnValue(Columns.RecebeDuodecimosSFN, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RecebeDuodecimosSFN, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper for RecebeSubFeriasMultimoeda, with False for null.
		''' </summary>
		<XmlAttribute("RecebeSubFeriasMultimoeda")> _
		Public Property RecebeSubFeriasMultimoeda() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RecebeSubFeriasMultimoeda)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RecebeSubFeriasMultimoeda, value)
			End Set
		End Property

		''' <summary>
		''' Flag for RecebeSubFeriasMultimoeda, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property RecebeSubFeriasMultimoedaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RecebeSubFeriasMultimoeda) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RecebeSubFeriasMultimoeda)
				If Not value Then
					SetColumnValue(Columns.RecebeSubFeriasMultimoeda, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RecebeSubFeriasMultimoeda, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper for RecebeSubNatalMultimoeda, with False for null.
		''' </summary>
		<XmlAttribute("RecebeSubNatalMultimoeda")> _
		Public Property RecebeSubNatalMultimoeda() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RecebeSubNatalMultimoeda)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RecebeSubNatalMultimoeda, value)
			End Set
		End Property

		''' <summary>
		''' Flag for RecebeSubNatalMultimoeda, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property RecebeSubNatalMultimoedaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RecebeSubNatalMultimoeda) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RecebeSubNatalMultimoeda)
				If Not value Then
					SetColumnValue(Columns.RecebeSubNatalMultimoeda, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RecebeSubNatalMultimoeda, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String passthrough for Ts_Prog1T_Indice. No numeric parsing happens here.
		''' </summary>
		<XmlAttribute("Ts_Prog1T_Indice")> _
		Public Property Ts_Prog1T_Indice() As String
			Get
				Return GetColumnValue(Of String)(Columns.Ts_Prog1T_Indice)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ts_Prog1T_Indice, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for Ts_Prog2T_Indice.
		''' </summary>
		<XmlAttribute("Ts_Prog2T_Indice")> _
		Public Property Ts_Prog2T_Indice() As String
			Get
				Return GetColumnValue(Of String)(Columns.Ts_Prog2T_Indice)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ts_Prog2T_Indice, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for Ts_Prog3T_Indice.
		''' </summary>
		<XmlAttribute("Ts_Prog3T_Indice")> _
		Public Property Ts_Prog3T_Indice() As String
			Get
				Return GetColumnValue(Of String)(Columns.Ts_Prog3T_Indice)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ts_Prog3T_Indice, value)
			End Set
		End Property

		''' <summary>
		''' String passthrough for Ts_Prog4T_Indice.
		''' </summary>
		<XmlAttribute("Ts_Prog4T_Indice")> _
		Public Property Ts_Prog4T_Indice() As String
			Get
				Return GetColumnValue(Of String)(Columns.Ts_Prog4T_Indice)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ts_Prog4T_Indice, value)
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for HorasLectivas, with 0 for null.
		''' </summary>
		<XmlAttribute("HorasLectivas")> _
		Public Property HorasLectivas() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasLectivas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.HorasLectivas, value)
			End Set
		End Property

		''' <summary>
		''' Flag for HorasLectivas, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorasLectivasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.HorasLectivas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasLectivas)
				If Not value Then
					SetColumnValue(Columns.HorasLectivas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasLectivas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for SegundoVinculo, with 0 for null.
		''' </summary>
		<XmlAttribute("SegundoVinculo")> _
		Public Property SegundoVinculo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SegundoVinculo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.SegundoVinculo, value)
			End Set
		End Property

		''' <summary>
		''' Flag for SegundoVinculo, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property SegundoVinculoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.SegundoVinculo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SegundoVinculo)
				If Not value Then
					SetColumnValue(Columns.SegundoVinculo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SegundoVinculo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double wrapper for Ts_CalculoCongelamento1P, with 0 for null.
		''' </summary>
		<XmlAttribute("Ts_CalculoCongelamento1P")> _
		Public Property Ts_CalculoCongelamento1P() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ts_CalculoCongelamento1P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Ts_CalculoCongelamento1P, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_CalculoCongelamento1P, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_CalculoCongelamento1PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Ts_CalculoCongelamento1P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ts_CalculoCongelamento1P)
				If Not value Then
					SetColumnValue(Columns.Ts_CalculoCongelamento1P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_CalculoCongelamento1P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double wrapper for Ts_CalculoCongelamento2P, with 0 for null.
		''' </summary>
		<XmlAttribute("Ts_CalculoCongelamento2P")> _
		Public Property Ts_CalculoCongelamento2P() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ts_CalculoCongelamento2P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Ts_CalculoCongelamento2P, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_CalculoCongelamento2P, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_CalculoCongelamento2PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Ts_CalculoCongelamento2P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Ts_CalculoCongelamento2P)
				If Not value Then
					SetColumnValue(Columns.Ts_CalculoCongelamento2P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_CalculoCongelamento2P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper for Ts_BeneficiaDL74, with False for null.
		''' </summary>
		<XmlAttribute("Ts_BeneficiaDL74")> _
		Public Property Ts_BeneficiaDL74() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ts_BeneficiaDL74)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Ts_BeneficiaDL74, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_BeneficiaDL74, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_BeneficiaDL74HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Ts_BeneficiaDL74) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ts_BeneficiaDL74)
				If Not value Then
					SetColumnValue(Columns.Ts_BeneficiaDL74, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_BeneficiaDL74, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper for Ts_FormacaoB18002577F, with False for null.
		''' </summary>
		<XmlAttribute("Ts_FormacaoB18002577F")> _
		Public Property Ts_FormacaoB18002577F() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ts_FormacaoB18002577F)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Ts_FormacaoB18002577F, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_FormacaoB18002577F, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_FormacaoB18002577FHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Ts_FormacaoB18002577F) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ts_FormacaoB18002577F)
				If Not value Then
					SetColumnValue(Columns.Ts_FormacaoB18002577F, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_FormacaoB18002577F, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean wrapper for Ts_CumpreModuloArt37ECD, with False for null.
		''' </summary>
		<XmlAttribute("Ts_CumpreModuloArt37ECD")> _
		Public Property Ts_CumpreModuloArt37ECD() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ts_CumpreModuloArt37ECD)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Ts_CumpreModuloArt37ECD, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_CumpreModuloArt37ECD, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_CumpreModuloArt37ECDHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Ts_CumpreModuloArt37ECD) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ts_CumpreModuloArt37ECD)
				If Not value Then
					SetColumnValue(Columns.Ts_CumpreModuloArt37ECD, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_CumpreModuloArt37ECD, False)
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for Ts_DataB18002577F, with the 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("Ts_DataB18002577F")> _
		Public Property Ts_DataB18002577F() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Ts_DataB18002577F)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Ts_DataB18002577F, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_DataB18002577F, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_DataB18002577FHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Ts_DataB18002577F) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Ts_DataB18002577F)
				If Not value Then
					SetColumnValue(Columns.Ts_DataB18002577F, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_DataB18002577F, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for Ts_Prog1T_Data, with the 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("Ts_Prog1T_Data")> _
		Public Property Ts_Prog1T_Data() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Ts_Prog1T_Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Ts_Prog1T_Data, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_Prog1T_Data, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_Prog1T_DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Ts_Prog1T_Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Ts_Prog1T_Data)
				If Not value Then
					SetColumnValue(Columns.Ts_Prog1T_Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_Prog1T_Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for Ts_Prog1T_Dias, with 0 for null.
		''' </summary>
		<XmlAttribute("Ts_Prog1T_Dias")> _
		Public Property Ts_Prog1T_Dias() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ts_Prog1T_Dias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ts_Prog1T_Dias, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_Prog1T_Dias, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_Prog1T_DiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ts_Prog1T_Dias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ts_Prog1T_Dias)
				If Not value Then
					SetColumnValue(Columns.Ts_Prog1T_Dias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_Prog1T_Dias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for Ts_Prog2T_Data, with the 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("Ts_Prog2T_Data")> _
		Public Property Ts_Prog2T_Data() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Ts_Prog2T_Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Ts_Prog2T_Data, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_Prog2T_Data, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_Prog2T_DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Ts_Prog2T_Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Ts_Prog2T_Data)
				If Not value Then
					SetColumnValue(Columns.Ts_Prog2T_Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_Prog2T_Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for Ts_Prog2T_Dias, with 0 for null.
		''' </summary>
		<XmlAttribute("Ts_Prog2T_Dias")> _
		Public Property Ts_Prog2T_Dias() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ts_Prog2T_Dias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ts_Prog2T_Dias, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_Prog2T_Dias, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_Prog2T_DiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ts_Prog2T_Dias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ts_Prog2T_Dias)
				If Not value Then
					SetColumnValue(Columns.Ts_Prog2T_Dias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_Prog2T_Dias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for Ts_Prog3T_Data, with the 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("Ts_Prog3T_Data")> _
		Public Property Ts_Prog3T_Data() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Ts_Prog3T_Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Ts_Prog3T_Data, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_Prog3T_Data, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_Prog3T_DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Ts_Prog3T_Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Ts_Prog3T_Data)
				If Not value Then
					SetColumnValue(Columns.Ts_Prog3T_Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_Prog3T_Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for Ts_Prog3T_Dias, with 0 for null.
		''' </summary>
		<XmlAttribute("Ts_Prog3T_Dias")> _
		Public Property Ts_Prog3T_Dias() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ts_Prog3T_Dias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ts_Prog3T_Dias, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_Prog3T_Dias, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_Prog3T_DiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ts_Prog3T_Dias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ts_Prog3T_Dias)
				If Not value Then
					SetColumnValue(Columns.Ts_Prog3T_Dias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_Prog3T_Dias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' DateTime wrapper for Ts_Prog4T_Data, with the 1900 placeholder for null.
		''' </summary>
		<XmlAttribute("Ts_Prog4T_Data")> _
		Public Property Ts_Prog4T_Data() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Ts_Prog4T_Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Ts_Prog4T_Data, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_Prog4T_Data, following the three-way rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_Prog4T_DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Ts_Prog4T_Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Ts_Prog4T_Data)
				If Not value Then
					SetColumnValue(Columns.Ts_Prog4T_Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_Prog4T_Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Integer wrapper for Ts_Prog4T_Dias, the last column, with 0 for null.
		''' </summary>
		<XmlAttribute("Ts_Prog4T_Dias")> _
		Public Property Ts_Prog4T_Dias() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ts_Prog4T_Dias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ts_Prog4T_Dias, value)
			End Set
		End Property

		''' <summary>
		''' Flag for Ts_Prog4T_Dias. Like every HasValue flag it is excluded from XML, so null does
		''' not survive serialisation.
		''' </summary>
		<XmlIgnore()> _
		Public Property Ts_Prog4T_DiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ts_Prog4T_Dias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ts_Prog4T_Dias)
				If Not value Then
					SetColumnValue(Columns.Ts_Prog4T_Dias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ts_Prog4T_Dias, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed accessors return the schema's TableColumn objects by position, not by name. Each
		''' index must equal that column's order of Add in GetTableSchema; here 0 is PK_Pessoal.
		''' Going through Schema triggers the lazy build on first use.
		''' </summary>
		Public Shared ReadOnly Property Pk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 is the NOME column, the second one added.
		''' </summary>
		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 is DOCENTE.
		''' </summary>
		Public Shared ReadOnly Property DocenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is NUMPROC.
		''' </summary>
		Public Shared ReadOnly Property NumprocColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is Deleted.
		''' </summary>
		Public Shared ReadOnly Property DeletedColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 is Activo.
		''' </summary>
		Public Shared ReadOnly Property ActivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 is CF.
		''' </summary>
		Public Shared ReadOnly Property CfColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 is EmailInstitucional.
		''' </summary>
		Public Shared ReadOnly Property EmailInstitucionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 is EMAIL.
		''' </summary>
		Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 is ID_Categoria.
		''' </summary>
		Public Shared ReadOnly Property Id_CategoriaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10 is DataCessacaoFuncao.
		''' </summary>
		Public Shared ReadOnly Property DataCessacaoFuncaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Index 11 is FK_TabelaUtilizadores.
		''' </summary>
		Public Shared ReadOnly Property Fk_TabelaUtilizadoresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Index 12 is GR.
		''' </summary>
		Public Shared ReadOnly Property GrColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13 is Escola.
		''' </summary>
		Public Shared ReadOnly Property EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Index 14 is AbonadoNestaEscola.
		''' </summary>
		Public Shared ReadOnly Property AbonadoNestaEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		''' <summary>
		''' Index 15 is Vinculo.
		''' </summary>
		Public Shared ReadOnly Property VinculoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		''' <summary>
		''' Index 16 is NumeroIdentificacao.
		''' </summary>
		Public Shared ReadOnly Property NumeroIdentificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		''' <summary>
		''' Index 17 is TAXAIRS.
		''' </summary>
		Public Shared ReadOnly Property TaxairsColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		''' <summary>
		''' Index 18 is ID_CodPostal.
		''' </summary>
		Public Shared ReadOnly Property Id_CodPostalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		''' <summary>
		''' Index 19 is DATA_NAS.
		''' </summary>
		Public Shared ReadOnly Property Data_NasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		''' <summary>
		''' Index 20 is DATA_VAL.
		''' </summary>
		Public Shared ReadOnly Property Data_ValColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		''' <summary>
		''' Index 21 is NIB.
		''' </summary>
		Public Shared ReadOnly Property NibColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		''' <summary>
		''' Index 22 is ID_EstadoCivil.
		''' </summary>
		Public Shared ReadOnly Property Id_EstadoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		''' <summary>
		''' Index 23 is Iban.
		''' </summary>
		Public Shared ReadOnly Property IbanColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		''' <summary>
		''' Index 24 is NUMFIL.
		''' </summary>
		Public Shared ReadOnly Property NumfilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		''' <summary>
		''' Index 25 is NUMTIT.
		''' </summary>
		Public Shared ReadOnly Property NumtitColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		''' <summary>
		''' Index 26 is NFILDEF.
		''' </summary>
		Public Shared ReadOnly Property NfildefColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		''' <summary>
		''' Index 27 is EntidadePatronalSS.
		''' </summary>
		Public Shared ReadOnly Property EntidadePatronalSSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		''' <summary>
		''' Index 28 is MORADA.
		''' </summary>
		Public Shared ReadOnly Property MoradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		''' <summary>
		''' Index 29 is FK_TipoIdentificacao.
		''' </summary>
		Public Shared ReadOnly Property Fk_TipoIdentificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		''' <summary>
		''' Index 30 is Swift_Bic.
		''' </summary>
		Public Shared ReadOnly Property Swift_BicColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		''' <summary>
		''' Index 31 is Iban_MultiMoeda.
		''' </summary>
		Public Shared ReadOnly Property Iban_MultiMoedaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(31)
			End Get
		End Property

		''' <summary>
		''' Index 32 is Swift_Bic_MultiMoeda.
		''' </summary>
		Public Shared ReadOnly Property Swift_Bic_MultiMoedaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(32)
			End Get
		End Property

		''' <summary>
		''' Index 33 is Nacionalidade.
		''' </summary>
		Public Shared ReadOnly Property NacionalidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(33)
			End Get
		End Property

		''' <summary>
		''' Index 34 is TELEF.
		''' </summary>
		Public Shared ReadOnly Property TelefColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(34)
			End Get
		End Property

		''' <summary>
		''' Index 35 is TelemovelInstitucional.
		''' </summary>
		Public Shared ReadOnly Property TelemovelInstitucionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(35)
			End Get
		End Property

		''' <summary>
		''' Index 36 is ID_FuncResponsavel.
		''' </summary>
		Public Shared ReadOnly Property Id_FuncResponsavelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(36)
			End Get
		End Property

		''' <summary>
		''' Index 37 is EntidadePatronalCGA.
		''' </summary>
		Public Shared ReadOnly Property EntidadePatronalCGAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(37)
			End Get
		End Property

		''' <summary>
		''' Index 38 is DataEntradaEscola.
		''' </summary>
		Public Shared ReadOnly Property DataEntradaEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(38)
			End Get
		End Property

		''' <summary>
		''' Index 39 is FK_FuncionarioResponsavelVenc.
		''' </summary>
		Public Shared ReadOnly Property Fk_FuncionarioResponsavelVencColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(39)
			End Get
		End Property

		''' <summary>
		''' Index 40 is Situacao.
		''' </summary>
		Public Shared ReadOnly Property SituacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(40)
			End Get
		End Property

		''' <summary>
		''' Index 41 is ExportaDadosSIGA.
		''' </summary>
		Public Shared ReadOnly Property ExportaDadosSIGAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(41)
			End Get
		End Property

		''' <summary>
		''' Index 42 is DATAINIC.
		''' </summary>
		Public Shared ReadOnly Property DatainicColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(42)
			End Get
		End Property

		''' <summary>
		''' Index 43 is INDICE.
		''' </summary>
		Public Shared ReadOnly Property IndiceColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(43)
			End Get
		End Property

		''' <summary>
		''' Index 44 is Sexo.
		''' </summary>
		Public Shared ReadOnly Property SexoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(44)
			End Get
		End Property

		''' <summary>
		''' Index 45 is ExportarParaIGEFE.
		''' </summary>
		Public Shared ReadOnly Property ExportarParaIGEFEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(45)
			End Get
		End Property

		''' <summary>
		''' Index 46 is ExportarParaMunicipio.
		''' </summary>
		Public Shared ReadOnly Property ExportarParaMunicipioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(46)
			End Get
		End Property

		''' <summary>
		''' Index 47 is CodProvimentoME.
		''' </summary>
		Public Shared ReadOnly Property CodProvimentoMEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(47)
			End Get
		End Property

		''' <summary>
		''' Index 48 is NumeroBeneficiarioSistSaude.
		''' </summary>
		Public Shared ReadOnly Property NumeroBeneficiarioSistSaudeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(48)
			End Get
		End Property

		''' <summary>
		''' Index 49 is Telemovel.
		''' </summary>
		Public Shared ReadOnly Property TelemovelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(49)
			End Get
		End Property

		''' <summary>
		''' Index 50 is Ts_NumDias1P.
		''' </summary>
		Public Shared ReadOnly Property Ts_NumDias1PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(50)
			End Get
		End Property

		''' <summary>
		''' Index 51 is Ts_NumDias2P.
		''' </summary>
		Public Shared ReadOnly Property Ts_NumDias2PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(51)
			End Get
		End Property

		''' <summary>
		''' Index 52 is Ts_NumDiasTrans.
		''' </summary>
		Public Shared ReadOnly Property Ts_NumDiasTransColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(52)
			End Get
		End Property

		''' <summary>
		''' Index 53 is NumeroSSDescontaCGA.
		''' </summary>
		Public Shared ReadOnly Property NumeroSSDescontaCGAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(53)
			End Get
		End Property

		''' <summary>
		''' Index 54 is MyBrivozaID.
		''' </summary>
		Public Shared ReadOnly Property MyBrivozaIDColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(54)
			End Get
		End Property

		''' <summary>
		''' Index 55 is ModifiedOn.
		''' </summary>
		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(55)
			End Get
		End Property

		''' <summary>
		''' Index 56 is DATA_EMI.
		''' </summary>
		Public Shared ReadOnly Property Data_EmiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(56)
			End Get
		End Property

		''' <summary>
		''' Index 57 is CreatedOn.
		''' </summary>
		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(57)
			End Get
		End Property

		''' <summary>
		''' Index 58 is CodMEGrupoDocenciaMusica.
		''' </summary>
		Public Shared ReadOnly Property CodMEGrupoDocenciaMusicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(58)
			End Get
		End Property

		''' <summary>
		''' Index 59 is CodMEGrupoDocenciaDanca.
		''' </summary>
		Public Shared ReadOnly Property CodMEGrupoDocenciaDancaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(59)
			End Get
		End Property

		''' <summary>
		''' Index 60 is NumeroFuncionarioMunicipio.
		''' </summary>
		Public Shared ReadOnly Property NumeroFuncionarioMunicipioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(60)
			End Get
		End Property

		''' <summary>
		''' Index 61 is Nif_MultiMoeda.
		''' </summary>
		Public Shared ReadOnly Property Nif_MultiMoedaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(61)
			End Get
		End Property

		''' <summary>
		''' Index 62 is EscolaExerceAgrupamento.
		''' </summary>
		Public Shared ReadOnly Property EscolaExerceAgrupamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(62)
			End Get
		End Property

		''' <summary>
		''' Index 63 is Ts_DiasRemanConcReposicao.
		''' </summary>
		Public Shared ReadOnly Property Ts_DiasRemanConcReposicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(63)
			End Get
		End Property

		''' <summary>
		''' Index 64 is Ts_DiasNaoUtilDescong.
		''' </summary>
		Public Shared ReadOnly Property Ts_DiasNaoUtilDescongColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(64)
			End Get
		End Property

		''' <summary>
		''' Index 65 is Ts_DiasEmListaProg57Esc.
		''' </summary>
		Public Shared ReadOnly Property Ts_DiasEmListaProg57EscColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(65)
			End Get
		End Property

		''' <summary>
		''' Index 66 is DataIngressoCarreira.
		''' </summary>
		Public Shared ReadOnly Property DataIngressoCarreiraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(66)
			End Get
		End Property

		''' <summary>
		''' Index 67 is DescontaSS.
		''' </summary>
		Public Shared ReadOnly Property DescontaSSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(67)
			End Get
		End Property

		''' <summary>
		''' Index 68 is CreatedBy.
		''' </summary>
		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(68)
			End Get
		End Property

		''' <summary>
		''' Index 69 is ModifiedBy.
		''' </summary>
		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(69)
			End Get
		End Property

		''' <summary>
		''' Index 70 is FK_MotivoCessacaoFuncao.
		''' </summary>
		Public Shared ReadOnly Property Fk_MotivoCessacaoFuncaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(70)
			End Get
		End Property

		''' <summary>
		''' Index 71 is InicioContrato.
		''' </summary>
		Public Shared ReadOnly Property InicioContratoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(71)
			End Get
		End Property

		''' <summary>
		''' Index 72 is TermoContrato.
		''' </summary>
		Public Shared ReadOnly Property TermoContratoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(72)
			End Get
		End Property

		''' <summary>
		''' Index 73 is SubstituicaoTemporaria.
		''' </summary>
		Public Shared ReadOnly Property SubstituicaoTemporariaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(73)
			End Get
		End Property

		''' <summary>
		''' Index 74 is Acumulacao.
		''' </summary>
		Public Shared ReadOnly Property AcumulacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(74)
			End Get
		End Property

		''' <summary>
		''' Index 75 is ApoioPre, the first of the twenty Int32 columns that run to index 94.
		''' </summary>
		Public Shared ReadOnly Property ApoioPreColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(75)
			End Get
		End Property

		''' <summary>
		''' Index 76 is Apoio1Ciclo.
		''' </summary>
		Public Shared ReadOnly Property Apoio1CicloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(76)
			End Get
		End Property

		''' <summary>
		''' Index 77 is Apoio2Ciclo.
		''' </summary>
		Public Shared ReadOnly Property Apoio2CicloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(77)
			End Get
		End Property

		''' <summary>
		''' Index 78 is Apoio3Ciclo.
		''' </summary>
		Public Shared ReadOnly Property Apoio3CicloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(78)
			End Get
		End Property

		''' <summary>
		''' Index 79 is ApoioSec.
		''' </summary>
		Public Shared ReadOnly Property ApoioSecColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(79)
			End Get
		End Property

		''' <summary>
		''' Index 80 is CLPre.
		''' </summary>
		Public Shared ReadOnly Property CLPreColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(80)
			End Get
		End Property

		''' <summary>
		''' Index 81 is CL1Ciclo.
		''' </summary>
		Public Shared ReadOnly Property CL1CicloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(81)
			End Get
		End Property

		''' <summary>
		''' Index 82 is CL2Ciclo.
		''' </summary>
		Public Shared ReadOnly Property CL2CicloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(82)
			End Get
		End Property

		''' <summary>
		''' Index 83 is CL3Ciclo.
		''' </summary>
		Public Shared ReadOnly Property CL3CicloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(83)
			End Get
		End Property

		''' <summary>
		''' Index 84 is CLSec.
		''' </summary>
		Public Shared ReadOnly Property CLSecColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(84)
			End Get
		End Property

		''' <summary>
		''' Index 85 is HorasNLectivas.
		''' </summary>
		Public Shared ReadOnly Property HorasNLectivasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(85)
			End Get
		End Property

		''' <summary>
		''' Index 86 is HorarioDoCiclo.
		''' </summary>
		Public Shared ReadOnly Property HorarioDoCicloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(86)
			End Get
		End Property

		''' <summary>
		''' Index 87 is HorasAEC.
		''' </summary>
		Public Shared ReadOnly Property HorasAECColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(87)
			End Get
		End Property

		''' <summary>
		''' Index 88 is HorasCoadjuvacao.
		''' </summary>
		Public Shared ReadOnly Property HorasCoadjuvacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(88)
			End Get
		End Property

		''' <summary>
		''' Index 89 is HorasCEF.
		''' </summary>
		Public Shared ReadOnly Property HorasCEFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(89)
			End Get
		End Property

		''' <summary>
		''' Index 90 is HorasEFA.
		''' </summary>
		Public Shared ReadOnly Property HorasEFAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(90)
			End Get
		End Property

		''' <summary>
		''' Index 91 is HorasProfissional.
		''' </summary>
		Public Shared ReadOnly Property HorasProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(91)
			End Get
		End Property

		''' <summary>
		''' Index 92 is HorasVocacional.
		''' </summary>
		Public Shared ReadOnly Property HorasVocacionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(92)
			End Get
		End Property

		''' <summary>
		''' Index 93 is HorasCQEP.
		''' </summary>
		Public Shared ReadOnly Property HorasCQEPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(93)
			End Get
		End Property

		''' <summary>
		''' Index 94 is HorasPIEF, the end of the Int32 run.
		''' </summary>
		Public Shared ReadOnly Property HorasPIEFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(94)
			End Get
		End Property

		''' <summary>
		''' Index 95 is FK_QZPNovo.
		''' </summary>
		Public Shared ReadOnly Property Fk_QZPNovoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(95)
			End Get
		End Property

		''' <summary>
		''' Index 96 is Distrito.
		''' </summary>
		Public Shared ReadOnly Property DistritoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(96)
			End Get
		End Property

		''' <summary>
		''' Index 97 is Concelho.
		''' </summary>
		Public Shared ReadOnly Property ConcelhoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(97)
			End Get
		End Property

		''' <summary>
		''' Index 98 is Freguesia.
		''' </summary>
		Public Shared ReadOnly Property FreguesiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(98)
			End Get
		End Property

		''' <summary>
		''' Index 99 is DescricaoSituacao.
		''' </summary>
		Public Shared ReadOnly Property DescricaoSituacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(99)
			End Get
		End Property

		''' <summary>
		''' Index 100 is EscalaoReposicDefinitiva.
		''' </summary>
		Public Shared ReadOnly Property EscalaoReposicDefinitivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(100)
			End Get
		End Property

		''' <summary>
		''' Index 101 is DECDEF.
		''' </summary>
		Public Shared ReadOnly Property DecdefColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(101)
			End Get
		End Property

		''' <summary>
		''' Index 102 is Filiacao1.
		''' </summary>
		Public Shared ReadOnly Property Filiacao1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(102)
			End Get
		End Property

		''' <summary>
		''' Index 103 is Filiacao2.
		''' </summary>
		Public Shared ReadOnly Property Filiacao2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(103)
			End Get
		End Property

		''' <summary>
		''' Index 104 is DescricaoCessacaoFuncoes.
		''' </summary>
		Public Shared ReadOnly Property DescricaoCessacaoFuncoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(104)
			End Get
		End Property

		''' <summary>
		''' Index 105 is TipoRendimentoIRS.
		''' </summary>
		Public Shared ReadOnly Property TipoRendimentoIRSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(105)
			End Get
		End Property

		''' <summary>
		''' Index 106 is ConjugueDeficiente.
		''' </summary>
		Public Shared ReadOnly Property ConjugueDeficienteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(106)
			End Get
		End Property

		''' <summary>
		''' Index 107 is RegCrim_Descricao.
		''' </summary>
		Public Shared ReadOnly Property RegCrim_DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(107)
			End Get
		End Property

		''' <summary>
		''' Index 108 is Estagio_Instituicao.
		''' </summary>
		Public Shared ReadOnly Property Estagio_InstituicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(108)
			End Get
		End Property

		''' <summary>
		''' Index 109 is DataRemuneracaoTransitoria.
		''' </summary>
		Public Shared ReadOnly Property DataRemuneracaoTransitoriaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(109)
			End Get
		End Property

		''' <summary>
		''' Index 110 is DATASAI.
		''' </summary>
		Public Shared ReadOnly Property DatasaiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(110)
			End Get
		End Property

		''' <summary>
		''' Index 111 is Falecimento.
		''' </summary>
		Public Shared ReadOnly Property FalecimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(111)
			End Get
		End Property

		''' <summary>
		''' Index 112 is LimiteIdade.
		''' </summary>
		Public Shared ReadOnly Property LimiteIdadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(112)
			End Get
		End Property

		''' <summary>
		''' Index 113 is AposentacaoData.
		''' </summary>
		Public Shared ReadOnly Property AposentacaoDataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(113)
			End Get
		End Property

		''' <summary>
		''' Index 114 is Exoneracao.
		''' </summary>
		Public Shared ReadOnly Property ExoneracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(114)
			End Get
		End Property

		''' <summary>
		''' Index 115 is RemuneracaoTransitoria.
		''' </summary>
		Public Shared ReadOnly Property RemuneracaoTransitoriaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(115)
			End Get
		End Property

		''' <summary>
		''' Index 116 is NumeroMecanografico.
		''' </summary>
		Public Shared ReadOnly Property NumeroMecanograficoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(116)
			End Get
		End Property

		''' <summary>
		''' Index 117 is TipoVencimentoMultimoeda.
		''' </summary>
		Public Shared ReadOnly Property TipoVencimentoMultimoedaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(117)
			End Get
		End Property

		''' <summary>
		''' Index 118 is IsentoIRS.
		''' </summary>
		Public Shared ReadOnly Property IsentoIRSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(118)
			End Get
		End Property

		''' <summary>
		''' Index 119 is ProcessoTransferido.
		''' </summary>
		Public Shared ReadOnly Property ProcessoTransferidoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(119)
			End Get
		End Property

		''' <summary>
		''' Index 120 is ExoneracaoDR.
		''' </summary>
		Public Shared ReadOnly Property ExoneracaoDRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(120)
			End Get
		End Property

		''' <summary>
		''' Index 121 is AposentacaoDR.
		''' </summary>
		Public Shared ReadOnly Property AposentacaoDRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(121)
			End Get
		End Property

		''' <summary>
		''' Index 122 is DataParaProximaProgressao.
		''' </summary>
		Public Shared ReadOnly Property DataParaProximaProgressaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(122)
			End Get
		End Property

		''' <summary>
		''' Index 123 is IdMotivoAlteracaoEntidadeOrigem.
		''' </summary>
		Public Shared ReadOnly Property IdMotivoAlteracaoEntidadeOrigemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(123)
			End Get
		End Property

		''' <summary>
		''' Index 124 is IdMotivoEntradaEntidadeExercicioFuncoes.
		''' </summary>
		Public Shared ReadOnly Property IdMotivoEntradaEntidadeExercicioFuncoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(124)
			End Get
		End Property

		''' <summary>
		''' Index 125 is IdTipoMudancaSituacao.
		''' </summary>
		Public Shared ReadOnly Property IdTipoMudancaSituacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(125)
			End Get
		End Property

		''' <summary>
		''' Index 126 is ValidadeTipoIdentNaoAplica.
		''' </summary>
		Public Shared ReadOnly Property ValidadeTipoIdentNaoAplicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(126)
			End Get
		End Property

		''' <summary>
		''' Index 127 is ESCALAO.
		''' </summary>
		Public Shared ReadOnly Property EscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(127)
			End Get
		End Property

		''' <summary>
		''' Index 128 is Provimento.
		''' </summary>
		Public Shared ReadOnly Property ProvimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(128)
			End Get
		End Property

		''' <summary>
		''' Index 129 is RemunTransitoriaIndice.
		''' </summary>
		Public Shared ReadOnly Property RemunTransitoriaIndiceColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(129)
			End Get
		End Property

		''' <summary>
		''' Index 130 is RemunTransitoriaIntervalo.
		''' </summary>
		Public Shared ReadOnly Property RemunTransitoriaIntervaloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(130)
			End Get
		End Property

		''' <summary>
		''' Index 131 is VinculoEntidadeME.
		''' </summary>
		Public Shared ReadOnly Property VinculoEntidadeMEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(131)
			End Get
		End Property

		''' <summary>
		''' Index 132 is CentroCustos_Poc.
		''' </summary>
		Public Shared ReadOnly Property CentroCustos_PocColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(132)
			End Get
		End Property

		''' <summary>
		''' Index 133 is DataReposicDefinitiva.
		''' </summary>
		Public Shared ReadOnly Property DataReposicDefinitivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(133)
			End Get
		End Property

		''' <summary>
		''' Index 134 is ObservacoesDoHorario.
		''' </summary>
		Public Shared ReadOnly Property ObservacoesDoHorarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(134)
			End Get
		End Property

		''' <summary>
		''' Index 135 is TabelaOrigemIRS.
		''' </summary>
		Public Shared ReadOnly Property TabelaOrigemIRSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(135)
			End Get
		End Property

		''' <summary>
		''' Index 136 is NumArquivo.
		''' </summary>
		Public Shared ReadOnly Property NumArquivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(136)
			End Get
		End Property

		''' <summary>
		''' Index 137 is DataConcProf.
		''' </summary>
		Public Shared ReadOnly Property DataConcProfColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(137)
			End Get
		End Property

		''' <summary>
		''' Index 138 is GrauIncapacidade.
		''' </summary>
		Public Shared ReadOnly Property GrauIncapacidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(138)
			End Get
		End Property

		''' <summary>
		''' Index 139 is OBS.
		''' </summary>
		Public Shared ReadOnly Property ObsColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(139)
			End Get
		End Property

		''' <summary>
		''' Index 140 is IRSArt12A.
		''' </summary>
		Public Shared ReadOnly Property IRSArt12AColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(140)
			End Get
		End Property

		''' <summary>
		''' Index 141 is ReduzTaxaCreditoHabit.
		''' </summary>
		Public Shared ReadOnly Property ReduzTaxaCreditoHabitColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(141)
			End Get
		End Property

		''' <summary>
		''' Index 142 is IRSJovem.
		''' </summary>
		Public Shared ReadOnly Property IRSJovemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(142)
			End Get
		End Property

		''' <summary>
		''' Index 143 is IRSJovemReducao.
		''' </summary>
		Public Shared ReadOnly Property IRSJovemReducaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(143)
			End Get
		End Property

		''' <summary>
		''' Index 144 is IRSAdicionalParcAbater.
		''' </summary>
		Public Shared ReadOnly Property IRSAdicionalParcAbaterColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(144)
			End Get
		End Property

		''' <summary>
		''' Index 145 is DocenteContrAposAposent.
		''' </summary>
		Public Shared ReadOnly Property DocenteContrAposAposentColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(145)
			End Get
		End Property

		''' <summary>
		''' Index 146 is VencimentoBaseParaVencExtra.
		''' </summary>
		Public Shared ReadOnly Property VencimentoBaseParaVencExtraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(146)
			End Get
		End Property

		''' <summary>
		''' Index 147 is RegCrim_Emissao.
		''' </summary>
		Public Shared ReadOnly Property RegCrim_EmissaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(147)
			End Get
		End Property

		''' <summary>
		''' Index 148 is RegCrim_Validade.
		''' </summary>
		Public Shared ReadOnly Property RegCrim_ValidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(148)
			End Get
		End Property

		''' <summary>
		''' Index 149 is Ts_NumDiasArt74.
		''' </summary>
		Public Shared ReadOnly Property Ts_NumDiasArt74Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(149)
			End Get
		End Property

		''' <summary>
		''' Index 150 is ID_Arquivo.
		''' </summary>
		Public Shared ReadOnly Property Id_ArquivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(150)
			End Get
		End Property

		''' <summary>
		''' Index 151 is ProfessorTitular.
		''' </summary>
		Public Shared ReadOnly Property ProfessorTitularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(151)
			End Get
		End Property

		''' <summary>
		''' Index 152 is NumeroAnosPermEscalao.
		''' </summary>
		Public Shared ReadOnly Property NumeroAnosPermEscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(152)
			End Get
		End Property

		''' <summary>
		''' Index 153 is RecebeDuodecimosSFN.
		''' </summary>
		Public Shared ReadOnly Property RecebeDuodecimosSFNColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(153)
			End Get
		End Property

		''' <summary>
		''' Index 154 is RecebeSubFeriasMultimoeda.
		''' </summary>
		Public Shared ReadOnly Property RecebeSubFeriasMultimoedaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(154)
			End Get
		End Property

		''' <summary>
		''' Index 155 is RecebeSubNatalMultimoeda.
		''' </summary>
		Public Shared ReadOnly Property RecebeSubNatalMultimoedaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(155)
			End Get
		End Property

		''' <summary>
		''' Index 156 is Ts_Prog1T_Indice.
		''' </summary>
		Public Shared ReadOnly Property Ts_Prog1T_IndiceColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(156)
			End Get
		End Property

		''' <summary>
		''' Index 157 is Ts_Prog2T_Indice.
		''' </summary>
		Public Shared ReadOnly Property Ts_Prog2T_IndiceColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(157)
			End Get
		End Property

		''' <summary>
		''' Index 158 is Ts_Prog3T_Indice.
		''' </summary>
		Public Shared ReadOnly Property Ts_Prog3T_IndiceColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(158)
			End Get
		End Property

		''' <summary>
		''' Index 159 is Ts_Prog4T_Indice.
		''' </summary>
		Public Shared ReadOnly Property Ts_Prog4T_IndiceColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(159)
			End Get
		End Property

		''' <summary>
		''' Index 160 is HorasLectivas.
		''' </summary>
		Public Shared ReadOnly Property HorasLectivasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(160)
			End Get
		End Property

		''' <summary>
		''' Index 161 is SegundoVinculo.
		''' </summary>
		Public Shared ReadOnly Property SegundoVinculoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(161)
			End Get
		End Property

		''' <summary>
		''' Index 162 is Ts_CalculoCongelamento1P.
		''' </summary>
		Public Shared ReadOnly Property Ts_CalculoCongelamento1PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(162)
			End Get
		End Property

		''' <summary>
		''' Index 163 is Ts_CalculoCongelamento2P.
		''' </summary>
		Public Shared ReadOnly Property Ts_CalculoCongelamento2PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(163)
			End Get
		End Property

		''' <summary>
		''' Index 164 is Ts_BeneficiaDL74.
		''' </summary>
		Public Shared ReadOnly Property Ts_BeneficiaDL74Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(164)
			End Get
		End Property

		''' <summary>
		''' Index 165 is Ts_FormacaoB18002577F.
		''' </summary>
		Public Shared ReadOnly Property Ts_FormacaoB18002577FColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(165)
			End Get
		End Property

		''' <summary>
		''' Index 166 is Ts_CumpreModuloArt37ECD.
		''' </summary>
		Public Shared ReadOnly Property Ts_CumpreModuloArt37ECDColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(166)
			End Get
		End Property

		''' <summary>
		''' Index 167 is Ts_DataB18002577F.
		''' </summary>
		Public Shared ReadOnly Property Ts_DataB18002577FColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(167)
			End Get
		End Property

		''' <summary>
		''' Index 168 is Ts_Prog1T_Data.
		''' </summary>
		Public Shared ReadOnly Property Ts_Prog1T_DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(168)
			End Get
		End Property

		''' <summary>
		''' Index 169 is Ts_Prog1T_Dias.
		''' </summary>
		Public Shared ReadOnly Property Ts_Prog1T_DiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(169)
			End Get
		End Property

		''' <summary>
		''' Index 170 is Ts_Prog2T_Data.
		''' </summary>
		Public Shared ReadOnly Property Ts_Prog2T_DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(170)
			End Get
		End Property

		''' <summary>
		''' Index 171 is Ts_Prog2T_Dias.
		''' </summary>
		Public Shared ReadOnly Property Ts_Prog2T_DiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(171)
			End Get
		End Property

		''' <summary>
		''' Index 172 is Ts_Prog3T_Data.
		''' </summary>
		Public Shared ReadOnly Property Ts_Prog3T_DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(172)
			End Get
		End Property

		''' <summary>
		''' Index 173 is Ts_Prog3T_Dias.
		''' </summary>
		Public Shared ReadOnly Property Ts_Prog3T_DiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(173)
			End Get
		End Property

		''' <summary>
		''' Index 174 is Ts_Prog4T_Data.
		''' </summary>
		Public Shared ReadOnly Property Ts_Prog4T_DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(174)
			End Get
		End Property

		''' <summary>
		''' Index 175 is Ts_Prog4T_Dias, the highest valid position. A column added at the end of
		''' GetTableSchema would be index 176.
		''' </summary>
		Public Shared ReadOnly Property Ts_Prog4T_DiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(175)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the stored column names that every property passes to GetColumnValue and
		''' SetColumnValue. Each string must match the ColumnName text given in GetTableSchema. The
		''' field names follow the property spelling, while the values keep the stored spelling.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and all the
			''' names below are Shared. This field satisfies that rule and is otherwise unused.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Field Pk_Pessoal, value "PK_Pessoal": the prefix differs in case between the two
			''' spellings.
			''' </summary>
			Public Shared Pk_Pessoal As String = "PK_Pessoal"
			''' <summary>
			''' Nome maps to "NOME". Pass this value, not the word Nome, to LoadByParam.
			''' </summary>
			Public Shared Nome As String = "NOME"
			''' <summary>
			''' Docente maps to the capitalised "DOCENTE".
			''' </summary>
			Public Shared Docente As String = "DOCENTE"
			''' <summary>
			''' Numproc maps to "NUMPROC".
			''' </summary>
			Public Shared Numproc As String = "NUMPROC"
			Public Shared Deleted As String = "Deleted"
			Public Shared Activo As String = "Activo"
			''' <summary>
			''' Cf maps to "CF".
			''' </summary>
			Public Shared Cf As String = "CF"
			Public Shared EmailInstitucional As String = "EmailInstitucional"
			''' <summary>
			''' Email maps to "EMAIL".
			''' </summary>
			Public Shared Email As String = "EMAIL"
			''' <summary>
			''' Id_Categoria maps to "ID_Categoria".
			''' </summary>
			Public Shared Id_Categoria As String = "ID_Categoria"
			Public Shared DataCessacaoFuncao As String = "DataCessacaoFuncao"
			''' <summary>
			''' Fk_TabelaUtilizadores maps to "FK_TabelaUtilizadores".
			''' </summary>
			Public Shared Fk_TabelaUtilizadores As String = "FK_TabelaUtilizadores"
			''' <summary>
			''' Gr maps to "GR".
			''' </summary>
			Public Shared Gr As String = "GR"
			Public Shared Escola As String = "Escola"
			Public Shared AbonadoNestaEscola As String = "AbonadoNestaEscola"
			Public Shared Vinculo As String = "Vinculo"
			Public Shared NumeroIdentificacao As String = "NumeroIdentificacao"
			''' <summary>
			''' Taxairs maps to "TAXAIRS".
			''' </summary>
			Public Shared Taxairs As String = "TAXAIRS"
			''' <summary>
			''' Id_CodPostal maps to "ID_CodPostal".
			''' </summary>
			Public Shared Id_CodPostal As String = "ID_CodPostal"
			''' <summary>
			''' Data_Nas maps to "DATA_NAS".
			''' </summary>
			Public Shared Data_Nas As String = "DATA_NAS"
			''' <summary>
			''' Data_Val maps to "DATA_VAL".
			''' </summary>
			Public Shared Data_Val As String = "DATA_VAL"
			''' <summary>
			''' Nib maps to "NIB".
			''' </summary>
			Public Shared Nib As String = "NIB"
			''' <summary>
			''' Id_EstadoCivil maps to "ID_EstadoCivil".
			''' </summary>
			Public Shared Id_EstadoCivil As String = "ID_EstadoCivil"
			Public Shared Iban As String = "Iban"
			''' <summary>
			''' Numfil maps to "NUMFIL".
			''' </summary>
			Public Shared Numfil As String = "NUMFIL"
			''' <summary>
			''' Numtit maps to "NUMTIT".
			''' </summary>
			Public Shared Numtit As String = "NUMTIT"
			''' <summary>
			''' Nfildef maps to "NFILDEF".
			''' </summary>
			Public Shared Nfildef As String = "NFILDEF"
			Public Shared EntidadePatronalSS As String = "EntidadePatronalSS"
			''' <summary>
			''' Morada maps to "MORADA".
			''' </summary>
			Public Shared Morada As String = "MORADA"
			''' <summary>
			''' Fk_TipoIdentificacao maps to "FK_TipoIdentificacao".
			''' </summary>
			Public Shared Fk_TipoIdentificacao As String = "FK_TipoIdentificacao"
			Public Shared Swift_Bic As String = "Swift_Bic"
			Public Shared Iban_MultiMoeda As String = "Iban_MultiMoeda"
			Public Shared Swift_Bic_MultiMoeda As String = "Swift_Bic_MultiMoeda"
			Public Shared Nacionalidade As String = "Nacionalidade"
			''' <summary>
			''' Telef maps to "TELEF".
			''' </summary>
			Public Shared Telef As String = "TELEF"
			Public Shared TelemovelInstitucional As String = "TelemovelInstitucional"
			''' <summary>
			''' Id_FuncResponsavel maps to "ID_FuncResponsavel".
			''' </summary>
			Public Shared Id_FuncResponsavel As String = "ID_FuncResponsavel"
			Public Shared EntidadePatronalCGA As String = "EntidadePatronalCGA"
			Public Shared DataEntradaEscola As String = "DataEntradaEscola"
			''' <summary>
			''' Fk_FuncionarioResponsavelVenc maps to "FK_FuncionarioResponsavelVenc".
			''' </summary>
			Public Shared Fk_FuncionarioResponsavelVenc As String = "FK_FuncionarioResponsavelVenc"
			Public Shared Situacao As String = "Situacao"
			Public Shared ExportaDadosSIGA As String = "ExportaDadosSIGA"
			''' <summary>
			''' Datainic maps to "DATAINIC".
			''' </summary>
			Public Shared Datainic As String = "DATAINIC"
			''' <summary>
			''' Indice maps to "INDICE".
			''' </summary>
			Public Shared Indice As String = "INDICE"
			Public Shared Sexo As String = "Sexo"
			Public Shared ExportarParaIGEFE As String = "ExportarParaIGEFE"
			Public Shared ExportarParaMunicipio As String = "ExportarParaMunicipio"
			Public Shared CodProvimentoME As String = "CodProvimentoME"
			Public Shared NumeroBeneficiarioSistSaude As String = "NumeroBeneficiarioSistSaude"
			Public Shared Telemovel As String = "Telemovel"
			Public Shared Ts_NumDias1P As String = "Ts_NumDias1P"
			Public Shared Ts_NumDias2P As String = "Ts_NumDias2P"
			Public Shared Ts_NumDiasTrans As String = "Ts_NumDiasTrans"
			Public Shared NumeroSSDescontaCGA As String = "NumeroSSDescontaCGA"
			Public Shared MyBrivozaID As String = "MyBrivozaID"
			Public Shared ModifiedOn As String = "ModifiedOn"
			''' <summary>
			''' Data_Emi maps to "DATA_EMI".
			''' </summary>
			Public Shared Data_Emi As String = "DATA_EMI"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared CodMEGrupoDocenciaMusica As String = "CodMEGrupoDocenciaMusica"
			Public Shared CodMEGrupoDocenciaDanca As String = "CodMEGrupoDocenciaDanca"
			Public Shared NumeroFuncionarioMunicipio As String = "NumeroFuncionarioMunicipio"
			Public Shared Nif_MultiMoeda As String = "Nif_MultiMoeda"
			Public Shared EscolaExerceAgrupamento As String = "EscolaExerceAgrupamento"
			Public Shared Ts_DiasRemanConcReposicao As String = "Ts_DiasRemanConcReposicao"
			Public Shared Ts_DiasNaoUtilDescong As String = "Ts_DiasNaoUtilDescong"
			Public Shared Ts_DiasEmListaProg57Esc As String = "Ts_DiasEmListaProg57Esc"
			Public Shared DataIngressoCarreira As String = "DataIngressoCarreira"
			Public Shared DescontaSS As String = "DescontaSS"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared ModifiedBy As String = "ModifiedBy"
			''' <summary>
			''' Fk_MotivoCessacaoFuncao maps to "FK_MotivoCessacaoFuncao".
			''' </summary>
			Public Shared Fk_MotivoCessacaoFuncao As String = "FK_MotivoCessacaoFuncao"
			Public Shared InicioContrato As String = "InicioContrato"
			Public Shared TermoContrato As String = "TermoContrato"
			Public Shared SubstituicaoTemporaria As String = "SubstituicaoTemporaria"
			Public Shared Acumulacao As String = "Acumulacao"
			Public Shared ApoioPre As String = "ApoioPre"
			Public Shared Apoio1Ciclo As String = "Apoio1Ciclo"
			Public Shared Apoio2Ciclo As String = "Apoio2Ciclo"
			Public Shared Apoio3Ciclo As String = "Apoio3Ciclo"
			Public Shared ApoioSec As String = "ApoioSec"
			Public Shared CLPre As String = "CLPre"
			Public Shared CL1Ciclo As String = "CL1Ciclo"
			Public Shared CL2Ciclo As String = "CL2Ciclo"
			Public Shared CL3Ciclo As String = "CL3Ciclo"
			Public Shared CLSec As String = "CLSec"
			Public Shared HorasNLectivas As String = "HorasNLectivas"
			Public Shared HorarioDoCiclo As String = "HorarioDoCiclo"
			Public Shared HorasAEC As String = "HorasAEC"
			Public Shared HorasCoadjuvacao As String = "HorasCoadjuvacao"
			Public Shared HorasCEF As String = "HorasCEF"
			Public Shared HorasEFA As String = "HorasEFA"
			Public Shared HorasProfissional As String = "HorasProfissional"
			Public Shared HorasVocacional As String = "HorasVocacional"
			Public Shared HorasCQEP As String = "HorasCQEP"
			Public Shared HorasPIEF As String = "HorasPIEF"
			''' <summary>
			''' Fk_QZPNovo maps to "FK_QZPNovo".
			''' </summary>
			Public Shared Fk_QZPNovo As String = "FK_QZPNovo"
			Public Shared Distrito As String = "Distrito"
			Public Shared Concelho As String = "Concelho"
			Public Shared Freguesia As String = "Freguesia"
			Public Shared DescricaoSituacao As String = "DescricaoSituacao"
			Public Shared EscalaoReposicDefinitiva As String = "EscalaoReposicDefinitiva"
			''' <summary>
			''' Decdef maps to "DECDEF".
			''' </summary>
			Public Shared Decdef As String = "DECDEF"
			Public Shared Filiacao1 As String = "Filiacao1"
			Public Shared Filiacao2 As String = "Filiacao2"
			Public Shared DescricaoCessacaoFuncoes As String = "DescricaoCessacaoFuncoes"
			Public Shared TipoRendimentoIRS As String = "TipoRendimentoIRS"
			Public Shared ConjugueDeficiente As String = "ConjugueDeficiente"
			Public Shared RegCrim_Descricao As String = "RegCrim_Descricao"
			Public Shared Estagio_Instituicao As String = "Estagio_Instituicao"
			Public Shared DataRemuneracaoTransitoria As String = "DataRemuneracaoTransitoria"
			''' <summary>
			''' Datasai maps to "DATASAI".
			''' </summary>
			Public Shared Datasai As String = "DATASAI"
			Public Shared Falecimento As String = "Falecimento"
			Public Shared LimiteIdade As String = "LimiteIdade"
			Public Shared AposentacaoData As String = "AposentacaoData"
			Public Shared Exoneracao As String = "Exoneracao"
			Public Shared RemuneracaoTransitoria As String = "RemuneracaoTransitoria"
			Public Shared NumeroMecanografico As String = "NumeroMecanografico"
			Public Shared TipoVencimentoMultimoeda As String = "TipoVencimentoMultimoeda"
			Public Shared IsentoIRS As String = "IsentoIRS"
			Public Shared ProcessoTransferido As String = "ProcessoTransferido"
			Public Shared ExoneracaoDR As String = "ExoneracaoDR"
			Public Shared AposentacaoDR As String = "AposentacaoDR"
			Public Shared DataParaProximaProgressao As String = "DataParaProximaProgressao"
			Public Shared IdMotivoAlteracaoEntidadeOrigem As String = "IdMotivoAlteracaoEntidadeOrigem"
			Public Shared IdMotivoEntradaEntidadeExercicioFuncoes As String = "IdMotivoEntradaEntidadeExercicioFuncoes"
			Public Shared IdTipoMudancaSituacao As String = "IdTipoMudancaSituacao"
			Public Shared ValidadeTipoIdentNaoAplica As String = "ValidadeTipoIdentNaoAplica"
			''' <summary>
			''' Escalao maps to "ESCALAO".
			''' </summary>
			Public Shared Escalao As String = "ESCALAO"
			Public Shared Provimento As String = "Provimento"
			Public Shared RemunTransitoriaIndice As String = "RemunTransitoriaIndice"
			Public Shared RemunTransitoriaIntervalo As String = "RemunTransitoriaIntervalo"
			Public Shared VinculoEntidadeME As String = "VinculoEntidadeME"
			Public Shared CentroCustos_Poc As String = "CentroCustos_Poc"
			Public Shared DataReposicDefinitiva As String = "DataReposicDefinitiva"
			Public Shared ObservacoesDoHorario As String = "ObservacoesDoHorario"
			Public Shared TabelaOrigemIRS As String = "TabelaOrigemIRS"
			Public Shared NumArquivo As String = "NumArquivo"
			Public Shared DataConcProf As String = "DataConcProf"
			Public Shared GrauIncapacidade As String = "GrauIncapacidade"
			''' <summary>
			''' Obs maps to "OBS".
			''' </summary>
			Public Shared Obs As String = "OBS"
			Public Shared IRSArt12A As String = "IRSArt12A"
			Public Shared ReduzTaxaCreditoHabit As String = "ReduzTaxaCreditoHabit"
			Public Shared IRSJovem As String = "IRSJovem"
			Public Shared IRSJovemReducao As String = "IRSJovemReducao"
			Public Shared IRSAdicionalParcAbater As String = "IRSAdicionalParcAbater"
			Public Shared DocenteContrAposAposent As String = "DocenteContrAposAposent"
			Public Shared VencimentoBaseParaVencExtra As String = "VencimentoBaseParaVencExtra"
			Public Shared RegCrim_Emissao As String = "RegCrim_Emissao"
			Public Shared RegCrim_Validade As String = "RegCrim_Validade"
			Public Shared Ts_NumDiasArt74 As String = "Ts_NumDiasArt74"
			''' <summary>
			''' Id_Arquivo maps to "ID_Arquivo".
			''' </summary>
			Public Shared Id_Arquivo As String = "ID_Arquivo"
			Public Shared ProfessorTitular As String = "ProfessorTitular"
			Public Shared NumeroAnosPermEscalao As String = "NumeroAnosPermEscalao"
			Public Shared RecebeDuodecimosSFN As String = "RecebeDuodecimosSFN"
			Public Shared RecebeSubFeriasMultimoeda As String = "RecebeSubFeriasMultimoeda"
			Public Shared RecebeSubNatalMultimoeda As String = "RecebeSubNatalMultimoeda"
			Public Shared Ts_Prog1T_Indice As String = "Ts_Prog1T_Indice"
			Public Shared Ts_Prog2T_Indice As String = "Ts_Prog2T_Indice"
			Public Shared Ts_Prog3T_Indice As String = "Ts_Prog3T_Indice"
			Public Shared Ts_Prog4T_Indice As String = "Ts_Prog4T_Indice"
			Public Shared HorasLectivas As String = "HorasLectivas"
			Public Shared SegundoVinculo As String = "SegundoVinculo"
			Public Shared Ts_CalculoCongelamento1P As String = "Ts_CalculoCongelamento1P"
			Public Shared Ts_CalculoCongelamento2P As String = "Ts_CalculoCongelamento2P"
			Public Shared Ts_BeneficiaDL74 As String = "Ts_BeneficiaDL74"
			Public Shared Ts_FormacaoB18002577F As String = "Ts_FormacaoB18002577F"
			Public Shared Ts_CumpreModuloArt37ECD As String = "Ts_CumpreModuloArt37ECD"
			Public Shared Ts_DataB18002577F As String = "Ts_DataB18002577F"
			Public Shared Ts_Prog1T_Data As String = "Ts_Prog1T_Data"
			Public Shared Ts_Prog1T_Dias As String = "Ts_Prog1T_Dias"
			Public Shared Ts_Prog2T_Data As String = "Ts_Prog2T_Data"
			Public Shared Ts_Prog2T_Dias As String = "Ts_Prog2T_Dias"
			Public Shared Ts_Prog3T_Data As String = "Ts_Prog3T_Data"
			Public Shared Ts_Prog3T_Dias As String = "Ts_Prog3T_Dias"
			Public Shared Ts_Prog4T_Data As String = "Ts_Prog4T_Data"
			''' <summary>
			''' The last entry matches the last column added in GetTableSchema. A new column needs
			''' an entry here, a schema block there, a property, and a typed accessor with the next
			''' index.
			''' </summary>
			Public Shared Ts_Prog4T_Dias As String = "Ts_Prog4T_Dias"
		End Structure
#End Region
	End Class
End Namespace
