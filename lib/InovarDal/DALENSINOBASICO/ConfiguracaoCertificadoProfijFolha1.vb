Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_ConfiguracaoCertificadoProfijFolha1 table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ConfiguracaoCertificadoProfijFolha1
		Inherits ActiveRecord(Of ConfiguracaoCertificadoProfijFolha1)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record. The shared schema is set up first, so SetDefaults and the later
		''' column reads find all 55 column definitions. MarkNew runs last, so whatever SetDefaults
		''' wrote stays and the instance starts flagged as a new, unsaved row.
		''' </summary>
		Public Sub New()
			' Every constructor begins with this call. The defaults, LoadByKey and LoadByParam
			' steps that follow all work against the column list that GetTableSchema builds, so
			' moving this call later would leave them without a schema on first use.
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. When
		''' useDatabaseDefaults is False, no defaults step runs at all. When it is True,
		''' ForceDefaults is used instead of SetDefaults. In both cases the instance is still marked
		''' new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			' Only a True argument triggers ForceDefaults. Passing False gives a new record with
			' no defaults step, which differs from New() even though both end in MarkNew.
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			' This runs whatever the flag was, so both branches produce a record flagged as new.
			MarkNew()
		End Sub

		''' <summary>
		''' A thin wrapper around the base SetDefaults. The parameterless, key and column-value
		''' constructors call it. The Boolean constructor does not, so a change made here affects
		''' three of the four constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key. Defaults are applied before the load, so any
		''' column the load does not overwrite keeps its default value. This constructor does not
		''' call MarkNew, unlike the two above.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			' keyID is typed Object but is matched against PK_ConfiguracaoCertificadoProfijFolha1,
			' the Int32 auto-increment key defined first in GetTableSchema. For example, passing 7
			' targets the row whose key is 7.
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column instead of the key. columnName is meant to be one of the
		''' Columns strings, for example Columns.EscolaX, so it matches a ColumnName in the schema.
		''' Defaults are applied before the load, as in the key constructor.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			' Filters on columnName equal to columnValue. The value's type should suit the column:
			' an Integer for the 22 X/Y columns, the key and the three Y-only columns, and a
			' String for Posicao1 to Posicao29.
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared and Protected, so it can run without an instance. The Schema property calls it
		''' too. It only delegates, and GetTableSchema skips its body once the schema is
		''' initialised, so calling it from every constructor does not rebuild the table each time.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy, shared entry point to the table definition. CreateQuery and every typed column
		''' accessor below go through it, so they work before any record has been constructed. The
		''' first access triggers the full build in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' BaseSchema stays Nothing until GetTableSchema assigns it at the very end of its
				' build, so this check triggers the build exactly when no complete schema has been
				' published yet.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				' Returns the shared table object, and every instance and query sees the same
				' column collection. Changing a column through this reference changes it for all
				' users of the class.
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Describes the table in code, column by column, instead of reading database metadata. 55
		''' columns are added in a fixed order. That order sets the positions that the Typed Columns
		''' accessors read by number, so inserting or removing a column in the middle shifts every
		''' later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' The whole build is skipped when the base reports the schema as already initialised.
			' Constructors call this on every instantiation, and this guard keeps them from
			' re-adding the 55 columns.
			If Not IsSchemaInitialized Then
				' The provider name here must match the one used again when the schema is
				' registered below. Both must also name a provider known to DataService; otherwise
				' the build fails before any column is added.
				Dim schema As New TableSchema.Table("D_ConfiguracaoCertificadoProfijFolha1", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				' A fresh, empty collection, so the Add calls below start at position 0 and the
				' positions come out exactly as the typed accessors expect.
				schema.Columns = New TableSchema.TableColumnCollection()
				' Qualifies the table with the dbo schema, so generated statements address
				' dbo.D_ConfiguracaoCertificadoProfijFolha1 rather than relying on the
				' connection's default schema.
				schema.SchemaName = "dbo"

				' The key column, added first, so it sits at position 0. It is Int32,
				' auto-incrementing, not nullable and the only primary key, so the database
				' supplies its value on insert.
				Dim colvarPk_ConfiguracaoCertificadoProfijFolha1 As New TableSchema.TableColumn(schema)
				colvarPk_ConfiguracaoCertificadoProfijFolha1.ColumnName = "PK_ConfiguracaoCertificadoProfijFolha1"
				colvarPk_ConfiguracaoCertificadoProfijFolha1.DataType = DbType.Int32
				colvarPk_ConfiguracaoCertificadoProfijFolha1.MaxLength = 0
				' Because AutoIncrement is True, a new record normally leaves this column unset
				' and the database assigns it when the row is inserted.
				colvarPk_ConfiguracaoCertificadoProfijFolha1.AutoIncrement = True
				colvarPk_ConfiguracaoCertificadoProfijFolha1.IsNullable = False
				colvarPk_ConfiguracaoCertificadoProfijFolha1.IsPrimaryKey = True
				colvarPk_ConfiguracaoCertificadoProfijFolha1.IsForeignKey = False
				colvarPk_ConfiguracaoCertificadoProfijFolha1.IsReadOnly = False
				' After this Add the collection holds one column. Each later Add appends, so the
				' nth column added ends up at index n minus one.
				schema.Columns.Add(colvarPk_ConfiguracaoCertificadoProfijFolha1)

				' Position 1, read by NomeDiplomadoXColumn. Like every X or Y column that follows,
				' it is a nullable Int32 that is not a key, and its property maps NULL to 0 and
				' has a HasValue companion.
				Dim colvarNomeDiplomadoX As New TableSchema.TableColumn(schema)
				colvarNomeDiplomadoX.ColumnName = "NomeDiplomadoX"
				colvarNomeDiplomadoX.DataType = DbType.Int32
				colvarNomeDiplomadoX.MaxLength = 0
				colvarNomeDiplomadoX.AutoIncrement = False
				colvarNomeDiplomadoX.IsNullable = True
				colvarNomeDiplomadoX.IsPrimaryKey = False
				colvarNomeDiplomadoX.IsForeignKey = False
				colvarNomeDiplomadoX.IsReadOnly = False
				schema.Columns.Add(colvarNomeDiplomadoX)

				' Position 2. It completes the first X/Y pair: each named item in this block gets
				' an X column followed immediately by its Y column, so X columns sit at odd and Y
				' columns at even positions up to 22.
				Dim colvarNomeDiplomadoY As New TableSchema.TableColumn(schema)
				colvarNomeDiplomadoY.ColumnName = "NomeDiplomadoY"
				colvarNomeDiplomadoY.DataType = DbType.Int32
				colvarNomeDiplomadoY.MaxLength = 0
				colvarNomeDiplomadoY.AutoIncrement = False
				colvarNomeDiplomadoY.IsNullable = True
				colvarNomeDiplomadoY.IsPrimaryKey = False
				colvarNomeDiplomadoY.IsForeignKey = False
				colvarNomeDiplomadoY.IsReadOnly = False
				schema.Columns.Add(colvarNomeDiplomadoY)

				' Position 3, first of the ConcelhoDiplomado pair. Its Y partner follows at
				' position 4.
				Dim colvarConcelhoDiplomadoX As New TableSchema.TableColumn(schema)
				colvarConcelhoDiplomadoX.ColumnName = "ConcelhoDiplomadoX"
				colvarConcelhoDiplomadoX.DataType = DbType.Int32
				colvarConcelhoDiplomadoX.MaxLength = 0
				colvarConcelhoDiplomadoX.AutoIncrement = False
				colvarConcelhoDiplomadoX.IsNullable = True
				colvarConcelhoDiplomadoX.IsPrimaryKey = False
				colvarConcelhoDiplomadoX.IsForeignKey = False
				colvarConcelhoDiplomadoX.IsReadOnly = False
				schema.Columns.Add(colvarConcelhoDiplomadoX)

				' Position 4. Applying the odd/even rule: ConcelhoDiplomadoY is the fourth column
				' added after the key, so its index is 4.
				Dim colvarConcelhoDiplomadoY As New TableSchema.TableColumn(schema)
				colvarConcelhoDiplomadoY.ColumnName = "ConcelhoDiplomadoY"
				colvarConcelhoDiplomadoY.DataType = DbType.Int32
				colvarConcelhoDiplomadoY.MaxLength = 0
				colvarConcelhoDiplomadoY.AutoIncrement = False
				colvarConcelhoDiplomadoY.IsNullable = True
				colvarConcelhoDiplomadoY.IsPrimaryKey = False
				colvarConcelhoDiplomadoY.IsForeignKey = False
				colvarConcelhoDiplomadoY.IsReadOnly = False
				schema.Columns.Add(colvarConcelhoDiplomadoY)

				' Position 5, the X half of the DataNascimentoDiplomado pair. Despite the name,
				' the column is declared Int32, not a date type, so the property reads and writes
				' integers.
				Dim colvarDataNascimentoDiplomadoX As New TableSchema.TableColumn(schema)
				colvarDataNascimentoDiplomadoX.ColumnName = "DataNascimentoDiplomadoX"
				colvarDataNascimentoDiplomadoX.DataType = DbType.Int32
				colvarDataNascimentoDiplomadoX.MaxLength = 0
				colvarDataNascimentoDiplomadoX.AutoIncrement = False
				colvarDataNascimentoDiplomadoX.IsNullable = True
				colvarDataNascimentoDiplomadoX.IsPrimaryKey = False
				colvarDataNascimentoDiplomadoX.IsForeignKey = False
				colvarDataNascimentoDiplomadoX.IsReadOnly = False
				schema.Columns.Add(colvarDataNascimentoDiplomadoX)

				' Position 6, the Y half of the DataNascimentoDiplomado pair, also an Int32.
				Dim colvarDataNascimentoDiplomadoY As New TableSchema.TableColumn(schema)
				colvarDataNascimentoDiplomadoY.ColumnName = "DataNascimentoDiplomadoY"
				colvarDataNascimentoDiplomadoY.DataType = DbType.Int32
				colvarDataNascimentoDiplomadoY.MaxLength = 0
				colvarDataNascimentoDiplomadoY.AutoIncrement = False
				colvarDataNascimentoDiplomadoY.IsNullable = True
				colvarDataNascimentoDiplomadoY.IsPrimaryKey = False
				colvarDataNascimentoDiplomadoY.IsForeignKey = False
				colvarDataNascimentoDiplomadoY.IsReadOnly = False
				schema.Columns.Add(colvarDataNascimentoDiplomadoY)

				' Position 7, first of the NumeroCC pair.
				Dim colvarNumeroCCX As New TableSchema.TableColumn(schema)
				colvarNumeroCCX.ColumnName = "NumeroCCX"
				colvarNumeroCCX.DataType = DbType.Int32
				colvarNumeroCCX.MaxLength = 0
				colvarNumeroCCX.AutoIncrement = False
				colvarNumeroCCX.IsNullable = True
				colvarNumeroCCX.IsPrimaryKey = False
				colvarNumeroCCX.IsForeignKey = False
				colvarNumeroCCX.IsReadOnly = False
				schema.Columns.Add(colvarNumeroCCX)

				' Position 8, the Y half of the NumeroCC pair.
				Dim colvarNumeroCCY As New TableSchema.TableColumn(schema)
				colvarNumeroCCY.ColumnName = "NumeroCCY"
				colvarNumeroCCY.DataType = DbType.Int32
				colvarNumeroCCY.MaxLength = 0
				colvarNumeroCCY.AutoIncrement = False
				colvarNumeroCCY.IsNullable = True
				colvarNumeroCCY.IsPrimaryKey = False
				colvarNumeroCCY.IsForeignKey = False
				colvarNumeroCCY.IsReadOnly = False
				schema.Columns.Add(colvarNumeroCCY)

				' Position 9, first of the LocalCC pair.
				Dim colvarLocalCCX As New TableSchema.TableColumn(schema)
				colvarLocalCCX.ColumnName = "LocalCCX"
				colvarLocalCCX.DataType = DbType.Int32
				colvarLocalCCX.MaxLength = 0
				colvarLocalCCX.AutoIncrement = False
				colvarLocalCCX.IsNullable = True
				colvarLocalCCX.IsPrimaryKey = False
				colvarLocalCCX.IsForeignKey = False
				colvarLocalCCX.IsReadOnly = False
				schema.Columns.Add(colvarLocalCCX)

				' Position 10, the Y half of the LocalCC pair.
				Dim colvarLocalCCY As New TableSchema.TableColumn(schema)
				colvarLocalCCY.ColumnName = "LocalCCY"
				colvarLocalCCY.DataType = DbType.Int32
				colvarLocalCCY.MaxLength = 0
				colvarLocalCCY.AutoIncrement = False
				colvarLocalCCY.IsNullable = True
				colvarLocalCCY.IsPrimaryKey = False
				colvarLocalCCY.IsForeignKey = False
				colvarLocalCCY.IsReadOnly = False
				schema.Columns.Add(colvarLocalCCY)

				' Position 11, the X half of the DataCC pair, again stored as Int32 rather than a
				' date.
				Dim colvarDataCCX As New TableSchema.TableColumn(schema)
				colvarDataCCX.ColumnName = "DataCCX"
				colvarDataCCX.DataType = DbType.Int32
				colvarDataCCX.MaxLength = 0
				colvarDataCCX.AutoIncrement = False
				colvarDataCCX.IsNullable = True
				colvarDataCCX.IsPrimaryKey = False
				colvarDataCCX.IsForeignKey = False
				colvarDataCCX.IsReadOnly = False
				schema.Columns.Add(colvarDataCCX)

				' Position 12, the Y half of the DataCC pair.
				Dim colvarDataCCY As New TableSchema.TableColumn(schema)
				colvarDataCCY.ColumnName = "DataCCY"
				colvarDataCCY.DataType = DbType.Int32
				colvarDataCCY.MaxLength = 0
				colvarDataCCY.AutoIncrement = False
				colvarDataCCY.IsNullable = True
				colvarDataCCY.IsPrimaryKey = False
				colvarDataCCY.IsForeignKey = False
				colvarDataCCY.IsReadOnly = False
				schema.Columns.Add(colvarDataCCY)

				' Position 13, first of the Escola pair.
				Dim colvarEscolaX As New TableSchema.TableColumn(schema)
				colvarEscolaX.ColumnName = "EscolaX"
				colvarEscolaX.DataType = DbType.Int32
				colvarEscolaX.MaxLength = 0
				colvarEscolaX.AutoIncrement = False
				colvarEscolaX.IsNullable = True
				colvarEscolaX.IsPrimaryKey = False
				colvarEscolaX.IsForeignKey = False
				colvarEscolaX.IsReadOnly = False
				schema.Columns.Add(colvarEscolaX)

				' Position 14, the Y half of the Escola pair.
				Dim colvarEscolaY As New TableSchema.TableColumn(schema)
				colvarEscolaY.ColumnName = "EscolaY"
				colvarEscolaY.DataType = DbType.Int32
				colvarEscolaY.MaxLength = 0
				colvarEscolaY.AutoIncrement = False
				colvarEscolaY.IsNullable = True
				colvarEscolaY.IsPrimaryKey = False
				colvarEscolaY.IsForeignKey = False
				colvarEscolaY.IsReadOnly = False
				schema.Columns.Add(colvarEscolaY)

				' Position 15, first of the Profissao pair.
				Dim colvarProfissaoX As New TableSchema.TableColumn(schema)
				colvarProfissaoX.ColumnName = "ProfissaoX"
				colvarProfissaoX.DataType = DbType.Int32
				colvarProfissaoX.MaxLength = 0
				colvarProfissaoX.AutoIncrement = False
				colvarProfissaoX.IsNullable = True
				colvarProfissaoX.IsPrimaryKey = False
				colvarProfissaoX.IsForeignKey = False
				colvarProfissaoX.IsReadOnly = False
				schema.Columns.Add(colvarProfissaoX)

				' Position 16, the Y half of the Profissao pair.
				Dim colvarProfissaoY As New TableSchema.TableColumn(schema)
				colvarProfissaoY.ColumnName = "ProfissaoY"
				colvarProfissaoY.DataType = DbType.Int32
				colvarProfissaoY.MaxLength = 0
				colvarProfissaoY.AutoIncrement = False
				colvarProfissaoY.IsNullable = True
				colvarProfissaoY.IsPrimaryKey = False
				colvarProfissaoY.IsForeignKey = False
				colvarProfissaoY.IsReadOnly = False
				schema.Columns.Add(colvarProfissaoY)

				' Position 17, first of the Tipo pair.
				Dim colvarTipoX As New TableSchema.TableColumn(schema)
				colvarTipoX.ColumnName = "TipoX"
				colvarTipoX.DataType = DbType.Int32
				colvarTipoX.MaxLength = 0
				colvarTipoX.AutoIncrement = False
				colvarTipoX.IsNullable = True
				colvarTipoX.IsPrimaryKey = False
				colvarTipoX.IsForeignKey = False
				colvarTipoX.IsReadOnly = False
				schema.Columns.Add(colvarTipoX)

				' Position 18, the Y half of the Tipo pair.
				Dim colvarTipoY As New TableSchema.TableColumn(schema)
				colvarTipoY.ColumnName = "TipoY"
				colvarTipoY.DataType = DbType.Int32
				colvarTipoY.MaxLength = 0
				colvarTipoY.AutoIncrement = False
				colvarTipoY.IsNullable = True
				colvarTipoY.IsPrimaryKey = False
				colvarTipoY.IsForeignKey = False
				colvarTipoY.IsReadOnly = False
				schema.Columns.Add(colvarTipoY)

				' Position 19, first of the Nivel pair.
				Dim colvarNivelX As New TableSchema.TableColumn(schema)
				colvarNivelX.ColumnName = "NivelX"
				colvarNivelX.DataType = DbType.Int32
				colvarNivelX.MaxLength = 0
				colvarNivelX.AutoIncrement = False
				colvarNivelX.IsNullable = True
				colvarNivelX.IsPrimaryKey = False
				colvarNivelX.IsForeignKey = False
				colvarNivelX.IsReadOnly = False
				schema.Columns.Add(colvarNivelX)

				' Position 20, the Y half of the Nivel pair.
				Dim colvarNivelY As New TableSchema.TableColumn(schema)
				colvarNivelY.ColumnName = "NivelY"
				colvarNivelY.DataType = DbType.Int32
				colvarNivelY.MaxLength = 0
				colvarNivelY.AutoIncrement = False
				colvarNivelY.IsNullable = True
				colvarNivelY.IsPrimaryKey = False
				colvarNivelY.IsForeignKey = False
				colvarNivelY.IsReadOnly = False
				schema.Columns.Add(colvarNivelY)

				' Position 21, first of the Portaria pair, which is the last X/Y pair.
				Dim colvarPortariaX As New TableSchema.TableColumn(schema)
				colvarPortariaX.ColumnName = "PortariaX"
				colvarPortariaX.DataType = DbType.Int32
				colvarPortariaX.MaxLength = 0
				colvarPortariaX.AutoIncrement = False
				colvarPortariaX.IsNullable = True
				colvarPortariaX.IsPrimaryKey = False
				colvarPortariaX.IsForeignKey = False
				colvarPortariaX.IsReadOnly = False
				schema.Columns.Add(colvarPortariaX)

				' Position 22, the last integer column before the string block. The next column
				' added lands at 23.
				Dim colvarPortariaY As New TableSchema.TableColumn(schema)
				colvarPortariaY.ColumnName = "PortariaY"
				colvarPortariaY.DataType = DbType.Int32
				colvarPortariaY.MaxLength = 0
				colvarPortariaY.AutoIncrement = False
				colvarPortariaY.IsNullable = True
				colvarPortariaY.IsPrimaryKey = False
				colvarPortariaY.IsForeignKey = False
				colvarPortariaY.IsReadOnly = False
				schema.Columns.Add(colvarPortariaY)

				' The first of 29 nullable String columns, Posicao1 to Posicao29, added in numeric
				' order at positions 23 to 51. PosicaoN therefore sits at index 22 + N; for
				' example, Posicao10 is at 22 + 10 = 32, which is what Posicao10Column returns.
				Dim colvarPosicao1 As New TableSchema.TableColumn(schema)
				colvarPosicao1.ColumnName = "Posicao1"
				colvarPosicao1.DataType = DbType.String
				colvarPosicao1.MaxLength = 0
				colvarPosicao1.AutoIncrement = False
				colvarPosicao1.IsNullable = True
				colvarPosicao1.IsPrimaryKey = False
				colvarPosicao1.IsForeignKey = False
				colvarPosicao1.IsReadOnly = False
				schema.Columns.Add(colvarPosicao1)

				' Position 24 (22 + 2).
				Dim colvarPosicao2 As New TableSchema.TableColumn(schema)
				colvarPosicao2.ColumnName = "Posicao2"
				colvarPosicao2.DataType = DbType.String
				colvarPosicao2.MaxLength = 0
				colvarPosicao2.AutoIncrement = False
				colvarPosicao2.IsNullable = True
				colvarPosicao2.IsPrimaryKey = False
				colvarPosicao2.IsForeignKey = False
				colvarPosicao2.IsReadOnly = False
				schema.Columns.Add(colvarPosicao2)

				' Position 25 (22 + 3).
				Dim colvarPosicao3 As New TableSchema.TableColumn(schema)
				colvarPosicao3.ColumnName = "Posicao3"
				colvarPosicao3.DataType = DbType.String
				colvarPosicao3.MaxLength = 0
				colvarPosicao3.AutoIncrement = False
				colvarPosicao3.IsNullable = True
				colvarPosicao3.IsPrimaryKey = False
				colvarPosicao3.IsForeignKey = False
				colvarPosicao3.IsReadOnly = False
				schema.Columns.Add(colvarPosicao3)

				' Position 26 (22 + 4).
				Dim colvarPosicao4 As New TableSchema.TableColumn(schema)
				colvarPosicao4.ColumnName = "Posicao4"
				colvarPosicao4.DataType = DbType.String
				colvarPosicao4.MaxLength = 0
				colvarPosicao4.AutoIncrement = False
				colvarPosicao4.IsNullable = True
				colvarPosicao4.IsPrimaryKey = False
				colvarPosicao4.IsForeignKey = False
				colvarPosicao4.IsReadOnly = False
				schema.Columns.Add(colvarPosicao4)

				' Position 27 (22 + 5).
				Dim colvarPosicao5 As New TableSchema.TableColumn(schema)
				colvarPosicao5.ColumnName = "Posicao5"
				colvarPosicao5.DataType = DbType.String
				colvarPosicao5.MaxLength = 0
				colvarPosicao5.AutoIncrement = False
				colvarPosicao5.IsNullable = True
				colvarPosicao5.IsPrimaryKey = False
				colvarPosicao5.IsForeignKey = False
				colvarPosicao5.IsReadOnly = False
				schema.Columns.Add(colvarPosicao5)

				' Position 28 (22 + 6).
				Dim colvarPosicao6 As New TableSchema.TableColumn(schema)
				colvarPosicao6.ColumnName = "Posicao6"
				colvarPosicao6.DataType = DbType.String
				colvarPosicao6.MaxLength = 0
				colvarPosicao6.AutoIncrement = False
				colvarPosicao6.IsNullable = True
				colvarPosicao6.IsPrimaryKey = False
				colvarPosicao6.IsForeignKey = False
				colvarPosicao6.IsReadOnly = False
				schema.Columns.Add(colvarPosicao6)

				' Position 29 (22 + 7).
				Dim colvarPosicao7 As New TableSchema.TableColumn(schema)
				colvarPosicao7.ColumnName = "Posicao7"
				colvarPosicao7.DataType = DbType.String
				colvarPosicao7.MaxLength = 0
				colvarPosicao7.AutoIncrement = False
				colvarPosicao7.IsNullable = True
				colvarPosicao7.IsPrimaryKey = False
				colvarPosicao7.IsForeignKey = False
				colvarPosicao7.IsReadOnly = False
				schema.Columns.Add(colvarPosicao7)

				' Position 30 (22 + 8).
				Dim colvarPosicao8 As New TableSchema.TableColumn(schema)
				colvarPosicao8.ColumnName = "Posicao8"
				colvarPosicao8.DataType = DbType.String
				colvarPosicao8.MaxLength = 0
				colvarPosicao8.AutoIncrement = False
				colvarPosicao8.IsNullable = True
				colvarPosicao8.IsPrimaryKey = False
				colvarPosicao8.IsForeignKey = False
				colvarPosicao8.IsReadOnly = False
				schema.Columns.Add(colvarPosicao8)

				' Position 31 (22 + 9).
				Dim colvarPosicao9 As New TableSchema.TableColumn(schema)
				colvarPosicao9.ColumnName = "Posicao9"
				colvarPosicao9.DataType = DbType.String
				colvarPosicao9.MaxLength = 0
				colvarPosicao9.AutoIncrement = False
				colvarPosicao9.IsNullable = True
				colvarPosicao9.IsPrimaryKey = False
				colvarPosicao9.IsForeignKey = False
				colvarPosicao9.IsReadOnly = False
				schema.Columns.Add(colvarPosicao9)

				' Position 32 (22 + 10), the worked example used for the string block.
				Dim colvarPosicao10 As New TableSchema.TableColumn(schema)
				colvarPosicao10.ColumnName = "Posicao10"
				colvarPosicao10.DataType = DbType.String
				colvarPosicao10.MaxLength = 0
				colvarPosicao10.AutoIncrement = False
				colvarPosicao10.IsNullable = True
				colvarPosicao10.IsPrimaryKey = False
				colvarPosicao10.IsForeignKey = False
				colvarPosicao10.IsReadOnly = False
				schema.Columns.Add(colvarPosicao10)

				' Position 33 (22 + 11).
				Dim colvarPosicao11 As New TableSchema.TableColumn(schema)
				colvarPosicao11.ColumnName = "Posicao11"
				colvarPosicao11.DataType = DbType.String
				colvarPosicao11.MaxLength = 0
				colvarPosicao11.AutoIncrement = False
				colvarPosicao11.IsNullable = True
				colvarPosicao11.IsPrimaryKey = False
				colvarPosicao11.IsForeignKey = False
				colvarPosicao11.IsReadOnly = False
				schema.Columns.Add(colvarPosicao11)

				' Position 34 (22 + 12).
				Dim colvarPosicao12 As New TableSchema.TableColumn(schema)
				colvarPosicao12.ColumnName = "Posicao12"
				colvarPosicao12.DataType = DbType.String
				colvarPosicao12.MaxLength = 0
				colvarPosicao12.AutoIncrement = False
				colvarPosicao12.IsNullable = True
				colvarPosicao12.IsPrimaryKey = False
				colvarPosicao12.IsForeignKey = False
				colvarPosicao12.IsReadOnly = False
				schema.Columns.Add(colvarPosicao12)

				' Position 35 (22 + 13).
				Dim colvarPosicao13 As New TableSchema.TableColumn(schema)
				colvarPosicao13.ColumnName = "Posicao13"
				colvarPosicao13.DataType = DbType.String
				colvarPosicao13.MaxLength = 0
				colvarPosicao13.AutoIncrement = False
				colvarPosicao13.IsNullable = True
				colvarPosicao13.IsPrimaryKey = False
				colvarPosicao13.IsForeignKey = False
				colvarPosicao13.IsReadOnly = False
				schema.Columns.Add(colvarPosicao13)

				' Position 36 (22 + 14).
				Dim colvarPosicao14 As New TableSchema.TableColumn(schema)
				colvarPosicao14.ColumnName = "Posicao14"
				colvarPosicao14.DataType = DbType.String
				colvarPosicao14.MaxLength = 0
				colvarPosicao14.AutoIncrement = False
				colvarPosicao14.IsNullable = True
				colvarPosicao14.IsPrimaryKey = False
				colvarPosicao14.IsForeignKey = False
				colvarPosicao14.IsReadOnly = False
				schema.Columns.Add(colvarPosicao14)

				' Position 37 (22 + 15).
				Dim colvarPosicao15 As New TableSchema.TableColumn(schema)
				colvarPosicao15.ColumnName = "Posicao15"
				colvarPosicao15.DataType = DbType.String
				colvarPosicao15.MaxLength = 0
				colvarPosicao15.AutoIncrement = False
				colvarPosicao15.IsNullable = True
				colvarPosicao15.IsPrimaryKey = False
				colvarPosicao15.IsForeignKey = False
				colvarPosicao15.IsReadOnly = False
				schema.Columns.Add(colvarPosicao15)

				' Position 38 (22 + 16).
				Dim colvarPosicao16 As New TableSchema.TableColumn(schema)
				colvarPosicao16.ColumnName = "Posicao16"
				colvarPosicao16.DataType = DbType.String
				colvarPosicao16.MaxLength = 0
				colvarPosicao16.AutoIncrement = False
				colvarPosicao16.IsNullable = True
				colvarPosicao16.IsPrimaryKey = False
				colvarPosicao16.IsForeignKey = False
				colvarPosicao16.IsReadOnly = False
				schema.Columns.Add(colvarPosicao16)

				' Position 39 (22 + 17).
				Dim colvarPosicao17 As New TableSchema.TableColumn(schema)
				colvarPosicao17.ColumnName = "Posicao17"
				colvarPosicao17.DataType = DbType.String
				colvarPosicao17.MaxLength = 0
				colvarPosicao17.AutoIncrement = False
				colvarPosicao17.IsNullable = True
				colvarPosicao17.IsPrimaryKey = False
				colvarPosicao17.IsForeignKey = False
				colvarPosicao17.IsReadOnly = False
				schema.Columns.Add(colvarPosicao17)

				' Position 40 (22 + 18).
				Dim colvarPosicao18 As New TableSchema.TableColumn(schema)
				colvarPosicao18.ColumnName = "Posicao18"
				colvarPosicao18.DataType = DbType.String
				colvarPosicao18.MaxLength = 0
				colvarPosicao18.AutoIncrement = False
				colvarPosicao18.IsNullable = True
				colvarPosicao18.IsPrimaryKey = False
				colvarPosicao18.IsForeignKey = False
				colvarPosicao18.IsReadOnly = False
				schema.Columns.Add(colvarPosicao18)

				' Position 41 (22 + 19).
				Dim colvarPosicao19 As New TableSchema.TableColumn(schema)
				colvarPosicao19.ColumnName = "Posicao19"
				colvarPosicao19.DataType = DbType.String
				colvarPosicao19.MaxLength = 0
				colvarPosicao19.AutoIncrement = False
				colvarPosicao19.IsNullable = True
				colvarPosicao19.IsPrimaryKey = False
				colvarPosicao19.IsForeignKey = False
				colvarPosicao19.IsReadOnly = False
				schema.Columns.Add(colvarPosicao19)

				' Position 42 (22 + 20).
				Dim colvarPosicao20 As New TableSchema.TableColumn(schema)
				colvarPosicao20.ColumnName = "Posicao20"
				colvarPosicao20.DataType = DbType.String
				colvarPosicao20.MaxLength = 0
				colvarPosicao20.AutoIncrement = False
				colvarPosicao20.IsNullable = True
				colvarPosicao20.IsPrimaryKey = False
				colvarPosicao20.IsForeignKey = False
				colvarPosicao20.IsReadOnly = False
				schema.Columns.Add(colvarPosicao20)

				' Position 43 (22 + 21).
				Dim colvarPosicao21 As New TableSchema.TableColumn(schema)
				colvarPosicao21.ColumnName = "Posicao21"
				colvarPosicao21.DataType = DbType.String
				colvarPosicao21.MaxLength = 0
				colvarPosicao21.AutoIncrement = False
				colvarPosicao21.IsNullable = True
				colvarPosicao21.IsPrimaryKey = False
				colvarPosicao21.IsForeignKey = False
				colvarPosicao21.IsReadOnly = False
				schema.Columns.Add(colvarPosicao21)

				' Position 44 (22 + 22).
				Dim colvarPosicao22 As New TableSchema.TableColumn(schema)
				colvarPosicao22.ColumnName = "Posicao22"
				colvarPosicao22.DataType = DbType.String
				colvarPosicao22.MaxLength = 0
				colvarPosicao22.AutoIncrement = False
				colvarPosicao22.IsNullable = True
				colvarPosicao22.IsPrimaryKey = False
				colvarPosicao22.IsForeignKey = False
				colvarPosicao22.IsReadOnly = False
				schema.Columns.Add(colvarPosicao22)

				' Position 45 (22 + 23).
				Dim colvarPosicao23 As New TableSchema.TableColumn(schema)
				colvarPosicao23.ColumnName = "Posicao23"
				colvarPosicao23.DataType = DbType.String
				colvarPosicao23.MaxLength = 0
				colvarPosicao23.AutoIncrement = False
				colvarPosicao23.IsNullable = True
				colvarPosicao23.IsPrimaryKey = False
				colvarPosicao23.IsForeignKey = False
				colvarPosicao23.IsReadOnly = False
				schema.Columns.Add(colvarPosicao23)

				' Position 46 (22 + 24).
				Dim colvarPosicao24 As New TableSchema.TableColumn(schema)
				colvarPosicao24.ColumnName = "Posicao24"
				colvarPosicao24.DataType = DbType.String
				colvarPosicao24.MaxLength = 0
				colvarPosicao24.AutoIncrement = False
				colvarPosicao24.IsNullable = True
				colvarPosicao24.IsPrimaryKey = False
				colvarPosicao24.IsForeignKey = False
				colvarPosicao24.IsReadOnly = False
				schema.Columns.Add(colvarPosicao24)

				' Position 47 (22 + 25).
				Dim colvarPosicao25 As New TableSchema.TableColumn(schema)
				colvarPosicao25.ColumnName = "Posicao25"
				colvarPosicao25.DataType = DbType.String
				colvarPosicao25.MaxLength = 0
				colvarPosicao25.AutoIncrement = False
				colvarPosicao25.IsNullable = True
				colvarPosicao25.IsPrimaryKey = False
				colvarPosicao25.IsForeignKey = False
				colvarPosicao25.IsReadOnly = False
				schema.Columns.Add(colvarPosicao25)

				' Position 48 (22 + 26).
				Dim colvarPosicao26 As New TableSchema.TableColumn(schema)
				colvarPosicao26.ColumnName = "Posicao26"
				colvarPosicao26.DataType = DbType.String
				colvarPosicao26.MaxLength = 0
				colvarPosicao26.AutoIncrement = False
				colvarPosicao26.IsNullable = True
				colvarPosicao26.IsPrimaryKey = False
				colvarPosicao26.IsForeignKey = False
				colvarPosicao26.IsReadOnly = False
				schema.Columns.Add(colvarPosicao26)

				' Position 49 (22 + 27).
				Dim colvarPosicao27 As New TableSchema.TableColumn(schema)
				colvarPosicao27.ColumnName = "Posicao27"
				colvarPosicao27.DataType = DbType.String
				colvarPosicao27.MaxLength = 0
				colvarPosicao27.AutoIncrement = False
				colvarPosicao27.IsNullable = True
				colvarPosicao27.IsPrimaryKey = False
				colvarPosicao27.IsForeignKey = False
				colvarPosicao27.IsReadOnly = False
				schema.Columns.Add(colvarPosicao27)

				' Position 50 (22 + 28).
				Dim colvarPosicao28 As New TableSchema.TableColumn(schema)
				colvarPosicao28.ColumnName = "Posicao28"
				colvarPosicao28.DataType = DbType.String
				colvarPosicao28.MaxLength = 0
				colvarPosicao28.AutoIncrement = False
				colvarPosicao28.IsNullable = True
				colvarPosicao28.IsPrimaryKey = False
				colvarPosicao28.IsForeignKey = False
				colvarPosicao28.IsReadOnly = False
				schema.Columns.Add(colvarPosicao28)

				' Position 51 (22 + 29), the last string column. Integer columns resume at 52.
				Dim colvarPosicao29 As New TableSchema.TableColumn(schema)
				colvarPosicao29.ColumnName = "Posicao29"
				colvarPosicao29.DataType = DbType.String
				colvarPosicao29.MaxLength = 0
				colvarPosicao29.AutoIncrement = False
				colvarPosicao29.IsNullable = True
				colvarPosicao29.IsPrimaryKey = False
				colvarPosicao29.IsForeignKey = False
				colvarPosicao29.IsReadOnly = False
				schema.Columns.Add(colvarPosicao29)

				' Position 52, the first of three nullable Int32 columns that have only a Y form,
				' with no X partner. Their properties follow the same NULL-to-0 and HasValue
				' pattern as the pairs.
				Dim colvarPosicaoDominioFormacaoY As New TableSchema.TableColumn(schema)
				colvarPosicaoDominioFormacaoY.ColumnName = "PosicaoDominioFormacaoY"
				colvarPosicaoDominioFormacaoY.DataType = DbType.Int32
				colvarPosicaoDominioFormacaoY.MaxLength = 0
				colvarPosicaoDominioFormacaoY.AutoIncrement = False
				colvarPosicaoDominioFormacaoY.IsNullable = True
				colvarPosicaoDominioFormacaoY.IsPrimaryKey = False
				colvarPosicaoDominioFormacaoY.IsForeignKey = False
				colvarPosicaoDominioFormacaoY.IsReadOnly = False
				schema.Columns.Add(colvarPosicaoDominioFormacaoY)

				' Position 53. The column name spelling is used identically in the schema, the
				' property, the typed accessor and the Columns string, and all four must keep
				' matching.
				Dim colvarPosicaoClassicacaoY As New TableSchema.TableColumn(schema)
				colvarPosicaoClassicacaoY.ColumnName = "PosicaoClassicacaoY"
				colvarPosicaoClassicacaoY.DataType = DbType.Int32
				colvarPosicaoClassicacaoY.MaxLength = 0
				colvarPosicaoClassicacaoY.AutoIncrement = False
				colvarPosicaoClassicacaoY.IsNullable = True
				colvarPosicaoClassicacaoY.IsPrimaryKey = False
				colvarPosicaoClassicacaoY.IsForeignKey = False
				colvarPosicaoClassicacaoY.IsReadOnly = False
				schema.Columns.Add(colvarPosicaoClassicacaoY)

				' Position 54, the final column, making 55 in total. Any column added later should
				' be appended after this one so that existing indexes stay valid.
				Dim colvarPosicaoDuracaoY As New TableSchema.TableColumn(schema)
				colvarPosicaoDuracaoY.ColumnName = "PosicaoDuracaoY"
				colvarPosicaoDuracaoY.DataType = DbType.Int32
				colvarPosicaoDuracaoY.MaxLength = 0
				colvarPosicaoDuracaoY.AutoIncrement = False
				colvarPosicaoDuracaoY.IsNullable = True
				colvarPosicaoDuracaoY.IsPrimaryKey = False
				colvarPosicaoDuracaoY.IsForeignKey = False
				colvarPosicaoDuracaoY.IsReadOnly = False
				schema.Columns.Add(colvarPosicaoDuracaoY)

				' The schema is published only after all 55 columns are in place. Until this line,
				' the Schema property still sees Nothing rather than a partly filled table.
				BaseSchema = schema
				' Registers the finished schema with the same provider named at construction,
				' keyed by the table name. Provider-level code that looks the table up by name can
				' then find this definition.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_ConfiguracaoCertificadoProfijFolha1", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table. It reads the lazy Schema property, so it builds the
		''' schema on first use and needs no instance. Each call creates a separate Query object.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute name uses Pk casing while the database column string uses PK. The
		''' serialized name and the column name are separate, and only the Columns string has to
		''' match the schema.
		''' </summary>
		<XmlAttribute("Pk_ConfiguracaoCertificadoProfijFolha1")> _
		Public Property Pk_ConfiguracaoCertificadoProfijFolha1() As Integer
			Get
				' Read as a plain Integer, not Nullable, because the key column is declared not
				' nullable. Unlike the other integer properties, there is no NULL-to-0 branch and
				' no HasValue companion.
				Return GetColumnValue(Of Integer)(Columns.Pk_ConfiguracaoCertificadoProfijFolha1)
			End Get
			Set(ByVal value As Integer)
				' Writes through the same Columns string as the getter. Because the column
				' auto-increments, a value set here on a new record competes with the one the
				' database assigns.
				SetColumnValue(Columns.Pk_ConfiguracaoCertificadoProfijFolha1, value)
			End Set
		End Property

		''' <summary>
		''' For the X/Y columns, the integer property hides NULL: a database NULL and a stored 0
		''' both read as 0. For example, NULL gives 0 with NomeDiplomadoXHasValue False, while a
		''' stored 0 gives 0 with HasValue True. Use the HasValue property to tell them apart.
		''' </summary>
		<XmlAttribute("NomeDiplomadoX")> _
		Public Property NomeDiplomadoX() As Integer
			Get
				' Read as Nullable because the schema marks the column nullable. Reading it
				' straight into Integer would have to cope with a NULL value, which this two-step
				' read avoids.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NomeDiplomadoX)
				If columnValue Is Nothing Then
					' The fallback for NULL. Changing it changes what every caller sees for an
					' unset value, but does not change what is stored.
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Always stores a concrete integer and never NULL. Setting 0 here makes HasValue
				' True. The only way to return the column to NULL is NomeDiplomadoXHasValue =
				' False.
				SetColumnValue(Columns.NomeDiplomadoX, value)
			End Set
		End Property

		''' <summary>
		''' Marked XmlIgnore, so XML serialization writes only the integer attribute. A NULL column
		''' is written as 0, and after a round trip through XML it is no longer distinguishable from
		''' a stored 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property NomeDiplomadoXHasValue() As Boolean
			Get
				' Reports whether the underlying column currently holds NULL. This is the only
				' member that can tell NULL from 0, because the integer getter folds both to 0.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NomeDiplomadoX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first so that True can leave an existing value alone.
				' Example: the column holds 5; True keeps 5, False sets NULL, and a later True
				' stores 0, not the old 5.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NomeDiplomadoX)
				If Not value Then
					' Passing Nothing stores a NULL in the column, after which NomeDiplomadoX
					' reads 0 and this property reads False.
					SetColumnValue(Columns.NomeDiplomadoX, Nothing)
				ElseIf columnValue Is Nothing Then
					' Only reached when value is True and the column is currently NULL. It fills
					' in 0 so that HasValue becomes True. A column that already holds a value is
					' not touched.
					SetColumnValue(Columns.NomeDiplomadoX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 pattern as NomeDiplomadoX, backed by the column at position 2. The
		''' companion NomeDiplomadoYHasValue distinguishes NULL from 0.
		''' </summary>
		<XmlAttribute("NomeDiplomadoY")> _
		Public Property NomeDiplomadoY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NomeDiplomadoY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NomeDiplomadoY, value)
			End Set
		End Property

		''' <summary>
		''' Companion of NomeDiplomadoY. False clears the column to NULL; True stores 0 only when it
		''' is currently NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property NomeDiplomadoYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NomeDiplomadoY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NomeDiplomadoY)
				If Not value Then
					SetColumnValue(Columns.NomeDiplomadoY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NomeDiplomadoY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of the nullable column at position 3. NULL reads as 0, and the setter
		''' always stores a concrete value.
		''' </summary>
		<XmlAttribute("ConcelhoDiplomadoX")> _
		Public Property ConcelhoDiplomadoX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ConcelhoDiplomadoX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ConcelhoDiplomadoX, value)
			End Set
		End Property

		''' <summary>
		''' Companion of ConcelhoDiplomadoX. It is excluded from XML, so a NULL is serialized as
		''' ConcelhoDiplomadoX = 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property ConcelhoDiplomadoXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ConcelhoDiplomadoX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ConcelhoDiplomadoX)
				If Not value Then
					SetColumnValue(Columns.ConcelhoDiplomadoX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ConcelhoDiplomadoX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 4, with the same NULL-as-0 reading.
		''' </summary>
		<XmlAttribute("ConcelhoDiplomadoY")> _
		Public Property ConcelhoDiplomadoY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ConcelhoDiplomadoY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ConcelhoDiplomadoY, value)
			End Set
		End Property

		''' <summary>
		''' Companion of ConcelhoDiplomadoY, following the same True/False rules as
		''' NomeDiplomadoXHasValue.
		''' </summary>
		<XmlIgnore()> _
		Public Property ConcelhoDiplomadoYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ConcelhoDiplomadoY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ConcelhoDiplomadoY)
				If Not value Then
					SetColumnValue(Columns.ConcelhoDiplomadoY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ConcelhoDiplomadoY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 5. Although the name mentions a date, the value is read and
		''' written as an Integer, matching the Int32 column type.
		''' </summary>
		<XmlAttribute("DataNascimentoDiplomadoX")> _
		Public Property DataNascimentoDiplomadoX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DataNascimentoDiplomadoX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.DataNascimentoDiplomadoX, value)
			End Set
		End Property

		''' <summary>
		''' Companion of DataNascimentoDiplomadoX. Setting it True on a NULL column stores 0, not a
		''' date.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataNascimentoDiplomadoXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DataNascimentoDiplomadoX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DataNascimentoDiplomadoX)
				If Not value Then
					SetColumnValue(Columns.DataNascimentoDiplomadoX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataNascimentoDiplomadoX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 6, with NULL reading as 0.
		''' </summary>
		<XmlAttribute("DataNascimentoDiplomadoY")> _
		Public Property DataNascimentoDiplomadoY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DataNascimentoDiplomadoY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.DataNascimentoDiplomadoY, value)
			End Set
		End Property

		''' <summary>
		''' Companion of DataNascimentoDiplomadoY.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataNascimentoDiplomadoYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DataNascimentoDiplomadoY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DataNascimentoDiplomadoY)
				If Not value Then
					SetColumnValue(Columns.DataNascimentoDiplomadoY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataNascimentoDiplomadoY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 7, with NULL reading as 0.
		''' </summary>
		<XmlAttribute("NumeroCCX")> _
		Public Property NumeroCCX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroCCX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroCCX, value)
			End Set
		End Property

		''' <summary>
		''' Companion of NumeroCCX. Check it before trusting a 0 returned by NumeroCCX.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroCCXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroCCX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroCCX)
				If Not value Then
					SetColumnValue(Columns.NumeroCCX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroCCX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 8.
		''' </summary>
		<XmlAttribute("NumeroCCY")> _
		Public Property NumeroCCY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroCCY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroCCY, value)
			End Set
		End Property

		''' <summary>
		''' Companion of NumeroCCY.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroCCYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroCCY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroCCY)
				If Not value Then
					SetColumnValue(Columns.NumeroCCY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroCCY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 9.
		''' </summary>
		<XmlAttribute("LocalCCX")> _
		Public Property LocalCCX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.LocalCCX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.LocalCCX, value)
			End Set
		End Property

		''' <summary>
		''' Companion of LocalCCX.
		''' </summary>
		<XmlIgnore()> _
		Public Property LocalCCXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.LocalCCX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.LocalCCX)
				If Not value Then
					SetColumnValue(Columns.LocalCCX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LocalCCX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 10.
		''' </summary>
		<XmlAttribute("LocalCCY")> _
		Public Property LocalCCY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.LocalCCY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.LocalCCY, value)
			End Set
		End Property

		''' <summary>
		''' Companion of LocalCCY.
		''' </summary>
		<XmlIgnore()> _
		Public Property LocalCCYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.LocalCCY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.LocalCCY)
				If Not value Then
					SetColumnValue(Columns.LocalCCY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LocalCCY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 11, stored as Int32 despite the name.
		''' </summary>
		<XmlAttribute("DataCCX")> _
		Public Property DataCCX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DataCCX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.DataCCX, value)
			End Set
		End Property

		''' <summary>
		''' Companion of DataCCX.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataCCXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DataCCX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DataCCX)
				If Not value Then
					SetColumnValue(Columns.DataCCX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataCCX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 12.
		''' </summary>
		<XmlAttribute("DataCCY")> _
		Public Property DataCCY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DataCCY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.DataCCY, value)
			End Set
		End Property

		''' <summary>
		''' Companion of DataCCY.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataCCYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DataCCY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DataCCY)
				If Not value Then
					SetColumnValue(Columns.DataCCY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataCCY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 13.
		''' </summary>
		<XmlAttribute("EscolaX")> _
		Public Property EscolaX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscolaX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.EscolaX, value)
			End Set
		End Property

		''' <summary>
		''' Companion of EscolaX.
		''' </summary>
		<XmlIgnore()> _
		Public Property EscolaXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.EscolaX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscolaX)
				If Not value Then
					SetColumnValue(Columns.EscolaX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EscolaX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 14.
		''' </summary>
		<XmlAttribute("EscolaY")> _
		Public Property EscolaY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscolaY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.EscolaY, value)
			End Set
		End Property

		''' <summary>
		''' Companion of EscolaY.
		''' </summary>
		<XmlIgnore()> _
		Public Property EscolaYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.EscolaY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscolaY)
				If Not value Then
					SetColumnValue(Columns.EscolaY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EscolaY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 15.
		''' </summary>
		<XmlAttribute("ProfissaoX")> _
		Public Property ProfissaoX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ProfissaoX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ProfissaoX, value)
			End Set
		End Property

		''' <summary>
		''' Companion of ProfissaoX.
		''' </summary>
		<XmlIgnore()> _
		Public Property ProfissaoXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ProfissaoX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ProfissaoX)
				If Not value Then
					SetColumnValue(Columns.ProfissaoX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ProfissaoX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 16.
		''' </summary>
		<XmlAttribute("ProfissaoY")> _
		Public Property ProfissaoY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ProfissaoY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ProfissaoY, value)
			End Set
		End Property

		''' <summary>
		''' Companion of ProfissaoY.
		''' </summary>
		<XmlIgnore()> _
		Public Property ProfissaoYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ProfissaoY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ProfissaoY)
				If Not value Then
					SetColumnValue(Columns.ProfissaoY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ProfissaoY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 17.
		''' </summary>
		<XmlAttribute("TipoX")> _
		Public Property TipoX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TipoX, value)
			End Set
		End Property

		''' <summary>
		''' Companion of TipoX.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TipoX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoX)
				If Not value Then
					SetColumnValue(Columns.TipoX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 18.
		''' </summary>
		<XmlAttribute("TipoY")> _
		Public Property TipoY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TipoY, value)
			End Set
		End Property

		''' <summary>
		''' Companion of TipoY.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TipoY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoY)
				If Not value Then
					SetColumnValue(Columns.TipoY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 19.
		''' </summary>
		<XmlAttribute("NivelX")> _
		Public Property NivelX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NivelX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NivelX, value)
			End Set
		End Property

		''' <summary>
		''' Companion of NivelX.
		''' </summary>
		<XmlIgnore()> _
		Public Property NivelXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NivelX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NivelX)
				If Not value Then
					SetColumnValue(Columns.NivelX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NivelX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 20.
		''' </summary>
		<XmlAttribute("NivelY")> _
		Public Property NivelY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NivelY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NivelY, value)
			End Set
		End Property

		''' <summary>
		''' Companion of NivelY.
		''' </summary>
		<XmlIgnore()> _
		Public Property NivelYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NivelY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NivelY)
				If Not value Then
					SetColumnValue(Columns.NivelY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NivelY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 21, the last X column.
		''' </summary>
		<XmlAttribute("PortariaX")> _
		Public Property PortariaX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PortariaX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.PortariaX, value)
			End Set
		End Property

		''' <summary>
		''' Companion of PortariaX.
		''' </summary>
		<XmlIgnore()> _
		Public Property PortariaXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.PortariaX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PortariaX)
				If Not value Then
					SetColumnValue(Columns.PortariaX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PortariaX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 22, the last paired Y column.
		''' </summary>
		<XmlAttribute("PortariaY")> _
		Public Property PortariaY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PortariaY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.PortariaY, value)
			End Set
		End Property

		''' <summary>
		''' Companion of PortariaY. It is the last HasValue property before the string block, which
		''' has none.
		''' </summary>
		<XmlIgnore()> _
		Public Property PortariaYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.PortariaY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PortariaY)
				If Not value Then
					SetColumnValue(Columns.PortariaY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PortariaY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The string columns get no NULL mapping and no HasValue companion. A database NULL comes
		''' back as Nothing, so callers must handle Nothing themselves. Because XmlSerializer omits
		''' a null string attribute, a NULL Posicao value is simply absent from the XML.
		''' </summary>
		<XmlAttribute("Posicao1")> _
		Public Property Posicao1() As String
			Get
				' Read directly as String. Unlike the integer getters, it does not substitute an
				' empty string or any other default for NULL.
				Return GetColumnValue(Of String)(Columns.Posicao1)
			End Get
			Set(ByVal value As String)
				' Stores whatever string is given. Assigning Nothing writes NULL, which is how a
				' Posicao column is cleared, since no HasValue setter exists for strings.
				SetColumnValue(Columns.Posicao1, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 24, with the same Nothing-for-NULL behaviour as Posicao1.
		''' </summary>
		<XmlAttribute("Posicao2")> _
		Public Property Posicao2() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao2)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao2, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 25.
		''' </summary>
		<XmlAttribute("Posicao3")> _
		Public Property Posicao3() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao3)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao3, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 26.
		''' </summary>
		<XmlAttribute("Posicao4")> _
		Public Property Posicao4() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao4)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao4, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 27.
		''' </summary>
		<XmlAttribute("Posicao5")> _
		Public Property Posicao5() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao5)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao5, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 28.
		''' </summary>
		<XmlAttribute("Posicao6")> _
		Public Property Posicao6() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao6)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao6, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 29.
		''' </summary>
		<XmlAttribute("Posicao7")> _
		Public Property Posicao7() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao7)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao7, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 30.
		''' </summary>
		<XmlAttribute("Posicao8")> _
		Public Property Posicao8() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao8)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao8, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 31.
		''' </summary>
		<XmlAttribute("Posicao9")> _
		Public Property Posicao9() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao9)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao9, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 32.
		''' </summary>
		<XmlAttribute("Posicao10")> _
		Public Property Posicao10() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao10)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao10, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 33.
		''' </summary>
		<XmlAttribute("Posicao11")> _
		Public Property Posicao11() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao11)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao11, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 34.
		''' </summary>
		<XmlAttribute("Posicao12")> _
		Public Property Posicao12() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao12)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao12, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 35.
		''' </summary>
		<XmlAttribute("Posicao13")> _
		Public Property Posicao13() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao13)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao13, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 36.
		''' </summary>
		<XmlAttribute("Posicao14")> _
		Public Property Posicao14() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao14)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao14, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 37.
		''' </summary>
		<XmlAttribute("Posicao15")> _
		Public Property Posicao15() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao15)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao15, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 38.
		''' </summary>
		<XmlAttribute("Posicao16")> _
		Public Property Posicao16() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao16)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao16, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 39.
		''' </summary>
		<XmlAttribute("Posicao17")> _
		Public Property Posicao17() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao17)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao17, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 40.
		''' </summary>
		<XmlAttribute("Posicao18")> _
		Public Property Posicao18() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao18)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao18, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 41.
		''' </summary>
		<XmlAttribute("Posicao19")> _
		Public Property Posicao19() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao19)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao19, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 42.
		''' </summary>
		<XmlAttribute("Posicao20")> _
		Public Property Posicao20() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao20)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao20, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 43.
		''' </summary>
		<XmlAttribute("Posicao21")> _
		Public Property Posicao21() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao21)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao21, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 44.
		''' </summary>
		<XmlAttribute("Posicao22")> _
		Public Property Posicao22() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao22)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao22, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 45.
		''' </summary>
		<XmlAttribute("Posicao23")> _
		Public Property Posicao23() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao23)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao23, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 46.
		''' </summary>
		<XmlAttribute("Posicao24")> _
		Public Property Posicao24() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao24)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao24, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 47.
		''' </summary>
		<XmlAttribute("Posicao25")> _
		Public Property Posicao25() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao25)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao25, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 48.
		''' </summary>
		<XmlAttribute("Posicao26")> _
		Public Property Posicao26() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao26)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao26, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 49.
		''' </summary>
		<XmlAttribute("Posicao27")> _
		Public Property Posicao27() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao27)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao27, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 50.
		''' </summary>
		<XmlAttribute("Posicao28")> _
		Public Property Posicao28() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao28)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao28, value)
			End Set
		End Property

		''' <summary>
		''' Backed by position 51, the last string column. The properties after it return to the
		''' integer pattern.
		''' </summary>
		<XmlAttribute("Posicao29")> _
		Public Property Posicao29() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao29)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao29, value)
			End Set
		End Property

		''' <summary>
		''' The first of the three Y-only integers, at position 52. NULL reads as 0, exactly as for
		''' the X/Y pairs.
		''' </summary>
		<XmlAttribute("PosicaoDominioFormacaoY")> _
		Public Property PosicaoDominioFormacaoY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoDominioFormacaoY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.PosicaoDominioFormacaoY, value)
			End Set
		End Property

		''' <summary>
		''' Companion of PosicaoDominioFormacaoY. False sets NULL; True fills 0 only when the column
		''' is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property PosicaoDominioFormacaoYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoDominioFormacaoY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoDominioFormacaoY)
				If Not value Then
					SetColumnValue(Columns.PosicaoDominioFormacaoY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PosicaoDominioFormacaoY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 53. The property name must keep the same spelling as the
		''' Columns string it passes.
		''' </summary>
		<XmlAttribute("PosicaoClassicacaoY")> _
		Public Property PosicaoClassicacaoY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoClassicacaoY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.PosicaoClassicacaoY, value)
			End Set
		End Property

		''' <summary>
		''' Companion of PosicaoClassicacaoY.
		''' </summary>
		<XmlIgnore()> _
		Public Property PosicaoClassicacaoYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoClassicacaoY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoClassicacaoY)
				If Not value Then
					SetColumnValue(Columns.PosicaoClassicacaoY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PosicaoClassicacaoY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Integer view of position 54, the last column in the schema.
		''' </summary>
		<XmlAttribute("PosicaoDuracaoY")> _
		Public Property PosicaoDuracaoY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoDuracaoY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.PosicaoDuracaoY, value)
			End Set
		End Property

		''' <summary>
		''' Companion of PosicaoDuracaoY, and the last of the 26 HasValue properties, one for each
		''' nullable integer column.
		''' </summary>
		<XmlIgnore()> _
		Public Property PosicaoDuracaoYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoDuracaoY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoDuracaoY)
				If Not value Then
					SetColumnValue(Columns.PosicaoDuracaoY, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PosicaoDuracaoY, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed accessors fetch columns by position rather than by name, through the lazy
		''' Schema property. Each index is tied to the order of Add calls in GetTableSchema; for
		''' example, NomeDiplomadoXColumn returns index 1 because that column was added second.
		''' </summary>
		Public Shared ReadOnly Property Pk_ConfiguracaoCertificadoProfijFolha1Column() As TableSchema.TableColumn
			Get
				' Index 0 is the key, the first column added.
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1, the first X column.
		''' </summary>
		Public Shared ReadOnly Property NomeDiplomadoXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2.
		''' </summary>
		Public Shared ReadOnly Property NomeDiplomadoYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3.
		''' </summary>
		Public Shared ReadOnly Property ConcelhoDiplomadoXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4.
		''' </summary>
		Public Shared ReadOnly Property ConcelhoDiplomadoYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5.
		''' </summary>
		Public Shared ReadOnly Property DataNascimentoDiplomadoXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6.
		''' </summary>
		Public Shared ReadOnly Property DataNascimentoDiplomadoYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7.
		''' </summary>
		Public Shared ReadOnly Property NumeroCCXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8.
		''' </summary>
		Public Shared ReadOnly Property NumeroCCYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9.
		''' </summary>
		Public Shared ReadOnly Property LocalCCXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10.
		''' </summary>
		Public Shared ReadOnly Property LocalCCYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Index 11.
		''' </summary>
		Public Shared ReadOnly Property DataCCXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Index 12.
		''' </summary>
		Public Shared ReadOnly Property DataCCYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13.
		''' </summary>
		Public Shared ReadOnly Property EscolaXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Index 14.
		''' </summary>
		Public Shared ReadOnly Property EscolaYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		''' <summary>
		''' Index 15.
		''' </summary>
		Public Shared ReadOnly Property ProfissaoXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		''' <summary>
		''' Index 16.
		''' </summary>
		Public Shared ReadOnly Property ProfissaoYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		''' <summary>
		''' Index 17.
		''' </summary>
		Public Shared ReadOnly Property TipoXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		''' <summary>
		''' Index 18.
		''' </summary>
		Public Shared ReadOnly Property TipoYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		''' <summary>
		''' Index 19.
		''' </summary>
		Public Shared ReadOnly Property NivelXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		''' <summary>
		''' Index 20.
		''' </summary>
		Public Shared ReadOnly Property NivelYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		''' <summary>
		''' Index 21.
		''' </summary>
		Public Shared ReadOnly Property PortariaXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		''' <summary>
		''' Index 22, the last index of the X/Y block.
		''' </summary>
		Public Shared ReadOnly Property PortariaYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		''' <summary>
		''' Index 23 = 22 + 1. The PosicaoN accessors all follow index 22 + N.
		''' </summary>
		Public Shared ReadOnly Property Posicao1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		''' <summary>
		''' 22 + 2 = 24.
		''' </summary>
		Public Shared ReadOnly Property Posicao2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		''' <summary>
		''' 22 + 3 = 25.
		''' </summary>
		Public Shared ReadOnly Property Posicao3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		''' <summary>
		''' 22 + 4 = 26.
		''' </summary>
		Public Shared ReadOnly Property Posicao4Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		''' <summary>
		''' 22 + 5 = 27.
		''' </summary>
		Public Shared ReadOnly Property Posicao5Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		''' <summary>
		''' 22 + 6 = 28.
		''' </summary>
		Public Shared ReadOnly Property Posicao6Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		''' <summary>
		''' 22 + 7 = 29.
		''' </summary>
		Public Shared ReadOnly Property Posicao7Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		''' <summary>
		''' 22 + 8 = 30.
		''' </summary>
		Public Shared ReadOnly Property Posicao8Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		''' <summary>
		''' 22 + 9 = 31.
		''' </summary>
		Public Shared ReadOnly Property Posicao9Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(31)
			End Get
		End Property

		''' <summary>
		''' 22 + 10 = 32.
		''' </summary>
		Public Shared ReadOnly Property Posicao10Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(32)
			End Get
		End Property

		''' <summary>
		''' 22 + 11 = 33.
		''' </summary>
		Public Shared ReadOnly Property Posicao11Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(33)
			End Get
		End Property

		''' <summary>
		''' 22 + 12 = 34.
		''' </summary>
		Public Shared ReadOnly Property Posicao12Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(34)
			End Get
		End Property

		''' <summary>
		''' 22 + 13 = 35.
		''' </summary>
		Public Shared ReadOnly Property Posicao13Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(35)
			End Get
		End Property

		''' <summary>
		''' 22 + 14 = 36.
		''' </summary>
		Public Shared ReadOnly Property Posicao14Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(36)
			End Get
		End Property

		''' <summary>
		''' 22 + 15 = 37.
		''' </summary>
		Public Shared ReadOnly Property Posicao15Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(37)
			End Get
		End Property

		''' <summary>
		''' 22 + 16 = 38.
		''' </summary>
		Public Shared ReadOnly Property Posicao16Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(38)
			End Get
		End Property

		''' <summary>
		''' 22 + 17 = 39.
		''' </summary>
		Public Shared ReadOnly Property Posicao17Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(39)
			End Get
		End Property

		''' <summary>
		''' 22 + 18 = 40.
		''' </summary>
		Public Shared ReadOnly Property Posicao18Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(40)
			End Get
		End Property

		''' <summary>
		''' 22 + 19 = 41.
		''' </summary>
		Public Shared ReadOnly Property Posicao19Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(41)
			End Get
		End Property

		''' <summary>
		''' 22 + 20 = 42.
		''' </summary>
		Public Shared ReadOnly Property Posicao20Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(42)
			End Get
		End Property

		''' <summary>
		''' 22 + 21 = 43.
		''' </summary>
		Public Shared ReadOnly Property Posicao21Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(43)
			End Get
		End Property

		''' <summary>
		''' 22 + 22 = 44.
		''' </summary>
		Public Shared ReadOnly Property Posicao22Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(44)
			End Get
		End Property

		''' <summary>
		''' 22 + 23 = 45.
		''' </summary>
		Public Shared ReadOnly Property Posicao23Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(45)
			End Get
		End Property

		''' <summary>
		''' 22 + 24 = 46.
		''' </summary>
		Public Shared ReadOnly Property Posicao24Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(46)
			End Get
		End Property

		''' <summary>
		''' 22 + 25 = 47.
		''' </summary>
		Public Shared ReadOnly Property Posicao25Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(47)
			End Get
		End Property

		''' <summary>
		''' 22 + 26 = 48.
		''' </summary>
		Public Shared ReadOnly Property Posicao26Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(48)
			End Get
		End Property

		''' <summary>
		''' 22 + 27 = 49.
		''' </summary>
		Public Shared ReadOnly Property Posicao27Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(49)
			End Get
		End Property

		''' <summary>
		''' 22 + 28 = 50.
		''' </summary>
		Public Shared ReadOnly Property Posicao28Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(50)
			End Get
		End Property

		''' <summary>
		''' 22 + 29 = 51, the last string column.
		''' </summary>
		Public Shared ReadOnly Property Posicao29Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(51)
			End Get
		End Property

		''' <summary>
		''' Index 52, the first Y-only integer column, directly after the string block.
		''' </summary>
		Public Shared ReadOnly Property PosicaoDominioFormacaoYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(52)
			End Get
		End Property

		''' <summary>
		''' Index 53.
		''' </summary>
		Public Shared ReadOnly Property PosicaoClassicacaoYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(53)
			End Get
		End Property

		''' <summary>
		''' Index 54, the highest valid index. The collection holds 55 columns, numbered 0 to 54.
		''' </summary>
		Public Shared ReadOnly Property PosicaoDuracaoYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(54)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Shared name strings that every property passes to GetColumnValue and SetColumnValue.
		''' Callers can also pass them to the column-value constructor. Each string must equal a
		''' ColumnName given in GetTableSchema, because values are looked up by these names rather
		''' than by position.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The value keeps the PK_ prefix of the schema's ColumnName even though the member and
			''' the property use Pk_. The string, not the member name, is what must match the
			''' schema.
			''' </summary>
			Public Shared Pk_ConfiguracaoCertificadoProfijFolha1 As String = "PK_ConfiguracaoCertificadoProfijFolha1"
			''' <summary>
			''' The X/Y strings run in the same order as the schema build, which makes it easy to
			''' check each name against its ColumnName assignment.
			''' </summary>
			Public Shared NomeDiplomadoX As String = "NomeDiplomadoX"
			Public Shared NomeDiplomadoY As String = "NomeDiplomadoY"
			Public Shared ConcelhoDiplomadoX As String = "ConcelhoDiplomadoX"
			Public Shared ConcelhoDiplomadoY As String = "ConcelhoDiplomadoY"
			Public Shared DataNascimentoDiplomadoX As String = "DataNascimentoDiplomadoX"
			Public Shared DataNascimentoDiplomadoY As String = "DataNascimentoDiplomadoY"
			Public Shared NumeroCCX As String = "NumeroCCX"
			Public Shared NumeroCCY As String = "NumeroCCY"
			Public Shared LocalCCX As String = "LocalCCX"
			Public Shared LocalCCY As String = "LocalCCY"
			Public Shared DataCCX As String = "DataCCX"
			Public Shared DataCCY As String = "DataCCY"
			Public Shared EscolaX As String = "EscolaX"
			Public Shared EscolaY As String = "EscolaY"
			Public Shared ProfissaoX As String = "ProfissaoX"
			Public Shared ProfissaoY As String = "ProfissaoY"
			Public Shared TipoX As String = "TipoX"
			Public Shared TipoY As String = "TipoY"
			Public Shared NivelX As String = "NivelX"
			Public Shared NivelY As String = "NivelY"
			Public Shared PortariaX As String = "PortariaX"
			Public Shared PortariaY As String = "PortariaY"
			''' <summary>
			''' The first of the 29 Posicao strings, read by the String properties, which have no
			''' NULL mapping.
			''' </summary>
			Public Shared Posicao1 As String = "Posicao1"
			Public Shared Posicao2 As String = "Posicao2"
			Public Shared Posicao3 As String = "Posicao3"
			Public Shared Posicao4 As String = "Posicao4"
			Public Shared Posicao5 As String = "Posicao5"
			Public Shared Posicao6 As String = "Posicao6"
			Public Shared Posicao7 As String = "Posicao7"
			Public Shared Posicao8 As String = "Posicao8"
			Public Shared Posicao9 As String = "Posicao9"
			Public Shared Posicao10 As String = "Posicao10"
			Public Shared Posicao11 As String = "Posicao11"
			Public Shared Posicao12 As String = "Posicao12"
			Public Shared Posicao13 As String = "Posicao13"
			Public Shared Posicao14 As String = "Posicao14"
			Public Shared Posicao15 As String = "Posicao15"
			Public Shared Posicao16 As String = "Posicao16"
			Public Shared Posicao17 As String = "Posicao17"
			Public Shared Posicao18 As String = "Posicao18"
			Public Shared Posicao19 As String = "Posicao19"
			Public Shared Posicao20 As String = "Posicao20"
			Public Shared Posicao21 As String = "Posicao21"
			Public Shared Posicao22 As String = "Posicao22"
			Public Shared Posicao23 As String = "Posicao23"
			Public Shared Posicao24 As String = "Posicao24"
			Public Shared Posicao25 As String = "Posicao25"
			Public Shared Posicao26 As String = "Posicao26"
			Public Shared Posicao27 As String = "Posicao27"
			Public Shared Posicao28 As String = "Posicao28"
			''' <summary>
			''' The last Posicao string. The three names that follow belong to the Y-only integer
			''' columns.
			''' </summary>
			Public Shared Posicao29 As String = "Posicao29"
			''' <summary>
			''' Y-only name, matching the ColumnName at schema position 52.
			''' </summary>
			Public Shared PosicaoDominioFormacaoY As String = "PosicaoDominioFormacaoY"
			''' <summary>
			''' Matches the ColumnName at position 53, spelled exactly as in the schema.
			''' </summary>
			Public Shared PosicaoClassicacaoY As String = "PosicaoClassicacaoY"
			''' <summary>
			''' Matches the ColumnName at position 54, the last column in the schema.
			''' </summary>
			Public Shared PosicaoDuracaoY As String = "PosicaoDuracaoY"
		End Structure
#End Region
	End Class
End Namespace
