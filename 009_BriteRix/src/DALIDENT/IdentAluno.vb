Imports System.Xml.Serialization
Imports SubSonic
Imports SubSonic.Utilities

Namespace DALIDENT
    ''' <summary>
    ''' ActiveRecord class which wraps the I_IdentAluno table.
    ''' </summary>
    <Serializable()> _
    Public Class IdentAluno
        Inherits ActiveRecord(Of IdentAluno)
#Region ".ctors and Default Settings"

        ''' <summary>
        ''' Builds the schema first, because the defaults and every property setter work against its
        ''' column list. Defaults are applied next. MarkNew comes last so that Save treats the
        ''' object as a row to insert.
        ''' </summary>
        Public Sub New()
            ' Must run before anything touches a column. The column collection that SetDefaults
            ' and SetColumnValue rely on only exists once the schema has been built.
            SetSQLProps()
            ' Runs after the schema exists and before MarkNew. Insert then assigns every column
            ' except PK_IdentAluno, so on that path each default is overwritten. Only a caller
            ' that uses this constructor directly keeps the defaults for the columns it leaves
            ' unassigned.
            InitSetDefaults()
            ' Insert starts from this constructor and depends on this flag to produce an insert.
            ' Update starts here too and undoes it by setting IsNew to False before saving.
            MarkNew()
        End Sub

        ''' <summary>
        ''' New-row constructor that skips InitSetDefaults. With useDatabaseDefaults False no
        ''' defaults are applied at all. With True, ForceDefaults supplies them instead of
        ''' SetDefaults.
        ''' </summary>
        Public Sub New(ByVal useDatabaseDefaults As Boolean)
            ' Same first step as in every other constructor here. ForceDefaults, when it runs, and
            ' MarkNew both act on a record whose table definition is already built.
            SetSQLProps()
            ' Only path in this class that reaches ForceDefaults; the other constructors always go
            ' through SetDefaults.
            If useDatabaseDefaults Then
                ' The Boolean chooses between exactly two outcomes. True runs this one call to
                ' supply starting values; False sends the record straight to MarkNew with no
                ' default step from this class at all.
                ForceDefaults()
            End If
            ' Marked new whether or not defaults were forced, so a Save after this constructor
            ' inserts.
            MarkNew()
        End Sub

        ''' <summary>
        ''' Single call site for SetDefaults, shared by the default, key and column constructors.
        ''' The useDatabaseDefaults constructor is the only one that bypasses it.
        ''' </summary>
        Private Sub InitSetDefaults()
            ' Takes no arguments, so the values it applies cannot depend on anything passed to a
            ' constructor. In the loading constructors they are in place before the row is read;
            ' in the default constructor they are in place before MarkNew.
            SetDefaults()
        End Sub

        ''' <summary>
        ''' Loads an existing row by primary key. Defaults are applied before the load, so loaded
        ''' values replace them and not the reverse. MarkNew is not called here.
        ''' </summary>
        Public Sub New(ByVal keyID As Object)
            ' LoadByKey has to find the row through the table's primary key, which GetTableSchema
            ' declares as PK_IdentAluno, so the definition is built before the lookup.
            SetSQLProps()
            ' Must stay ahead of LoadByKey; moving it after the load would overwrite the loaded
            ' values with defaults.
            InitSetDefaults()
            ' keyID is typed Object and is handed on with no conversion or check in this class.
            ' Matching it against the Int32 key column is left to the base class.
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads by any one column. columnName should be taken from the Columns structure so that
        ''' it matches the schema's spelling exactly, for example Columns.NFiscal.
        ''' </summary>
        Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
            ' The definition built here gives columnName its meaning. The names that match a
            ' column are the ColumnName strings declared in GetTableSchema and repeated in the
            ' Columns structure.
            SetSQLProps()
            ' Same ordering rule as the key constructor: defaults first, then the load replaces
            ' them.
            InitSetDefaults()
            ' columnValue is passed as Object with no conversion, so its type has to suit the
            ' named column: for example an Integer with Columns.NFiscal, or a String with
            ' Columns.Nome.
            LoadByParam(columnName, columnValue)
        End Sub

        ''' <summary>
        ''' Called by every constructor and by Schema. It stays cheap after the first call because
        ''' GetTableSchema returns at once when the schema is already initialized.
        ''' </summary>
        Protected Shared Sub SetSQLProps()
            ' The table it builds is kept in shared state that GetTableSchema and Schema read
            ' without an instance. As a result, every IdentAluno and every shared member of this
            ' class work from one definition.
            GetTableSchema()
        End Sub

#End Region

#Region "Schema and Query Accessor  "
        ''' <summary>
        ''' Shared entry point to the table definition. It lets CreateQuery and the typed column
        ''' properties work before any IdentAluno has been constructed.
        ''' </summary>
        Public Shared ReadOnly Property Schema() As TableSchema.Table
            Get
                ' BaseSchema is Nothing until GetTableSchema has run once. After that, this same
                ' table object is returned on every call.
                If BaseSchema Is Nothing Then
                    ' Reached only while BaseSchema is still Nothing. This call fills it, so the
                    ' Return below does not see Nothing once a build has completed.
                    SetSQLProps()
                End If
                ' Every caller gets this same table object, including CreateQuery and all the
                ' typed column properties. The column objects they hand out are therefore the same
                ' instances too.
                Return BaseSchema
            End Get
        End Property

        ''' <summary>
        ''' Describes table I_IdentAluno column by column. The order of the Columns.Add calls fixes
        ''' each column's position. The typed column properties below read Schema.Columns(0) through
        ''' Schema.Columns(90) by that position, so adding, removing or reordering a column here
        ''' shifts every later index and must be repeated there.
        ''' </summary>
        Private Shared Sub GetTableSchema()
            ' Guard that limits the build to the first call. Every later call, from any
            ' constructor or from Schema, skips straight to the end.
            If Not IsSchemaInitialized Then
                'Schema declaration
                Dim schemaTable As TableSchema.Table = New TableSchema.Table("I_IdentAluno", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
                ' The provider name SubSonicProviderIdentificacao in the table declaration and in
                ' the registration at the end must name the same configured provider; the two
                ' literals change together.
                schemaTable.Columns = New TableSchema.TableColumnCollection()
                ' Owning schema under which the table is addressed; queries built from this
                ' definition are qualified with it.
                schemaTable.SchemaName = "dbo"

                ' Index 0. The only column that is not nullable, and the only auto-increment one.
                ' The database assigns its value on insert, which is why Insert never sets
                ' Pk_IdentAluno while Update requires it.
                Dim colvarPkIdentAluno As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' The upper-case PK_ prefix is the spelling Columns.Pk_IdentAluno repeats. The
                ' property and its XML attribute are spelled Pk_IdentAluno, but they reach the
                ' column through that string.
                colvarPkIdentAluno.ColumnName = "PK_IdentAluno"
                ' Int32 matches the Integer type of the Pk_IdentAluno property and of
                ' varPk_IdentAluno, the first parameter of Update.
                colvarPkIdentAluno.DataType = DbType.Int32
                colvarPkIdentAluno.MaxLength = 0
                colvarPkIdentAluno.AutoIncrement = True
                colvarPkIdentAluno.IsNullable = False
                ' Sole primary key. Update identifies the row to change through this column alone.
                colvarPkIdentAluno.IsPrimaryKey = True
                ' Neither this key nor any of the other 90 columns added below is declared a
                ' foreign key.
                colvarPkIdentAluno.IsForeignKey = False
                colvarPkIdentAluno.IsReadOnly = False
                ' Added first, so it holds the position Pk_IdentAlunoColumn reads. Every later
                ' column's index counts on from here.
                schemaTable.Columns.Add(colvarPkIdentAluno)

                ' Index 1. For AnsiString columns MaxLength is a character count, 255 here. Like
                ' every column except the key, it accepts null.
                Dim colvarNome As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Upper case, the same string held in Columns.Nome. Every get and set of the Nome
                ' property passes that string, not the property name, to the base class.
                colvarNome.ColumnName = "NOME"
                ' AnsiString pairs with the String property Nome, whose getter returns the stored
                ' value with no replacement for null.
                colvarNome.DataType = DbType.AnsiString
                colvarNome.MaxLength = 255
                ' AutoIncrement False, so unlike the key this value always comes from the caller,
                ' through Insert, Update or the Nome property.
                colvarNome.AutoIncrement = False
                colvarNome.IsNullable = True
                colvarNome.IsPrimaryKey = False
                colvarNome.IsForeignKey = False
                colvarNome.IsReadOnly = False
                ' Second column added, the entry NomeColumn returns. It also lines up with
                ' varNome, the first parameter of Insert and the second of Update.
                schemaTable.Columns.Add(colvarNome)

                ' Index 2, AnsiString of at most 255 characters, nullable.
                Dim colvarPai As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Upper case, matching Columns.Pai, while the XML attribute and the property are
                ' both spelled Pai.
                colvarPai.ColumnName = "PAI"
                colvarPai.DataType = DbType.AnsiString
                colvarPai.MaxLength = 255
                colvarPai.AutoIncrement = False
                ' Nullable, yet this class has no PaiHasValue. HasValue flags exist only for the
                ' nullable Integer, Boolean and DateTime columns, whose properties turn null into
                ' 0, False or the 1900 sentinel.
                colvarPai.IsNullable = True
                colvarPai.IsPrimaryKey = False
                colvarPai.IsForeignKey = False
                colvarPai.IsReadOnly = False
                ' Third column added, the entry PaiColumn returns.
                schemaTable.Columns.Add(colvarPai)

                ' Index 3, AnsiString of at most 255 characters, nullable.
                Dim colvarMae As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Upper case, as repeated in Columns.Mae and passed by both accessors of the Mae
                ' property.
                colvarMae.ColumnName = "MAE"
                colvarMae.DataType = DbType.AnsiString
                colvarMae.MaxLength = 255
                colvarMae.AutoIncrement = False
                colvarMae.IsNullable = True
                colvarMae.IsPrimaryKey = False
                colvarMae.IsForeignKey = False
                colvarMae.IsReadOnly = False
                ' Fourth column added, read by MaeColumn. PAI comes before it, the order most Pai
                ' and Mae pairs in this table follow.
                schemaTable.Columns.Add(colvarMae)

                ' Index 4. MaxLength 1, so only a single character fits in SEXO.
                Dim colvarSexo As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Upper case, as repeated in Columns.Sexo.
                colvarSexo.ColumnName = "SEXO"
                colvarSexo.DataType = DbType.AnsiString
                ' The tightest text limit in the table; every other AnsiString column here allows
                ' 15 characters or more.
                colvarSexo.MaxLength = 1
                colvarSexo.AutoIncrement = False
                colvarSexo.IsNullable = True
                colvarSexo.IsPrimaryKey = False
                colvarSexo.IsForeignKey = False
                colvarSexo.IsReadOnly = False
                ' Fifth column added, read by SexoColumn.
                schemaTable.Columns.Add(colvarSexo)

                ' Index 5, a nullable DateTime. MaxLength is 0 for this and every other Int32,
                ' DateTime and Boolean column, since no length applies to fixed-width types. The
                ' Nascimento property reads a null here as 1 January 1900.
                Dim colvarNascimento As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Upper case, repeated in Columns.Nascimento and used by both Nascimento and
                ' NascimentoHasValue.
                colvarNascimento.ColumnName = "NASCIMENTO"
                ' The Nascimento property and its flag read this as DateTime?, so the declared
                ' type and those generic arguments go together.
                colvarNascimento.DataType = DbType.DateTime
                colvarNascimento.MaxLength = 0
                colvarNascimento.AutoIncrement = False
                ' Being nullable is what lets NascimentoHasValue, set to False, store a null.
                ' Insert and Update, by contrast, always pass a date.
                colvarNascimento.IsNullable = True
                colvarNascimento.IsPrimaryKey = False
                colvarNascimento.IsForeignKey = False
                colvarNascimento.IsReadOnly = False
                ' Sixth column added, the entry NascimentoColumn returns.
                schemaTable.Columns.Add(colvarNascimento)

                ' Index 6, Int32. Values run from -2,147,483,648 to 2,147,483,647 and leading
                ' zeros are not kept. A null reads back as 0 through the Bi property.
                Dim colvarBi As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Upper case, repeated in Columns.Bi.
                colvarBi.ColumnName = "BI"
                ' Int32 pairs with the Integer? read in the Bi getter and in BiHasValue.
                colvarBi.DataType = DbType.Int32
                colvarBi.MaxLength = 0
                colvarBi.AutoIncrement = False
                colvarBi.IsNullable = True
                colvarBi.IsPrimaryKey = False
                colvarBi.IsForeignKey = False
                colvarBi.IsReadOnly = False
                ' Seventh column added, the entry BiColumn returns.
                schemaTable.Columns.Add(colvarBi)

                ' Index 7, nullable DateTime. Through Data_Bi a null reads back as 1 January 1900.
                Dim colvarData_Bi As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Upper case, while the property is the mixed-case Data_Bi; Columns.Data_Bi keeps
                ' DATA_BI.
                colvarData_Bi.ColumnName = "DATA_BI"
                ' DateTime, read as DateTime? by Data_Bi and Data_BiHasValue.
                colvarData_Bi.DataType = DbType.DateTime
                colvarData_Bi.MaxLength = 0
                colvarData_Bi.AutoIncrement = False
                colvarData_Bi.IsNullable = True
                colvarData_Bi.IsPrimaryKey = False
                colvarData_Bi.IsForeignKey = False
                colvarData_Bi.IsReadOnly = False
                ' Eighth column added, read by Data_BiColumn.
                schemaTable.Columns.Add(colvarData_Bi)

                ' Index 8, AnsiString of at most 255 characters.
                Dim colvarResidencia As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Upper case. Residencia2 at index 82 is a different column, spelled in mixed
                ' case.
                colvarResidencia.ColumnName = "RESIDENCIA"
                colvarResidencia.DataType = DbType.AnsiString
                colvarResidencia.MaxLength = 255
                colvarResidencia.AutoIncrement = False
                colvarResidencia.IsNullable = True
                colvarResidencia.IsPrimaryKey = False
                colvarResidencia.IsForeignKey = False
                colvarResidencia.IsReadOnly = False
                ' Ninth column added, read by ResidenciaColumn.
                schemaTable.Columns.Add(colvarResidencia)

                ' Index 9. TELEFONE1 allows 20 characters, while TELEFONE2, TELEFONE3, FAX and the
                ' three Telemovel columns allow 15.
                Dim colvarTELEFONE1 As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Here the property, the XML attribute and the Columns member all use the database
                ' spelling TELEFONE1 unchanged.
                colvarTELEFONE1.ColumnName = "TELEFONE1"
                colvarTELEFONE1.DataType = DbType.AnsiString
                colvarTELEFONE1.MaxLength = 20
                colvarTELEFONE1.AutoIncrement = False
                colvarTELEFONE1.IsNullable = True
                colvarTELEFONE1.IsPrimaryKey = False
                colvarTELEFONE1.IsForeignKey = False
                colvarTELEFONE1.IsReadOnly = False
                ' Tenth column added, read by TELEFONE1Column.
                schemaTable.Columns.Add(colvarTELEFONE1)

                ' Index 10, AnsiString of at most 15 characters.
                Dim colvarTELEFONE2 As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Same unchanged upper-case spelling in property, XML attribute and Columns member
                ' as TELEFONE1.
                colvarTELEFONE2.ColumnName = "TELEFONE2"
                colvarTELEFONE2.DataType = DbType.AnsiString
                colvarTELEFONE2.MaxLength = 15
                colvarTELEFONE2.AutoIncrement = False
                colvarTELEFONE2.IsNullable = True
                colvarTELEFONE2.IsPrimaryKey = False
                colvarTELEFONE2.IsForeignKey = False
                colvarTELEFONE2.IsReadOnly = False
                ' Read by TELEFONE2Column at index 10.
                schemaTable.Columns.Add(colvarTELEFONE2)

                ' Index 11, AnsiString of at most 15 characters.
                Dim colvarTELEFONE3 As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Spelled the same everywhere, like TELEFONE1 and TELEFONE2.
                colvarTELEFONE3.ColumnName = "TELEFONE3"
                colvarTELEFONE3.DataType = DbType.AnsiString
                colvarTELEFONE3.MaxLength = 15
                colvarTELEFONE3.AutoIncrement = False
                colvarTELEFONE3.IsNullable = True
                colvarTELEFONE3.IsPrimaryKey = False
                colvarTELEFONE3.IsForeignKey = False
                colvarTELEFONE3.IsReadOnly = False
                ' Read by TELEFONE3Column at index 11.
                schemaTable.Columns.Add(colvarTELEFONE3)

                ' Index 12, AnsiString of at most 15 characters.
                Dim colvarFax As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Upper case, while the property and XML attribute are Fax; Columns.Fax holds FAX.
                colvarFax.ColumnName = "FAX"
                colvarFax.DataType = DbType.AnsiString
                colvarFax.MaxLength = 15
                colvarFax.AutoIncrement = False
                colvarFax.IsNullable = True
                colvarFax.IsPrimaryKey = False
                colvarFax.IsForeignKey = False
                colvarFax.IsReadOnly = False
                ' Read by FaxColumn at index 12.
                schemaTable.Columns.Add(colvarFax)

                ' Index 13, at most 50 characters. EMAIL_Pai and EMAIL_Mae share this limit.
                Dim colvarEmail As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Upper case. EMAIL_Pai and EMAIL_Mae, added later, keep this upper-case prefix
                ' with mixed-case suffixes.
                colvarEmail.ColumnName = "EMAIL"
                colvarEmail.DataType = DbType.AnsiString
                colvarEmail.MaxLength = 50
                colvarEmail.AutoIncrement = False
                colvarEmail.IsNullable = True
                colvarEmail.IsPrimaryKey = False
                colvarEmail.IsForeignKey = False
                colvarEmail.IsReadOnly = False
                ' Read by EmailColumn at index 13.
                schemaTable.Columns.Add(colvarEmail)

                ' Index 14. A nullable Boolean, so the column has three states: null, False and
                ' True. The Deslocado property folds null into False, and DeslocadoHasValue tells
                ' the two apart.
                Dim colvarDeslocado As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Mixed case. Apart from PK_IdentAluno, every column added before this one is
                ' fully upper case.
                colvarDeslocado.ColumnName = "Deslocado"
                ' Boolean pairs with the Boolean? read by Deslocado and DeslocadoHasValue.
                colvarDeslocado.DataType = DbType.Boolean
                colvarDeslocado.MaxLength = 0
                colvarDeslocado.AutoIncrement = False
                colvarDeslocado.IsNullable = True
                colvarDeslocado.IsPrimaryKey = False
                colvarDeslocado.IsForeignKey = False
                colvarDeslocado.IsReadOnly = False
                ' Read by DeslocadoColumn at index 14.
                schemaTable.Columns.Add(colvarDeslocado)

                ' Index 15, nullable Int32. Through Tempo_Percurso a null reads as 0.
                Dim colvarTempo_Percurso As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarTempo_Percurso.ColumnName = "Tempo_Percurso"
                ' Int32. The Tempo_Percurso property passes the value through unchanged, except
                ' that it turns null into 0.
                colvarTempo_Percurso.DataType = DbType.Int32
                colvarTempo_Percurso.MaxLength = 0
                colvarTempo_Percurso.AutoIncrement = False
                colvarTempo_Percurso.IsNullable = True
                colvarTempo_Percurso.IsPrimaryKey = False
                colvarTempo_Percurso.IsForeignKey = False
                colvarTempo_Percurso.IsReadOnly = False
                ' Read by Tempo_PercursoColumn at index 15.
                schemaTable.Columns.Add(colvarTempo_Percurso)

                ' Index 16, at most 20 characters. The database name is N_BENEF in upper case, and
                ' Columns.N_Benef keeps that spelling.
                Dim colvarN_Benef As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarN_Benef.ColumnName = "N_BENEF"
                colvarN_Benef.DataType = DbType.AnsiString
                ' 20 characters, the same limit as TELEFONE1, Passaporte, Cedula, SubsidioNumero
                ' and NArquivoMorto.
                colvarN_Benef.MaxLength = 20
                colvarN_Benef.AutoIncrement = False
                colvarN_Benef.IsNullable = True
                colvarN_Benef.IsPrimaryKey = False
                colvarN_Benef.IsForeignKey = False
                colvarN_Benef.IsReadOnly = False
                ' Read by N_BenefColumn at index 16.
                schemaTable.Columns.Add(colvarN_Benef)

                ' Index 17, nullable Boolean. Through Fotografia a null reads as False.
                Dim colvarFotografia As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Upper case, while the property is Fotografia; Columns.Fotografia keeps
                ' FOTOGRAFIA.
                colvarFotografia.ColumnName = "FOTOGRAFIA"
                ' Boolean pairs with the Boolean? read by Fotografia and FotografiaHasValue.
                colvarFotografia.DataType = DbType.Boolean
                colvarFotografia.MaxLength = 0
                colvarFotografia.AutoIncrement = False
                colvarFotografia.IsNullable = True
                colvarFotografia.IsPrimaryKey = False
                colvarFotografia.IsForeignKey = False
                colvarFotografia.IsReadOnly = False
                ' Read by FotografiaColumn at index 17.
                schemaTable.Columns.Add(colvarFotografia)

                ' Index 18, nullable Int32. Read through the property, a stored 0 and a null both
                ' give 0.
                Dim colvarId_Servico_Social As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' ID in upper case where the property says Id. Columns.Id_Servico_Social carries
                ' this ID_ spelling, as the Columns entries for the other ID_ columns do.
                colvarId_Servico_Social.ColumnName = "ID_Servico_Social"
                colvarId_Servico_Social.DataType = DbType.Int32
                colvarId_Servico_Social.MaxLength = 0
                colvarId_Servico_Social.AutoIncrement = False
                colvarId_Servico_Social.IsNullable = True
                colvarId_Servico_Social.IsPrimaryKey = False
                colvarId_Servico_Social.IsForeignKey = False
                colvarId_Servico_Social.IsReadOnly = False
                ' Read by Id_Servico_SocialColumn at index 18.
                schemaTable.Columns.Add(colvarId_Servico_Social)

                ' Index 19, nullable Int32; read as 0 when null.
                Dim colvarId_Naturalidade As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarId_Naturalidade.ColumnName = "ID_Naturalidade"
                ' Int32, read as Integer? by Id_Naturalidade and Id_NaturalidadeHasValue.
                colvarId_Naturalidade.DataType = DbType.Int32
                colvarId_Naturalidade.MaxLength = 0
                colvarId_Naturalidade.AutoIncrement = False
                colvarId_Naturalidade.IsNullable = True
                colvarId_Naturalidade.IsPrimaryKey = False
                colvarId_Naturalidade.IsForeignKey = False
                colvarId_Naturalidade.IsReadOnly = False
                ' Read by Id_NaturalidadeColumn at index 19. ID_NaturalidadePais,
                ' ID_Naturalidade_Mae and ID_Naturalidade_Pai are separate columns, at 33, 50 and
                ' 51.
                schemaTable.Columns.Add(colvarId_Naturalidade)

                ' Index 20, nullable Int32; read as 0 when null.
                Dim colvarId_Nacionalidade As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Its Pai and Mae variants are separate columns, added at indices 45 and 46.
                colvarId_Nacionalidade.ColumnName = "ID_Nacionalidade"
                colvarId_Nacionalidade.DataType = DbType.Int32
                colvarId_Nacionalidade.MaxLength = 0
                colvarId_Nacionalidade.AutoIncrement = False
                colvarId_Nacionalidade.IsNullable = True
                colvarId_Nacionalidade.IsPrimaryKey = False
                colvarId_Nacionalidade.IsForeignKey = False
                colvarId_Nacionalidade.IsReadOnly = False
                ' Read by Id_NacionalidadeColumn at index 20.
                schemaTable.Columns.Add(colvarId_Nacionalidade)

                ' Index 21, nullable Int32; read as 0 when null.
                Dim colvarId_Codigo_Postal As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' ID_ prefix in upper case, as with the other identifier columns.
                colvarId_Codigo_Postal.ColumnName = "ID_Codigo_Postal"
                colvarId_Codigo_Postal.DataType = DbType.Int32
                colvarId_Codigo_Postal.MaxLength = 0
                colvarId_Codigo_Postal.AutoIncrement = False
                colvarId_Codigo_Postal.IsNullable = True
                colvarId_Codigo_Postal.IsPrimaryKey = False
                colvarId_Codigo_Postal.IsForeignKey = False
                colvarId_Codigo_Postal.IsReadOnly = False
                ' Read by Id_Codigo_PostalColumn at index 21.
                schemaTable.Columns.Add(colvarId_Codigo_Postal)

                ' Index 22. The database name is spelled Codigo_deficiencia with a lower-case d,
                ' unlike the property Codigo_Deficiencia. Columns.Codigo_Deficiencia carries the
                ' database spelling.
                Dim colvarCodigo_Deficiencia As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarCodigo_Deficiencia.ColumnName = "Codigo_deficiencia"
                ' Int32. The Codigo_Deficiencia property turns null into 0, like the other Integer
                ' properties.
                colvarCodigo_Deficiencia.DataType = DbType.Int32
                colvarCodigo_Deficiencia.MaxLength = 0
                colvarCodigo_Deficiencia.AutoIncrement = False
                colvarCodigo_Deficiencia.IsNullable = True
                colvarCodigo_Deficiencia.IsPrimaryKey = False
                colvarCodigo_Deficiencia.IsForeignKey = False
                colvarCodigo_Deficiencia.IsReadOnly = False
                ' Read by Codigo_DeficienciaColumn at index 22.
                schemaTable.Columns.Add(colvarCodigo_Deficiencia)

                ' Index 23. The database name is spelled Codigo_transporte with a lower-case t,
                ' unlike the property Codigo_Transporte.
                Dim colvarCodigo_Transporte As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarCodigo_Transporte.ColumnName = "Codigo_transporte"
                ' Int32, read as Integer? by Codigo_Transporte and its flag.
                colvarCodigo_Transporte.DataType = DbType.Int32
                colvarCodigo_Transporte.MaxLength = 0
                colvarCodigo_Transporte.AutoIncrement = False
                colvarCodigo_Transporte.IsNullable = True
                colvarCodigo_Transporte.IsPrimaryKey = False
                colvarCodigo_Transporte.IsForeignKey = False
                colvarCodigo_Transporte.IsReadOnly = False
                ' Read by Codigo_TransporteColumn at index 23.
                schemaTable.Columns.Add(colvarCodigo_Transporte)

                ' Index 24, nullable Int32; read as 0 when null.
                Dim colvarCodigo_Nivel_Pai As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Mixed case throughout, matching Columns.Codigo_Nivel_Pai exactly.
                colvarCodigo_Nivel_Pai.ColumnName = "Codigo_Nivel_Pai"
                colvarCodigo_Nivel_Pai.DataType = DbType.Int32
                colvarCodigo_Nivel_Pai.MaxLength = 0
                colvarCodigo_Nivel_Pai.AutoIncrement = False
                colvarCodigo_Nivel_Pai.IsNullable = True
                colvarCodigo_Nivel_Pai.IsPrimaryKey = False
                colvarCodigo_Nivel_Pai.IsForeignKey = False
                colvarCodigo_Nivel_Pai.IsReadOnly = False
                ' Index 24, with Codigo_Nivel_Mae added next at 25.
                schemaTable.Columns.Add(colvarCodigo_Nivel_Pai)

                ' Index 25, nullable Int32; read as 0 when null.
                Dim colvarCodigo_Nivel_Mae As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Mixed case, as repeated in Columns.Codigo_Nivel_Mae.
                colvarCodigo_Nivel_Mae.ColumnName = "Codigo_Nivel_Mae"
                colvarCodigo_Nivel_Mae.DataType = DbType.Int32
                colvarCodigo_Nivel_Mae.MaxLength = 0
                colvarCodigo_Nivel_Mae.AutoIncrement = False
                colvarCodigo_Nivel_Mae.IsNullable = True
                colvarCodigo_Nivel_Mae.IsPrimaryKey = False
                colvarCodigo_Nivel_Mae.IsForeignKey = False
                colvarCodigo_Nivel_Mae.IsReadOnly = False
                ' Read by Codigo_Nivel_MaeColumn at index 25.
                schemaTable.Columns.Add(colvarCodigo_Nivel_Mae)

                ' Index 26, nullable Int32; read as 0 when null.
                Dim colvarCodigo_Socio_Pai As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Mixed case, as repeated in Columns.Codigo_Socio_Pai.
                colvarCodigo_Socio_Pai.ColumnName = "Codigo_Socio_Pai"
                colvarCodigo_Socio_Pai.DataType = DbType.Int32
                colvarCodigo_Socio_Pai.MaxLength = 0
                colvarCodigo_Socio_Pai.AutoIncrement = False
                colvarCodigo_Socio_Pai.IsNullable = True
                colvarCodigo_Socio_Pai.IsPrimaryKey = False
                colvarCodigo_Socio_Pai.IsForeignKey = False
                colvarCodigo_Socio_Pai.IsReadOnly = False
                ' Index 26, with Codigo_Socio_Mae next at 27.
                schemaTable.Columns.Add(colvarCodigo_Socio_Pai)

                ' Index 27, nullable Int32; read as 0 when null.
                Dim colvarCodigo_Socio_Mae As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Mixed case, as repeated in Columns.Codigo_Socio_Mae.
                colvarCodigo_Socio_Mae.ColumnName = "Codigo_Socio_Mae"
                colvarCodigo_Socio_Mae.DataType = DbType.Int32
                colvarCodigo_Socio_Mae.MaxLength = 0
                colvarCodigo_Socio_Mae.AutoIncrement = False
                colvarCodigo_Socio_Mae.IsNullable = True
                colvarCodigo_Socio_Mae.IsPrimaryKey = False
                colvarCodigo_Socio_Mae.IsForeignKey = False
                colvarCodigo_Socio_Mae.IsReadOnly = False
                ' Read by Codigo_Socio_MaeColumn at index 27.
                schemaTable.Columns.Add(colvarCodigo_Socio_Mae)

                ' Index 28, nullable Int32; read as 0 when null.
                Dim colvarId_Utilizador As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' ID in upper case, kept in Columns.Id_Utilizador.
                colvarId_Utilizador.ColumnName = "ID_Utilizador"
                colvarId_Utilizador.DataType = DbType.Int32
                colvarId_Utilizador.MaxLength = 0
                colvarId_Utilizador.AutoIncrement = False
                colvarId_Utilizador.IsNullable = True
                colvarId_Utilizador.IsPrimaryKey = False
                colvarId_Utilizador.IsForeignKey = False
                colvarId_Utilizador.IsReadOnly = False
                ' Read by Id_UtilizadorColumn at index 28.
                schemaTable.Columns.Add(colvarId_Utilizador)

                ' Index 29, nullable Int32; read as 0 when null.
                Dim colvarId_Posto As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' ID in upper case, kept in Columns.Id_Posto.
                colvarId_Posto.ColumnName = "ID_Posto"
                colvarId_Posto.DataType = DbType.Int32
                colvarId_Posto.MaxLength = 0
                colvarId_Posto.AutoIncrement = False
                colvarId_Posto.IsNullable = True
                colvarId_Posto.IsPrimaryKey = False
                colvarId_Posto.IsForeignKey = False
                colvarId_Posto.IsReadOnly = False
                ' Read by Id_PostoColumn at index 29.
                schemaTable.Columns.Add(colvarId_Posto)

                ' Index 30, nullable DateTime; read as 1 January 1900 when null.
                Dim colvarData_Alt As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarData_Alt.ColumnName = "Data_Alt"
                ' DateTime, read as DateTime? by Data_Alt and Data_AltHasValue.
                colvarData_Alt.DataType = DbType.DateTime
                colvarData_Alt.MaxLength = 0
                colvarData_Alt.AutoIncrement = False
                colvarData_Alt.IsNullable = True
                colvarData_Alt.IsPrimaryKey = False
                colvarData_Alt.IsForeignKey = False
                colvarData_Alt.IsReadOnly = False
                ' Read by Data_AltColumn at index 30; Hora_Alt follows at 31.
                schemaTable.Columns.Add(colvarData_Alt)

                ' Index 31. Also declared DateTime, so Hora_Alt travels as a full date and time
                ' value. A null reads back as midnight on 1 January 1900.
                Dim colvarHora_Alt As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarHora_Alt.ColumnName = "Hora_Alt"
                colvarHora_Alt.DataType = DbType.DateTime
                colvarHora_Alt.MaxLength = 0
                colvarHora_Alt.AutoIncrement = False
                colvarHora_Alt.IsNullable = True
                colvarHora_Alt.IsPrimaryKey = False
                colvarHora_Alt.IsForeignKey = False
                colvarHora_Alt.IsReadOnly = False
                ' Read by Hora_AltColumn at index 31.
                schemaTable.Columns.Add(colvarHora_Alt)

                ' Index 32, nullable Int32; read as 0 when null.
                Dim colvarId_GrupoCultural As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' ID in upper case, kept in Columns.Id_GrupoCultural.
                colvarId_GrupoCultural.ColumnName = "ID_GrupoCultural"
                colvarId_GrupoCultural.DataType = DbType.Int32
                colvarId_GrupoCultural.MaxLength = 0
                colvarId_GrupoCultural.AutoIncrement = False
                colvarId_GrupoCultural.IsNullable = True
                colvarId_GrupoCultural.IsPrimaryKey = False
                colvarId_GrupoCultural.IsForeignKey = False
                colvarId_GrupoCultural.IsReadOnly = False
                ' Read by Id_GrupoCulturalColumn at index 32.
                schemaTable.Columns.Add(colvarId_GrupoCultural)

                ' Index 33, nullable Int32; read as 0 when null.
                Dim colvarId_NaturalidadePais As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' A separate column from ID_Naturalidade at index 19, not another spelling of it.
                colvarId_NaturalidadePais.ColumnName = "ID_NaturalidadePais"
                colvarId_NaturalidadePais.DataType = DbType.Int32
                colvarId_NaturalidadePais.MaxLength = 0
                colvarId_NaturalidadePais.AutoIncrement = False
                colvarId_NaturalidadePais.IsNullable = True
                colvarId_NaturalidadePais.IsPrimaryKey = False
                colvarId_NaturalidadePais.IsForeignKey = False
                colvarId_NaturalidadePais.IsReadOnly = False
                ' Read by Id_NaturalidadePaisColumn at index 33.
                schemaTable.Columns.Add(colvarId_NaturalidadePais)

                ' Index 34. At 8000 characters this is the longest text column in the table.
                Dim colvarObserv As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarObserv.ColumnName = "Observ"
                ' AnsiString, like every text column in this table; none is declared with a
                ' Unicode string type.
                colvarObserv.DataType = DbType.AnsiString
                colvarObserv.MaxLength = 8000
                colvarObserv.AutoIncrement = False
                colvarObserv.IsNullable = True
                colvarObserv.IsPrimaryKey = False
                colvarObserv.IsForeignKey = False
                colvarObserv.IsReadOnly = False
                ' Read by ObservColumn at index 34.
                schemaTable.Columns.Add(colvarObserv)

                ' Index 35, at most 15 characters, the same as Telemovel_Pai and Telemovel_Mae.
                Dim colvarTelemovel As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Mixed case, unlike TELEFONE1 to TELEFONE3; Columns.Telemovel matches it.
                colvarTelemovel.ColumnName = "Telemovel"
                colvarTelemovel.DataType = DbType.AnsiString
                colvarTelemovel.MaxLength = 15
                colvarTelemovel.AutoIncrement = False
                colvarTelemovel.IsNullable = True
                colvarTelemovel.IsPrimaryKey = False
                colvarTelemovel.IsForeignKey = False
                colvarTelemovel.IsReadOnly = False
                ' Read by TelemovelColumn at index 35.
                schemaTable.Columns.Add(colvarTelemovel)

                ' Index 36, nullable Int32; read as 0 when null.
                Dim colvarId_Arquivo As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' ID in upper case, kept in Columns.Id_Arquivo.
                colvarId_Arquivo.ColumnName = "ID_Arquivo"
                colvarId_Arquivo.DataType = DbType.Int32
                colvarId_Arquivo.MaxLength = 0
                colvarId_Arquivo.AutoIncrement = False
                colvarId_Arquivo.IsNullable = True
                colvarId_Arquivo.IsPrimaryKey = False
                colvarId_Arquivo.IsForeignKey = False
                colvarId_Arquivo.IsReadOnly = False
                ' Read by Id_ArquivoColumn at index 36.
                schemaTable.Columns.Add(colvarId_Arquivo)

                ' Index 37, nullable Int32; read as 0 when null.
                Dim colvarCodigo_Prof_Pai As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Mixed case, matching Columns.Codigo_Prof_Pai.
                colvarCodigo_Prof_Pai.ColumnName = "Codigo_Prof_Pai"
                colvarCodigo_Prof_Pai.DataType = DbType.Int32
                colvarCodigo_Prof_Pai.MaxLength = 0
                colvarCodigo_Prof_Pai.AutoIncrement = False
                colvarCodigo_Prof_Pai.IsNullable = True
                colvarCodigo_Prof_Pai.IsPrimaryKey = False
                colvarCodigo_Prof_Pai.IsForeignKey = False
                colvarCodigo_Prof_Pai.IsReadOnly = False
                ' Index 37, with Codigo_Prof_Mae next at 38.
                schemaTable.Columns.Add(colvarCodigo_Prof_Pai)

                ' Index 38, nullable Int32; read as 0 when null.
                Dim colvarCodigo_Prof_Mae As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Mixed case, matching Columns.Codigo_Prof_Mae.
                colvarCodigo_Prof_Mae.ColumnName = "Codigo_Prof_Mae"
                colvarCodigo_Prof_Mae.DataType = DbType.Int32
                colvarCodigo_Prof_Mae.MaxLength = 0
                colvarCodigo_Prof_Mae.AutoIncrement = False
                colvarCodigo_Prof_Mae.IsNullable = True
                colvarCodigo_Prof_Mae.IsPrimaryKey = False
                colvarCodigo_Prof_Mae.IsForeignKey = False
                colvarCodigo_Prof_Mae.IsReadOnly = False
                ' Read by Codigo_Prof_MaeColumn at index 38.
                schemaTable.Columns.Add(colvarCodigo_Prof_Mae)

                ' Index 39, at most 20 characters.
                Dim colvarPassaporte As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarPassaporte.ColumnName = "Passaporte"
                ' AnsiString, so the Passaporte property hands strings through with no null
                ' replacement.
                colvarPassaporte.DataType = DbType.AnsiString
                colvarPassaporte.MaxLength = 20
                colvarPassaporte.AutoIncrement = False
                colvarPassaporte.IsNullable = True
                colvarPassaporte.IsPrimaryKey = False
                colvarPassaporte.IsForeignKey = False
                colvarPassaporte.IsReadOnly = False
                ' Read by PassaporteColumn at index 39.
                schemaTable.Columns.Add(colvarPassaporte)

                ' Index 40, at most 20 characters.
                Dim colvarCedula As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Mixed case, matching Columns.Cedula.
                colvarCedula.ColumnName = "Cedula"
                colvarCedula.DataType = DbType.AnsiString
                colvarCedula.MaxLength = 20
                colvarCedula.AutoIncrement = False
                colvarCedula.IsNullable = True
                colvarCedula.IsPrimaryKey = False
                colvarCedula.IsForeignKey = False
                colvarCedula.IsReadOnly = False
                ' Read by CedulaColumn at index 40.
                schemaTable.Columns.Add(colvarCedula)

                ' Index 41, nullable Int32; read as 0 when null.
                Dim colvarNElementosAgregado As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarNElementosAgregado.ColumnName = "NElementosAgregado"
                ' Int32. Neither the schema nor the NElementosAgregado property limits the value
                ' to zero or above.
                colvarNElementosAgregado.DataType = DbType.Int32
                colvarNElementosAgregado.MaxLength = 0
                colvarNElementosAgregado.AutoIncrement = False
                colvarNElementosAgregado.IsNullable = True
                colvarNElementosAgregado.IsPrimaryKey = False
                colvarNElementosAgregado.IsForeignKey = False
                colvarNElementosAgregado.IsReadOnly = False
                ' Read by NElementosAgregadoColumn at index 41.
                schemaTable.Columns.Add(colvarNElementosAgregado)

                ' Index 42. Int32, so the largest storable NFiscal is 2,147,483,647 and leading
                ' zeros are not kept. A null reads as 0.
                Dim colvarNFiscal As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Mixed case, matching Columns.NFiscal.
                colvarNFiscal.ColumnName = "NFiscal"
                colvarNFiscal.DataType = DbType.Int32
                colvarNFiscal.MaxLength = 0
                colvarNFiscal.AutoIncrement = False
                colvarNFiscal.IsNullable = True
                colvarNFiscal.IsPrimaryKey = False
                colvarNFiscal.IsForeignKey = False
                colvarNFiscal.IsReadOnly = False
                ' Read by NFiscalColumn at index 42.
                schemaTable.Columns.Add(colvarNFiscal)

                ' Index 43. Int32, with the same range and leading-zero rule as NFiscal.
                Dim colvarNFiscalPAI As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' PAI in upper case, unlike the _Pai suffix used by most paired columns.
                ' Columns.NFiscalPAI and the property keep the same spelling.
                colvarNFiscalPAI.ColumnName = "NFiscalPAI"
                colvarNFiscalPAI.DataType = DbType.Int32
                colvarNFiscalPAI.MaxLength = 0
                colvarNFiscalPAI.AutoIncrement = False
                colvarNFiscalPAI.IsNullable = True
                colvarNFiscalPAI.IsPrimaryKey = False
                colvarNFiscalPAI.IsForeignKey = False
                colvarNFiscalPAI.IsReadOnly = False
                ' Read by NFiscalPAIColumn at index 43.
                schemaTable.Columns.Add(colvarNFiscalPAI)

                ' Index 44. Int32, with the same range and leading-zero rule as NFiscal.
                Dim colvarNFiscalMAE As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' MAE in upper case, as with NFiscalPAI.
                colvarNFiscalMAE.ColumnName = "NFiscalMAE"
                colvarNFiscalMAE.DataType = DbType.Int32
                colvarNFiscalMAE.MaxLength = 0
                colvarNFiscalMAE.AutoIncrement = False
                colvarNFiscalMAE.IsNullable = True
                colvarNFiscalMAE.IsPrimaryKey = False
                colvarNFiscalMAE.IsForeignKey = False
                colvarNFiscalMAE.IsReadOnly = False
                ' Read by NFiscalMAEColumn at index 44.
                schemaTable.Columns.Add(colvarNFiscalMAE)

                ' Index 45, nullable Int32; read as 0 when null.
                Dim colvarId_Nacionalidade_Pai As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' ID in upper case; the property is Id_Nacionalidade_Pai.
                colvarId_Nacionalidade_Pai.ColumnName = "ID_Nacionalidade_Pai"
                colvarId_Nacionalidade_Pai.DataType = DbType.Int32
                colvarId_Nacionalidade_Pai.MaxLength = 0
                colvarId_Nacionalidade_Pai.AutoIncrement = False
                colvarId_Nacionalidade_Pai.IsNullable = True
                colvarId_Nacionalidade_Pai.IsPrimaryKey = False
                colvarId_Nacionalidade_Pai.IsForeignKey = False
                colvarId_Nacionalidade_Pai.IsReadOnly = False
                ' Index 45, with the Pai column before the Mae column at 46.
                schemaTable.Columns.Add(colvarId_Nacionalidade_Pai)

                ' Index 46, nullable Int32; read as 0 when null.
                Dim colvarId_Nacionalidade_Mae As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' ID in upper case; the property is Id_Nacionalidade_Mae.
                colvarId_Nacionalidade_Mae.ColumnName = "ID_Nacionalidade_Mae"
                colvarId_Nacionalidade_Mae.DataType = DbType.Int32
                colvarId_Nacionalidade_Mae.MaxLength = 0
                colvarId_Nacionalidade_Mae.AutoIncrement = False
                colvarId_Nacionalidade_Mae.IsNullable = True
                colvarId_Nacionalidade_Mae.IsPrimaryKey = False
                colvarId_Nacionalidade_Mae.IsForeignKey = False
                colvarId_Nacionalidade_Mae.IsReadOnly = False
                ' Read by Id_Nacionalidade_MaeColumn at index 46.
                schemaTable.Columns.Add(colvarId_Nacionalidade_Mae)

                ' Index 47, nullable Int32; read as 0 when null.
                Dim colvarId_Freguesia_Residencia As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' A separate column from ID_Freguesia_Residencia_Antiga, which is added at index
                ' 73.
                colvarId_Freguesia_Residencia.ColumnName = "ID_Freguesia_Residencia"
                colvarId_Freguesia_Residencia.DataType = DbType.Int32
                colvarId_Freguesia_Residencia.MaxLength = 0
                colvarId_Freguesia_Residencia.AutoIncrement = False
                colvarId_Freguesia_Residencia.IsNullable = True
                colvarId_Freguesia_Residencia.IsPrimaryKey = False
                colvarId_Freguesia_Residencia.IsForeignKey = False
                colvarId_Freguesia_Residencia.IsReadOnly = False
                ' Read by Id_Freguesia_ResidenciaColumn at index 47.
                schemaTable.Columns.Add(colvarId_Freguesia_Residencia)

                ' Index 48, nullable Int32; read as 0 when null.
                Dim colvarId_SituacaoEmp_Pai As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' ID in upper case, kept in Columns.Id_SituacaoEmp_Pai.
                colvarId_SituacaoEmp_Pai.ColumnName = "ID_SituacaoEmp_Pai"
                colvarId_SituacaoEmp_Pai.DataType = DbType.Int32
                colvarId_SituacaoEmp_Pai.MaxLength = 0
                colvarId_SituacaoEmp_Pai.AutoIncrement = False
                colvarId_SituacaoEmp_Pai.IsNullable = True
                colvarId_SituacaoEmp_Pai.IsPrimaryKey = False
                colvarId_SituacaoEmp_Pai.IsForeignKey = False
                colvarId_SituacaoEmp_Pai.IsReadOnly = False
                ' Index 48, followed by the Mae column at 49.
                schemaTable.Columns.Add(colvarId_SituacaoEmp_Pai)

                ' Index 49, nullable Int32; read as 0 when null.
                Dim colvarId_SituacaoEmp_Mae As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' ID in upper case, kept in Columns.Id_SituacaoEmp_Mae.
                colvarId_SituacaoEmp_Mae.ColumnName = "ID_SituacaoEmp_Mae"
                colvarId_SituacaoEmp_Mae.DataType = DbType.Int32
                colvarId_SituacaoEmp_Mae.MaxLength = 0
                colvarId_SituacaoEmp_Mae.AutoIncrement = False
                colvarId_SituacaoEmp_Mae.IsNullable = True
                colvarId_SituacaoEmp_Mae.IsPrimaryKey = False
                colvarId_SituacaoEmp_Mae.IsForeignKey = False
                colvarId_SituacaoEmp_Mae.IsReadOnly = False
                ' Read by Id_SituacaoEmp_MaeColumn at index 49.
                schemaTable.Columns.Add(colvarId_SituacaoEmp_Mae)

                ' Index 50. Mae comes before Pai here, the reverse of the other paired columns,
                ' and the typed column indices follow this order.
                Dim colvarId_Naturalidade_Mae As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarId_Naturalidade_Mae.ColumnName = "ID_Naturalidade_Mae"
                colvarId_Naturalidade_Mae.DataType = DbType.Int32
                colvarId_Naturalidade_Mae.MaxLength = 0
                colvarId_Naturalidade_Mae.AutoIncrement = False
                colvarId_Naturalidade_Mae.IsNullable = True
                colvarId_Naturalidade_Mae.IsPrimaryKey = False
                colvarId_Naturalidade_Mae.IsForeignKey = False
                colvarId_Naturalidade_Mae.IsReadOnly = False
                ' Read by Id_Naturalidade_MaeColumn. Insert and Update follow this order too,
                ' taking varId_Naturalidade_Mae before varId_Naturalidade_Pai.
                schemaTable.Columns.Add(colvarId_Naturalidade_Mae)

                ' Index 51, nullable Int32; read as 0 when null.
                Dim colvarId_Naturalidade_Pai As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' ID in upper case, kept in Columns.Id_Naturalidade_Pai.
                colvarId_Naturalidade_Pai.ColumnName = "ID_Naturalidade_Pai"
                colvarId_Naturalidade_Pai.DataType = DbType.Int32
                colvarId_Naturalidade_Pai.MaxLength = 0
                colvarId_Naturalidade_Pai.AutoIncrement = False
                colvarId_Naturalidade_Pai.IsNullable = True
                colvarId_Naturalidade_Pai.IsPrimaryKey = False
                colvarId_Naturalidade_Pai.IsForeignKey = False
                colvarId_Naturalidade_Pai.IsReadOnly = False
                ' Read by Id_Naturalidade_PaiColumn at index 51.
                schemaTable.Columns.Add(colvarId_Naturalidade_Pai)

                ' Index 52, nullable Boolean; read as False when null.
                Dim colvarFalecido_Pai As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarFalecido_Pai.ColumnName = "Falecido_Pai"
                ' Boolean, read as Boolean? by Falecido_Pai and Falecido_PaiHasValue.
                colvarFalecido_Pai.DataType = DbType.Boolean
                colvarFalecido_Pai.MaxLength = 0
                colvarFalecido_Pai.AutoIncrement = False
                colvarFalecido_Pai.IsNullable = True
                colvarFalecido_Pai.IsPrimaryKey = False
                colvarFalecido_Pai.IsForeignKey = False
                colvarFalecido_Pai.IsReadOnly = False
                ' Read by Falecido_PaiColumn at index 52. From here the Pai column again comes
                ' before the Mae one.
                schemaTable.Columns.Add(colvarFalecido_Pai)

                ' Index 53, nullable Boolean; read as False when null.
                Dim colvarFalecido_Mae As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarFalecido_Mae.ColumnName = "Falecido_Mae"
                ' Boolean, read as Boolean? by Falecido_Mae and its flag.
                colvarFalecido_Mae.DataType = DbType.Boolean
                colvarFalecido_Mae.MaxLength = 0
                colvarFalecido_Mae.AutoIncrement = False
                colvarFalecido_Mae.IsNullable = True
                colvarFalecido_Mae.IsPrimaryKey = False
                colvarFalecido_Mae.IsForeignKey = False
                colvarFalecido_Mae.IsReadOnly = False
                ' Read by Falecido_MaeColumn at index 53.
                schemaTable.Columns.Add(colvarFalecido_Mae)

                ' Index 54, nullable Int32; read as 0 when null.
                Dim colvarSubsidioEntidade As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarSubsidioEntidade.ColumnName = "SubsidioEntidade"
                ' Int32, read as Integer? by SubsidioEntidade and its flag.
                colvarSubsidioEntidade.DataType = DbType.Int32
                colvarSubsidioEntidade.MaxLength = 0
                colvarSubsidioEntidade.AutoIncrement = False
                colvarSubsidioEntidade.IsNullable = True
                colvarSubsidioEntidade.IsPrimaryKey = False
                colvarSubsidioEntidade.IsForeignKey = False
                colvarSubsidioEntidade.IsReadOnly = False
                ' Read by SubsidioEntidadeColumn at index 54.
                schemaTable.Columns.Add(colvarSubsidioEntidade)

                ' Index 55. Kept as text of at most 20 characters, unlike the Int32
                ' SubsidioEntidade beside it.
                Dim colvarSubsidioNumero As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarSubsidioNumero.ColumnName = "SubsidioNumero"
                colvarSubsidioNumero.DataType = DbType.AnsiString
                colvarSubsidioNumero.MaxLength = 20
                colvarSubsidioNumero.AutoIncrement = False
                colvarSubsidioNumero.IsNullable = True
                colvarSubsidioNumero.IsPrimaryKey = False
                colvarSubsidioNumero.IsForeignKey = False
                colvarSubsidioNumero.IsReadOnly = False
                ' Read by SubsidioNumeroColumn at index 55.
                schemaTable.Columns.Add(colvarSubsidioNumero)

                ' Index 56, at most 21 characters.
                Dim colvarNib As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Upper case. The property and XML attribute are Nib, and Columns.Nib keeps NIB.
                colvarNib.ColumnName = "NIB"
                colvarNib.DataType = DbType.AnsiString
                colvarNib.MaxLength = 21
                colvarNib.AutoIncrement = False
                colvarNib.IsNullable = True
                colvarNib.IsPrimaryKey = False
                colvarNib.IsForeignKey = False
                colvarNib.IsReadOnly = False
                ' Read by NibColumn at index 56.
                schemaTable.Columns.Add(colvarNib)

                ' Index 57, at most 50 characters.
                Dim colvarEmail_Pai As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Upper-case EMAIL with a mixed-case _Pai suffix. Columns.Email_Pai keeps that
                ' mix, while the property is Email_Pai.
                colvarEmail_Pai.ColumnName = "EMAIL_Pai"
                colvarEmail_Pai.DataType = DbType.AnsiString
                colvarEmail_Pai.MaxLength = 50
                colvarEmail_Pai.AutoIncrement = False
                colvarEmail_Pai.IsNullable = True
                colvarEmail_Pai.IsPrimaryKey = False
                colvarEmail_Pai.IsForeignKey = False
                colvarEmail_Pai.IsReadOnly = False
                ' Read by Email_PaiColumn at index 57.
                schemaTable.Columns.Add(colvarEmail_Pai)

                ' Index 58, at most 50 characters.
                Dim colvarEmail_Mae As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Same mixed spelling pattern as EMAIL_Pai.
                colvarEmail_Mae.ColumnName = "EMAIL_Mae"
                colvarEmail_Mae.DataType = DbType.AnsiString
                colvarEmail_Mae.MaxLength = 50
                colvarEmail_Mae.AutoIncrement = False
                colvarEmail_Mae.IsNullable = True
                colvarEmail_Mae.IsPrimaryKey = False
                colvarEmail_Mae.IsForeignKey = False
                colvarEmail_Mae.IsReadOnly = False
                ' Read by Email_MaeColumn at index 58.
                schemaTable.Columns.Add(colvarEmail_Mae)

                ' Index 59, at most 15 characters.
                Dim colvarTelemovel_Pai As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Mixed case, matching Columns.Telemovel_Pai.
                colvarTelemovel_Pai.ColumnName = "Telemovel_Pai"
                colvarTelemovel_Pai.DataType = DbType.AnsiString
                colvarTelemovel_Pai.MaxLength = 15
                colvarTelemovel_Pai.AutoIncrement = False
                colvarTelemovel_Pai.IsNullable = True
                colvarTelemovel_Pai.IsPrimaryKey = False
                colvarTelemovel_Pai.IsForeignKey = False
                colvarTelemovel_Pai.IsReadOnly = False
                ' Read by Telemovel_PaiColumn at index 59.
                schemaTable.Columns.Add(colvarTelemovel_Pai)

                ' Index 60, at most 15 characters.
                Dim colvarTelemovel_Mae As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Mixed case, matching Columns.Telemovel_Mae.
                colvarTelemovel_Mae.ColumnName = "Telemovel_Mae"
                colvarTelemovel_Mae.DataType = DbType.AnsiString
                colvarTelemovel_Mae.MaxLength = 15
                colvarTelemovel_Mae.AutoIncrement = False
                colvarTelemovel_Mae.IsNullable = True
                colvarTelemovel_Mae.IsPrimaryKey = False
                colvarTelemovel_Mae.IsForeignKey = False
                colvarTelemovel_Mae.IsReadOnly = False
                ' Read by Telemovel_MaeColumn at index 60.
                schemaTable.Columns.Add(colvarTelemovel_Mae)

                ' Index 61, nullable Int32; read as 0 when null.
                Dim colvarId_TipoDocIdent As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' ID in upper case, kept in Columns.Id_TipoDocIdent.
                colvarId_TipoDocIdent.ColumnName = "ID_TipoDocIdent"
                colvarId_TipoDocIdent.DataType = DbType.Int32
                colvarId_TipoDocIdent.MaxLength = 0
                colvarId_TipoDocIdent.AutoIncrement = False
                colvarId_TipoDocIdent.IsNullable = True
                colvarId_TipoDocIdent.IsPrimaryKey = False
                colvarId_TipoDocIdent.IsForeignKey = False
                colvarId_TipoDocIdent.IsReadOnly = False
                ' Read by Id_TipoDocIdentColumn at index 61.
                schemaTable.Columns.Add(colvarId_TipoDocIdent)

                ' Index 62, at most 20 characters.
                Dim colvarNArquivoMorto As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarNArquivoMorto.ColumnName = "NArquivoMorto"
                ' AnsiString of up to 20 characters; the NArquivoMorto property passes it through
                ' unchanged.
                colvarNArquivoMorto.DataType = DbType.AnsiString
                colvarNArquivoMorto.MaxLength = 20
                colvarNArquivoMorto.AutoIncrement = False
                colvarNArquivoMorto.IsNullable = True
                colvarNArquivoMorto.IsPrimaryKey = False
                colvarNArquivoMorto.IsForeignKey = False
                colvarNArquivoMorto.IsReadOnly = False
                ' Read by NArquivoMortoColumn at index 62.
                schemaTable.Columns.Add(colvarNArquivoMorto)

                ' Index 63, at most 32 characters.
                Dim colvarOutroDocIdent As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarOutroDocIdent.ColumnName = "OutroDocIdent"
                colvarOutroDocIdent.DataType = DbType.AnsiString
                ' 32 characters, a limit no other text column in this table uses.
                colvarOutroDocIdent.MaxLength = 32
                colvarOutroDocIdent.AutoIncrement = False
                colvarOutroDocIdent.IsNullable = True
                colvarOutroDocIdent.IsPrimaryKey = False
                colvarOutroDocIdent.IsForeignKey = False
                colvarOutroDocIdent.IsReadOnly = False
                ' Read by OutroDocIdentColumn at index 63.
                schemaTable.Columns.Add(colvarOutroDocIdent)

                ' Index 64, nullable Int32; read as 0 when null.
                Dim colvarNumeroProcesso As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarNumeroProcesso.ColumnName = "NumeroProcesso"
                ' Int32, unlike NArquivoMorto and OutroDocIdent before it, which are text.
                colvarNumeroProcesso.DataType = DbType.Int32
                colvarNumeroProcesso.MaxLength = 0
                colvarNumeroProcesso.AutoIncrement = False
                colvarNumeroProcesso.IsNullable = True
                colvarNumeroProcesso.IsPrimaryKey = False
                colvarNumeroProcesso.IsForeignKey = False
                colvarNumeroProcesso.IsReadOnly = False
                ' Read by NumeroProcessoColumn at index 64.
                schemaTable.Columns.Add(colvarNumeroProcesso)

                ' Index 65. A plain nullable Int32 declared with IsForeignKey False, so this class
                ' loads no related row through it.
                Dim colvarFk_Escola As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarFk_Escola.ColumnName = "FK_Escola"
                ' Int32, read as Integer? by Fk_Escola and Fk_EscolaHasValue.
                colvarFk_Escola.DataType = DbType.Int32
                colvarFk_Escola.MaxLength = 0
                colvarFk_Escola.AutoIncrement = False
                colvarFk_Escola.IsNullable = True
                colvarFk_Escola.IsPrimaryKey = False
                colvarFk_Escola.IsForeignKey = False
                colvarFk_Escola.IsReadOnly = False
                ' Read by Fk_EscolaColumn at index 65.
                schemaTable.Columns.Add(colvarFk_Escola)

                ' Index 66, nullable Boolean; read as False when null.
                Dim colvarBoletimVacinasActualizado As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarBoletimVacinasActualizado.ColumnName = "BoletimVacinasActualizado"
                ' Boolean, read as Boolean? by BoletimVacinasActualizado and its flag.
                colvarBoletimVacinasActualizado.DataType = DbType.Boolean
                colvarBoletimVacinasActualizado.MaxLength = 0
                colvarBoletimVacinasActualizado.AutoIncrement = False
                colvarBoletimVacinasActualizado.IsNullable = True
                colvarBoletimVacinasActualizado.IsPrimaryKey = False
                colvarBoletimVacinasActualizado.IsForeignKey = False
                colvarBoletimVacinasActualizado.IsReadOnly = False
                ' Read by BoletimVacinasActualizadoColumn at index 66.
                schemaTable.Columns.Add(colvarBoletimVacinasActualizado)

                ' Index 67, nullable DateTime; read as 1 January 1900 when null.
                Dim colvarDataProximaVacina As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarDataProximaVacina.ColumnName = "DataProximaVacina"
                ' DateTime, read as DateTime? by DataProximaVacina and its flag.
                colvarDataProximaVacina.DataType = DbType.DateTime
                colvarDataProximaVacina.MaxLength = 0
                colvarDataProximaVacina.AutoIncrement = False
                colvarDataProximaVacina.IsNullable = True
                colvarDataProximaVacina.IsPrimaryKey = False
                colvarDataProximaVacina.IsForeignKey = False
                colvarDataProximaVacina.IsReadOnly = False
                ' Read by DataProximaVacinaColumn at index 67.
                schemaTable.Columns.Add(colvarDataProximaVacina)

                ' Index 68, nullable DateTime; read as 1 January 1900 when null.
                Dim colvarValidadeDocIdent As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarValidadeDocIdent.ColumnName = "ValidadeDocIdent"
                ' DateTime, read as DateTime? by ValidadeDocIdent and its flag.
                colvarValidadeDocIdent.DataType = DbType.DateTime
                colvarValidadeDocIdent.MaxLength = 0
                colvarValidadeDocIdent.AutoIncrement = False
                colvarValidadeDocIdent.IsNullable = True
                colvarValidadeDocIdent.IsPrimaryKey = False
                colvarValidadeDocIdent.IsForeignKey = False
                colvarValidadeDocIdent.IsReadOnly = False
                ' Read by ValidadeDocIdentColumn at index 68.
                schemaTable.Columns.Add(colvarValidadeDocIdent)

                ' Index 69, at most 255 characters.
                Dim colvarEntidadeEmpregadoraPai As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarEntidadeEmpregadoraPai.ColumnName = "EntidadeEmpregadoraPai"
                colvarEntidadeEmpregadoraPai.DataType = DbType.AnsiString
                ' 255 characters, the same limit as NOME, PAI, MAE and RESIDENCIA.
                colvarEntidadeEmpregadoraPai.MaxLength = 255
                colvarEntidadeEmpregadoraPai.AutoIncrement = False
                colvarEntidadeEmpregadoraPai.IsNullable = True
                colvarEntidadeEmpregadoraPai.IsPrimaryKey = False
                colvarEntidadeEmpregadoraPai.IsForeignKey = False
                colvarEntidadeEmpregadoraPai.IsReadOnly = False
                ' Read by EntidadeEmpregadoraPaiColumn at index 69.
                schemaTable.Columns.Add(colvarEntidadeEmpregadoraPai)

                ' Index 70, at most 255 characters.
                Dim colvarEntidadeEmpregadoraMae As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Mixed case, matching Columns.EntidadeEmpregadoraMae.
                colvarEntidadeEmpregadoraMae.ColumnName = "EntidadeEmpregadoraMae"
                colvarEntidadeEmpregadoraMae.DataType = DbType.AnsiString
                colvarEntidadeEmpregadoraMae.MaxLength = 255
                colvarEntidadeEmpregadoraMae.AutoIncrement = False
                colvarEntidadeEmpregadoraMae.IsNullable = True
                colvarEntidadeEmpregadoraMae.IsPrimaryKey = False
                colvarEntidadeEmpregadoraMae.IsForeignKey = False
                colvarEntidadeEmpregadoraMae.IsReadOnly = False
                ' Read by EntidadeEmpregadoraMaeColumn at index 70.
                schemaTable.Columns.Add(colvarEntidadeEmpregadoraMae)

                ' Index 71, at most 50 characters.
                Dim colvarIban As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Upper case; the property and XML attribute are Iban.
                colvarIban.ColumnName = "IBAN"
                colvarIban.DataType = DbType.AnsiString
                colvarIban.MaxLength = 50
                colvarIban.AutoIncrement = False
                colvarIban.IsNullable = True
                colvarIban.IsPrimaryKey = False
                colvarIban.IsForeignKey = False
                colvarIban.IsReadOnly = False
                ' Read by IbanColumn at index 71.
                schemaTable.Columns.Add(colvarIban)

                ' Index 72, at most 50 characters.
                Dim colvarSwift_Bic As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Upper case with an underscore; the Swift_Bic property reaches it through
                ' Columns.Swift_Bic.
                colvarSwift_Bic.ColumnName = "SWIFT_BIC"
                colvarSwift_Bic.DataType = DbType.AnsiString
                colvarSwift_Bic.MaxLength = 50
                colvarSwift_Bic.AutoIncrement = False
                colvarSwift_Bic.IsNullable = True
                colvarSwift_Bic.IsPrimaryKey = False
                colvarSwift_Bic.IsForeignKey = False
                colvarSwift_Bic.IsReadOnly = False
                ' Read by Swift_BicColumn at index 72.
                schemaTable.Columns.Add(colvarSwift_Bic)

                ' Index 73, nullable Int32; read as 0 when null.
                Dim colvarId_Freguesia_Residencia_Antiga As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' A separate column from ID_Freguesia_Residencia at index 47, not a rename of it.
                colvarId_Freguesia_Residencia_Antiga.ColumnName = "ID_Freguesia_Residencia_Antiga"
                colvarId_Freguesia_Residencia_Antiga.DataType = DbType.Int32
                colvarId_Freguesia_Residencia_Antiga.MaxLength = 0
                colvarId_Freguesia_Residencia_Antiga.AutoIncrement = False
                colvarId_Freguesia_Residencia_Antiga.IsNullable = True
                colvarId_Freguesia_Residencia_Antiga.IsPrimaryKey = False
                colvarId_Freguesia_Residencia_Antiga.IsForeignKey = False
                colvarId_Freguesia_Residencia_Antiga.IsReadOnly = False
                ' Read by Id_Freguesia_Residencia_AntigaColumn at index 73.
                schemaTable.Columns.Add(colvarId_Freguesia_Residencia_Antiga)

                ' Index 74. Declared with IsForeignKey False like the other FK_ columns; read as 0
                ' when null.
                Dim colvarFk_Provincia As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarFk_Provincia.ColumnName = "FK_Provincia"
                ' Int32, read as Integer? by Fk_Provincia and its flag.
                colvarFk_Provincia.DataType = DbType.Int32
                colvarFk_Provincia.MaxLength = 0
                colvarFk_Provincia.AutoIncrement = False
                colvarFk_Provincia.IsNullable = True
                colvarFk_Provincia.IsPrimaryKey = False
                colvarFk_Provincia.IsForeignKey = False
                colvarFk_Provincia.IsReadOnly = False
                ' Read by Fk_ProvinciaColumn at index 74. FK_Municipio and FK_Comuna follow in
                ' that order.
                schemaTable.Columns.Add(colvarFk_Provincia)

                ' Index 75, nullable Int32; read as 0 when null.
                Dim colvarFk_Municipio As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' FK in upper case, like FK_Provincia.
                colvarFk_Municipio.ColumnName = "FK_Municipio"
                colvarFk_Municipio.DataType = DbType.Int32
                colvarFk_Municipio.MaxLength = 0
                colvarFk_Municipio.AutoIncrement = False
                colvarFk_Municipio.IsNullable = True
                colvarFk_Municipio.IsPrimaryKey = False
                colvarFk_Municipio.IsForeignKey = False
                colvarFk_Municipio.IsReadOnly = False
                ' Read by Fk_MunicipioColumn at index 75.
                schemaTable.Columns.Add(colvarFk_Municipio)

                ' Index 76, nullable Int32; read as 0 when null.
                Dim colvarFk_Comuna As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' FK in upper case, like FK_Provincia.
                colvarFk_Comuna.ColumnName = "FK_Comuna"
                colvarFk_Comuna.DataType = DbType.Int32
                colvarFk_Comuna.MaxLength = 0
                colvarFk_Comuna.AutoIncrement = False
                colvarFk_Comuna.IsNullable = True
                colvarFk_Comuna.IsPrimaryKey = False
                colvarFk_Comuna.IsForeignKey = False
                colvarFk_Comuna.IsReadOnly = False
                ' Read by Fk_ComunaColumn at index 76.
                schemaTable.Columns.Add(colvarFk_Comuna)

                ' Index 77, nullable Int32; read as 0 when null.
                Dim colvarFk_ProvinciaResidencia As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Separate from FK_Provincia at 74. The three Residencia columns from here repeat
                ' the Provincia, Municipio, Comuna order at 77 to 79.
                colvarFk_ProvinciaResidencia.ColumnName = "FK_ProvinciaResidencia"
                colvarFk_ProvinciaResidencia.DataType = DbType.Int32
                colvarFk_ProvinciaResidencia.MaxLength = 0
                colvarFk_ProvinciaResidencia.AutoIncrement = False
                colvarFk_ProvinciaResidencia.IsNullable = True
                colvarFk_ProvinciaResidencia.IsPrimaryKey = False
                colvarFk_ProvinciaResidencia.IsForeignKey = False
                colvarFk_ProvinciaResidencia.IsReadOnly = False
                ' Read by Fk_ProvinciaResidenciaColumn at index 77.
                schemaTable.Columns.Add(colvarFk_ProvinciaResidencia)

                ' Index 78, nullable Int32; read as 0 when null.
                Dim colvarFk_MunicipioResidencia As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarFk_MunicipioResidencia.ColumnName = "FK_MunicipioResidencia"
                colvarFk_MunicipioResidencia.DataType = DbType.Int32
                colvarFk_MunicipioResidencia.MaxLength = 0
                colvarFk_MunicipioResidencia.AutoIncrement = False
                colvarFk_MunicipioResidencia.IsNullable = True
                colvarFk_MunicipioResidencia.IsPrimaryKey = False
                colvarFk_MunicipioResidencia.IsForeignKey = False
                colvarFk_MunicipioResidencia.IsReadOnly = False
                ' Read by Fk_MunicipioResidenciaColumn at index 78.
                schemaTable.Columns.Add(colvarFk_MunicipioResidencia)

                ' Index 79, nullable Int32; read as 0 when null.
                Dim colvarFk_ComunaResidencia As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarFk_ComunaResidencia.ColumnName = "FK_ComunaResidencia"
                colvarFk_ComunaResidencia.DataType = DbType.Int32
                colvarFk_ComunaResidencia.MaxLength = 0
                colvarFk_ComunaResidencia.AutoIncrement = False
                colvarFk_ComunaResidencia.IsNullable = True
                colvarFk_ComunaResidencia.IsPrimaryKey = False
                colvarFk_ComunaResidencia.IsForeignKey = False
                colvarFk_ComunaResidencia.IsReadOnly = False
                ' Read by Fk_ComunaResidenciaColumn at index 79.
                schemaTable.Columns.Add(colvarFk_ComunaResidencia)

                ' Index 80, at most 1000 characters.
                Dim colvarNomeAbreviado As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarNomeAbreviado.ColumnName = "NomeAbreviado"
                colvarNomeAbreviado.DataType = DbType.AnsiString
                ' 1000 characters, second only to the 8000 of Observ.
                colvarNomeAbreviado.MaxLength = 1000
                colvarNomeAbreviado.AutoIncrement = False
                colvarNomeAbreviado.IsNullable = True
                colvarNomeAbreviado.IsPrimaryKey = False
                colvarNomeAbreviado.IsForeignKey = False
                colvarNomeAbreviado.IsReadOnly = False
                ' Read by NomeAbreviadoColumn at index 80.
                schemaTable.Columns.Add(colvarNomeAbreviado)

                ' Index 81, at most 250 characters.
                Dim colvarNumIDAngola As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarNumIDAngola.ColumnName = "NumIDAngola"
                colvarNumIDAngola.DataType = DbType.AnsiString
                ' 250 characters, the limit shared with Residencia2, NumIDAngolaPai and
                ' NumIDAngolaMae.
                colvarNumIDAngola.MaxLength = 250
                colvarNumIDAngola.AutoIncrement = False
                colvarNumIDAngola.IsNullable = True
                colvarNumIDAngola.IsPrimaryKey = False
                colvarNumIDAngola.IsForeignKey = False
                colvarNumIDAngola.IsReadOnly = False
                ' Read by NumIDAngolaColumn at index 81.
                schemaTable.Columns.Add(colvarNumIDAngola)

                ' Index 82, at most 250 characters, unlike the 255 allowed for RESIDENCIA.
                Dim colvarResidencia2 As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarResidencia2.ColumnName = "Residencia2"
                colvarResidencia2.DataType = DbType.AnsiString
                colvarResidencia2.MaxLength = 250
                colvarResidencia2.AutoIncrement = False
                colvarResidencia2.IsNullable = True
                colvarResidencia2.IsPrimaryKey = False
                colvarResidencia2.IsForeignKey = False
                colvarResidencia2.IsReadOnly = False
                ' Read by Residencia2Column at index 82.
                schemaTable.Columns.Add(colvarResidencia2)

                ' Index 83, at most 250 characters.
                Dim colvarNumIDAngolaPai As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarNumIDAngolaPai.ColumnName = "NumIDAngolaPai"
                colvarNumIDAngolaPai.DataType = DbType.AnsiString
                colvarNumIDAngolaPai.MaxLength = 250
                colvarNumIDAngolaPai.AutoIncrement = False
                colvarNumIDAngolaPai.IsNullable = True
                colvarNumIDAngolaPai.IsPrimaryKey = False
                colvarNumIDAngolaPai.IsForeignKey = False
                colvarNumIDAngolaPai.IsReadOnly = False
                ' Read by NumIDAngolaPaiColumn at index 83.
                schemaTable.Columns.Add(colvarNumIDAngolaPai)

                ' Index 84, at most 250 characters.
                Dim colvarNumIDAngolaMae As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarNumIDAngolaMae.ColumnName = "NumIDAngolaMae"
                colvarNumIDAngolaMae.DataType = DbType.AnsiString
                colvarNumIDAngolaMae.MaxLength = 250
                colvarNumIDAngolaMae.AutoIncrement = False
                colvarNumIDAngolaMae.IsNullable = True
                colvarNumIDAngolaMae.IsPrimaryKey = False
                colvarNumIDAngolaMae.IsForeignKey = False
                colvarNumIDAngolaMae.IsReadOnly = False
                ' Read by NumIDAngolaMaeColumn at index 84.
                schemaTable.Columns.Add(colvarNumIDAngolaMae)

                ' Index 85. The first of six audit columns, three nullable DateTimes each paired
                ' with a 255-character name column.
                Dim colvarCreatedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarCreatedOn.ColumnName = "CreatedOn"
                ' DateTime, read as DateTime? by CreatedOn and CreatedOnHasValue.
                colvarCreatedOn.DataType = DbType.DateTime
                colvarCreatedOn.MaxLength = 0
                colvarCreatedOn.AutoIncrement = False
                colvarCreatedOn.IsNullable = True
                colvarCreatedOn.IsPrimaryKey = False
                colvarCreatedOn.IsForeignKey = False
                colvarCreatedOn.IsReadOnly = False
                ' Read by CreatedOnColumn at index 85.
                schemaTable.Columns.Add(colvarCreatedOn)

                ' Index 86, at most 255 characters.
                Dim colvarCreatedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' Text of up to 255 characters. Within this class it is written only through the
                ' CreatedBy property, which Insert and Update both call.
                colvarCreatedBy.ColumnName = "CreatedBy"
                colvarCreatedBy.DataType = DbType.AnsiString
                colvarCreatedBy.MaxLength = 255
                colvarCreatedBy.AutoIncrement = False
                colvarCreatedBy.IsNullable = True
                colvarCreatedBy.IsPrimaryKey = False
                colvarCreatedBy.IsForeignKey = False
                colvarCreatedBy.IsReadOnly = False
                ' Read by CreatedByColumn at index 86.
                schemaTable.Columns.Add(colvarCreatedBy)

                ' Index 87, nullable DateTime; read as 1 January 1900 when null.
                Dim colvarModifiedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarModifiedOn.ColumnName = "ModifiedOn"
                ' DateTime, read as DateTime? by ModifiedOn and its flag.
                colvarModifiedOn.DataType = DbType.DateTime
                colvarModifiedOn.MaxLength = 0
                colvarModifiedOn.AutoIncrement = False
                colvarModifiedOn.IsNullable = True
                colvarModifiedOn.IsPrimaryKey = False
                colvarModifiedOn.IsForeignKey = False
                colvarModifiedOn.IsReadOnly = False
                ' Read by ModifiedOnColumn at index 87.
                schemaTable.Columns.Add(colvarModifiedOn)

                ' Index 88, at most 255 characters.
                Dim colvarModifiedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarModifiedBy.ColumnName = "ModifiedBy"
                colvarModifiedBy.DataType = DbType.AnsiString
                colvarModifiedBy.MaxLength = 255
                colvarModifiedBy.AutoIncrement = False
                colvarModifiedBy.IsNullable = True
                colvarModifiedBy.IsPrimaryKey = False
                colvarModifiedBy.IsForeignKey = False
                colvarModifiedBy.IsReadOnly = False
                ' Read by ModifiedByColumn at index 88.
                schemaTable.Columns.Add(colvarModifiedBy)

                ' Index 89, nullable DateTime; read as 1 January 1900 when null.
                Dim colvarDeletedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarDeletedOn.ColumnName = "DeletedOn"
                ' DateTime, read as DateTime? by DeletedOn and its flag.
                colvarDeletedOn.DataType = DbType.DateTime
                colvarDeletedOn.MaxLength = 0
                colvarDeletedOn.AutoIncrement = False
                colvarDeletedOn.IsNullable = True
                colvarDeletedOn.IsPrimaryKey = False
                colvarDeletedOn.IsForeignKey = False
                colvarDeletedOn.IsReadOnly = False
                ' Read by DeletedOnColumn at index 89.
                schemaTable.Columns.Add(colvarDeletedOn)

                ' Index 90. DeletedBy is the last column, so the table has 91 columns and
                ' Schema.Columns accepts indices 0 to 90.
                Dim colvarDeletedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                colvarDeletedBy.ColumnName = "DeletedBy"
                colvarDeletedBy.DataType = DbType.AnsiString
                colvarDeletedBy.MaxLength = 255
                colvarDeletedBy.AutoIncrement = False
                colvarDeletedBy.IsNullable = True
                colvarDeletedBy.IsPrimaryKey = False
                colvarDeletedBy.IsForeignKey = False
                colvarDeletedBy.IsReadOnly = False
                ' The final Add. A column appended after this line would take index 91 and would
                ' need its own Columns entry and typed column property. Insert and Update would
                ' also leave it unset unless they gain a parameter for it.
                schemaTable.Columns.Add(colvarDeletedBy)

                ' BaseSchema is only assigned after all 91 columns are in place. Because of that,
                ' Schema never returns a table with a partial column list once the build has
                ' finished.
                BaseSchema = schemaTable
                ' Registers the same definition with the provider under I_IdentAluno, using the
                ' provider name from the table declaration.
                DataService.Providers("SubSonicProviderIdentificacao").AddSchema("I_IdentAluno", schemaTable)
            End If
        End Sub

        ''' <summary>
        ''' Starts a query against I_IdentAluno. Going through Schema builds the column list first
        ''' if no instance exists yet.
        ''' </summary>
        Public Shared Function CreateQuery() As Query
            ' Each call constructs a fresh Query, so conditions added to one query are not seen by
            ' the query the next call returns.
            Return New Query(Schema)
        End Function
#End Region

#Region "Props"

        ''' <summary>
        ''' Primary key, read as a plain Integer because its column is the only non-nullable one.
        ''' Update assigns it to choose the row. Insert leaves it unset for the database to
        ''' generate.
        ''' </summary>
        <XmlAttribute("Pk_IdentAluno")> _
        Public Property Pk_IdentAluno() As Integer
            Get
                ' Goes through Columns.Pk_IdentAluno, whose string keeps the upper-case PK_
                ' prefix, so the lookup uses the database spelling rather than the property name.
                Return GetColumnValue(Of Integer)(Columns.Pk_IdentAluno)
            End Get
            Set(ByVal value As Integer)
                ' Update is the only method in this class that calls this setter; Insert never
                ' does.
                SetColumnValue(Columns.Pk_IdentAluno, value)
            End Set
        End Property

        ''' <summary>
        ''' Text properties pass values through unchanged, with no trimming or length check here.
        ''' The only bound is the column's MaxLength, 255 for NOME.
        ''' </summary>
        <XmlAttribute("Nome")> _
        Public Property Nome() As String
            Get
                ' Returned exactly as GetColumnValue gives it, with none of the null replacement
                ' the Integer, Boolean and DateTime getters apply.
                Return GetColumnValue(Of String)(Columns.Nome)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Nome, value)
            End Set
        End Property

        ''' <summary>
        ''' Serialized as an XML attribute named Pai, the property spelling, while the column behind
        ''' it is PAI.
        ''' </summary>
        <XmlAttribute("Pai")> _
        Public Property Pai() As String
            Get
                ' Looks the value up through Columns.Pai, so the base class sees the database
                ' spelling PAI.
                Return GetColumnValue(Of String)(Columns.Pai)
            End Get
            Set(ByVal value As String)
                ' Insert and Update reach this setter with their varPai argument.
                SetColumnValue(Columns.Pai, value)
            End Set
        End Property

        ''' <summary>
        ''' XML attribute Mae; the column behind it is MAE.
        ''' </summary>
        <XmlAttribute("Mae")> _
        Public Property Mae() As String
            Get
                Return GetColumnValue(Of String)(Columns.Mae)
            End Get
            Set(ByVal value As String)
                ' Insert and Update reach this setter with varMae, which comes just after varPai
                ' in both parameter lists.
                SetColumnValue(Columns.Mae, value)
            End Set
        End Property

        ''' <summary>
        ''' No check on length happens here, although the SEXO column holds a single character.
        ''' </summary>
        <XmlAttribute("Sexo")> _
        Public Property Sexo() As String
            Get
                ' Returned as stored; the getter neither trims nor pads the value to the
                ' one-character width of SEXO.
                Return GetColumnValue(Of String)(Columns.Sexo)
            End Get
            Set(ByVal value As String)
                ' Insert and Update pass varSexo to this setter exactly as they receive it.
                SetColumnValue(Columns.Sexo, value)
            End Set
        End Property

        ''' <summary>
        ''' A nullable date exposed as a plain DateTime. A null reads back as 1 January 1900, so
        ''' that date and "not set" look the same; only NascimentoHasValue tells them apart.
        ''' </summary>
        <XmlAttribute("Nascimento")> _
        Public Property Nascimento() As DateTime
            Get
                ' Read as DateTime? so that a null shows up as HasValue False before the sentinel
                ' replaces it.
                Dim result As DateTime? = GetColumnValue(Of DateTime?)(Columns.Nascimento)
                If Not result.HasValue Then
                    ' This 1 January 1900 sentinel is also used by NascimentoHasValue and by every
                    ' other nullable date in this class. Changing it in one place alone would make
                    ' the flag setter and the getter disagree.
                    Return New DateTime(1900, 1, 1)
                End If
                ' Any stored date comes back unchanged. A stored 1 January 1900 therefore looks
                ' exactly like a null.
                Return result.Value
            End Get
            Set(ByVal value As DateTime)
                ' Any assignment stores a non-null value, even 1 January 1900. After that,
                ' NascimentoHasValue reads True.
                SetColumnValue(Columns.Nascimento, value)
            End Set
        End Property

        ''' <summary>
        ''' Not written to XML. After a serialize and deserialize round trip, a null date arrives as
        ''' the 1 January 1900 written from the getter and is stored as a real value, so the flag
        ''' reads True.
        ''' </summary>
        <XmlIgnore()> _
        Public Property NascimentoHasValue() As Boolean
            Get
                ' True for any stored date, the sentinel included; only a database null gives
                ' False.
                If GetColumnValue(Of DateTime?)(Columns.Nascimento).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                ' The current value is read first, because setting True has to know whether a date
                ' is already there.
                Dim current As DateTime? = GetColumnValue(Of DateTime?)(Columns.Nascimento)
                ' False clears the column to null. True writes the sentinel only when the column
                ' is null and leaves an existing date alone. For example, with 3 May 2010 stored,
                ' setting True keeps 3 May 2010; with null stored, it writes 1 January 1900.
                If Not value Then
                    ' Nothing goes in as Object, so the column gets a null reference, not a
                    ' default DateTime. Afterwards Nascimento reads the sentinel and this flag
                    ' reads False.
                    SetColumnValue(Columns.Nascimento, Nothing)
                ElseIf value And Not current.HasValue Then
                    SetColumnValue(Columns.Nascimento, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        ''' <summary>
        ''' A nullable Int32 exposed as Integer. A null reads as 0, and without BiHasValue it cannot
        ''' be told apart from a stored 0.
        ''' </summary>
        <XmlAttribute("Bi")> _
        Public Property Bi() As Integer
            Get
                ' Read as Integer? so that a null can be seen before it becomes 0.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Bi)
                If Not result.HasValue Then
                    Return 0
                End If
                ' A stored value comes back unchanged: a stored 42 gives 42 and a stored 0 gives
                ' 0.
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer, 0 included, makes the column non-null, so BiHasValue reads True
                ' after this setter.
                SetColumnValue(Columns.Bi, value)
            End Set
        End Property

        ''' <summary>
        ''' Reports whether BI holds a value, including a stored 0.
        ''' </summary>
        <XmlIgnore()> _
        Public Property BiHasValue() As Boolean
            Get
                ' Tests the raw Integer? instead of Bi, since Bi returns 0 both for a stored 0 and
                ' for a null.
                If GetColumnValue(Of Integer?)(Columns.Bi).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Bi)
                ' False writes null. True writes 0 only when the column is null, so an existing
                ' number such as 12345 is kept.
                If Not value Then
                    ' Passed as Object, so this stores null rather than 0. Bi then still reads 0,
                    ' but BiHasValue reads False.
                    SetColumnValue(Columns.Bi, Nothing)
                ElseIf value And Not current.HasValue Then
                    SetColumnValue(Columns.Bi, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same null-to-1 January 1900 mapping as Nascimento. Data_BiHasValue is the only way to
        ''' tell whether a date was stored.
        ''' </summary>
        <XmlAttribute("Data_Bi")> _
        Public Property Data_Bi() As DateTime
            Get
                ' Read as DateTime? so that a null is caught before the sentinel is substituted.
                Dim result As DateTime? = GetColumnValue(Of DateTime?)(Columns.Data_Bi)
                If Not result.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return result.Value
            End Get
            Set(ByVal value As DateTime)
                ' Any date written here, the 1900 sentinel included, makes Data_BiHasValue read
                ' True.
                SetColumnValue(Columns.Data_Bi, value)
            End Set
        End Property

        ''' <summary>
        ''' Kept out of XML like every HasValue flag, so the serialized form carries only Data_Bi,
        ''' and a null date travels as the 1900 sentinel.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Data_BiHasValue() As Boolean
            Get
                ' Tests the raw nullable value, since Data_Bi itself never shows a null.
                If GetColumnValue(Of DateTime?)(Columns.Data_Bi).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                ' True on a null column writes 1 January 1900; False clears any stored date.
                Dim current As DateTime? = GetColumnValue(Of DateTime?)(Columns.Data_Bi)
                If Not value Then
                    ' Stores a null reference. Data_Bi then reads 1 January 1900 and this flag
                    ' reads False.
                    SetColumnValue(Columns.Data_Bi, Nothing)
                ElseIf value And Not current.HasValue Then
                    SetColumnValue(Columns.Data_Bi, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        ''' <summary>
        ''' XML attribute Residencia; the column behind it is RESIDENCIA.
        ''' </summary>
        <XmlAttribute("Residencia")> _
        Public Property Residencia() As String
            Get
                ' Looked up through Columns.Residencia, not through the separate Residencia2
                ' column.
                Return GetColumnValue(Of String)(Columns.Residencia)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Residencia, value)
            End Set
        End Property

        ''' <summary>
        ''' Accepts up to 20 characters in the database, five more than TELEFONE2 and TELEFONE3.
        ''' </summary>
        <XmlAttribute("TELEFONE1")> _
        Public Property TELEFONE1() As String
            Get
                ' Property, XML attribute and column all use the spelling TELEFONE1.
                Return GetColumnValue(Of String)(Columns.TELEFONE1)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.TELEFONE1, value)
            End Set
        End Property

        ''' <summary>
        ''' Accepts up to 15 characters in the database.
        ''' </summary>
        <XmlAttribute("TELEFONE2")> _
        Public Property TELEFONE2() As String
            Get
                ' Returned as stored, with no null replacement.
                Return GetColumnValue(Of String)(Columns.TELEFONE2)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.TELEFONE2, value)
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as TELEFONE2, over a column with the same 15-character limit.
        ''' </summary>
        <XmlAttribute("TELEFONE3")> _
        Public Property TELEFONE3() As String
            Get
                Return GetColumnValue(Of String)(Columns.TELEFONE3)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.TELEFONE3, value)
            End Set
        End Property

        ''' <summary>
        ''' XML attribute Fax; the column behind it is FAX.
        ''' </summary>
        <XmlAttribute("Fax")> _
        Public Property Fax() As String
            Get
                Return GetColumnValue(Of String)(Columns.Fax)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Fax, value)
            End Set
        End Property

        ''' <summary>
        ''' XML attribute Email; the column behind it is EMAIL.
        ''' </summary>
        <XmlAttribute("Email")> _
        Public Property Email() As String
            Get
                Return GetColumnValue(Of String)(Columns.Email)
            End Get
            Set(ByVal value As String)
                ' Insert and Update reach this setter with varEmail, the last text argument before
                ' varDeslocado.
                SetColumnValue(Columns.Email, value)
            End Set
        End Property

        ''' <summary>
        ''' A nullable Boolean exposed as Boolean, so null and False both read as False.
        ''' DeslocadoHasValue separates them.
        ''' </summary>
        <XmlAttribute("Deslocado")> _
        Public Property Deslocado() As Boolean
            Get
                ' Read as Boolean? so that a null is visible before it is folded into False.
                Dim result As Boolean? = GetColumnValue(Of Boolean?)(Columns.Deslocado)
                If Not result.HasValue Then
                    Return False
                End If
                ' Only a stored True returns True; a stored False and a null both end as False.
                Return result.Value
            End Get
            Set(ByVal value As Boolean)
                ' Either value stores a real Boolean, so DeslocadoHasValue reads True afterwards
                ' whatever was assigned.
                SetColumnValue(Columns.Deslocado, value)
            End Set
        End Property

        ''' <summary>
        ''' Left out of XML. An XML round trip turns a null Deslocado into a stored False, because
        ''' the getter wrote False and deserializing assigns it back.
        ''' </summary>
        <XmlIgnore()> _
        Public Property DeslocadoHasValue() As Boolean
            Get
                ' Only a database null gives False here.
                If GetColumnValue(Of Boolean?)(Columns.Deslocado).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Boolean? = GetColumnValue(Of Boolean?)(Columns.Deslocado)
                ' Setting True on a null column stores False, not True. The flag only marks the
                ' value as present; to store True, assign Deslocado itself.
                If Not value Then
                    ' Nothing passed as Object writes null. Deslocado then reads False, exactly as
                    ' it would for a stored False.
                    SetColumnValue(Columns.Deslocado, Nothing)
                ElseIf value And Not current.HasValue Then
                    SetColumnValue(Columns.Deslocado, False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0. Check Tempo_PercursoHasValue to tell null apart from a stored 0.
        ''' </summary>
        <XmlAttribute("Tempo_Percurso")> _
        Public Property Tempo_Percurso() As Integer
            Get
                ' Read as Integer?. A null becomes 0 below, while a stored 25 gives 25.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Tempo_Percurso)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Writing 0 stores a real 0, after which Tempo_PercursoHasValue reads True.
                SetColumnValue(Columns.Tempo_Percurso, value)
            End Set
        End Property

        ''' <summary>
        ''' Left out of XML, so after a round trip a null comes back as a stored 0, written back
        ''' through Tempo_Percurso.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Tempo_PercursoHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Tempo_Percurso).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Tempo_Percurso)
                If Not value Then
                    ' Stores null. The getter then returns 0 and the flag reads False.
                    SetColumnValue(Columns.Tempo_Percurso, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Reached only while the column is null; a stored 25 is left as it is.
                    SetColumnValue(Columns.Tempo_Percurso, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Database name is N_BENEF; at most 20 characters.
        ''' </summary>
        <XmlAttribute("N_Benef")> _
        Public Property N_Benef() As String
            Get
                ' Looked up through Columns.N_Benef, which keeps the upper-case N_BENEF.
                Return GetColumnValue(Of String)(Columns.N_Benef)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.N_Benef, value)
            End Set
        End Property

        ''' <summary>
        ''' Null and False both read as False. FotografiaHasValue tells them apart.
        ''' </summary>
        <XmlAttribute("Fotografia")> _
        Public Property Fotografia() As Boolean
            Get
                ' Read as Boolean? before a null is folded into False.
                Dim result As Boolean? = GetColumnValue(Of Boolean?)(Columns.Fotografia)
                If Not result.HasValue Then
                    Return False
                End If
                Return result.Value
            End Get
            Set(ByVal value As Boolean)
                ' Either value stores a real Boolean, after which FotografiaHasValue reads True.
                SetColumnValue(Columns.Fotografia, value)
            End Set
        End Property

        ''' <summary>
        ''' Left out of XML. A null Fotografia is serialized as False and comes back as a stored
        ''' False.
        ''' </summary>
        <XmlIgnore()> _
        Public Property FotografiaHasValue() As Boolean
            Get
                ' Only a database null gives False.
                If GetColumnValue(Of Boolean?)(Columns.Fotografia).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Boolean? = GetColumnValue(Of Boolean?)(Columns.Fotografia)
                ' As with Deslocado, switching the flag on for a null column stores False; assign
                ' Fotografia to store True.
                If Not value Then
                    ' Writes null. Fotografia then reads False, the same as for a stored False.
                    SetColumnValue(Columns.Fotografia, Nothing)
                ElseIf value And Not current.HasValue Then
                    SetColumnValue(Columns.Fotografia, False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0. Id_Servico_SocialHasValue tells a null apart from a stored 0.
        ''' </summary>
        <XmlAttribute("Id_Servico_Social")> _
        Public Property Id_Servico_Social() As Integer
            Get
                ' Read as Integer?, so a null is caught before the 0 below replaces it.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Servico_Social)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Writing any Integer, 0 included, replaces a null with a real value.
                SetColumnValue(Columns.Id_Servico_Social, value)
            End Set
        End Property

        ''' <summary>
        ''' Not serialized; after an XML round trip a null column comes back as a stored 0.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Id_Servico_SocialHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Id_Servico_Social).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Servico_Social)
                If Not value Then
                    ' Stores null. Id_Servico_Social then reads 0 while this flag reads False.
                    SetColumnValue(Columns.Id_Servico_Social, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Leaves a stored value alone and writes 0 only where there was a null.
                    SetColumnValue(Columns.Id_Servico_Social, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Id_NaturalidadeHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Id_Naturalidade")> _
        Public Property Id_Naturalidade() As Integer
            Get
                ' Read as Integer?. A null becomes 0 below, while a stored 7 stays 7.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Naturalidade)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Insert and Update both call this setter, so after either one the column is not
                ' null.
                SetColumnValue(Columns.Id_Naturalidade, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Id_NaturalidadeHasValue() As Boolean
            Get
                ' Tests the raw nullable value, since Id_Naturalidade reads 0 both for a null and
                ' for a stored 0.
                If GetColumnValue(Of Integer?)(Columns.Id_Naturalidade).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Naturalidade)
                If Not value Then
                    ' Stores null rather than 0, because Nothing is passed as Object.
                    SetColumnValue(Columns.Id_Naturalidade, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Reached only for a null column; a stored 7 is kept.
                    SetColumnValue(Columns.Id_Naturalidade, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Id_NacionalidadeHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Id_Nacionalidade")> _
        Public Property Id_Nacionalidade() As Integer
            Get
                ' Read as Integer? so that a null can be detected before it becomes 0.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Nacionalidade)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any value written here clears the null, so Id_NacionalidadeHasValue reads True
                ' after it.
                SetColumnValue(Columns.Id_Nacionalidade, value)
            End Set
        End Property

        ''' <summary>
        ''' Not serialized. XML output carries only Id_Nacionalidade, where a null appears as 0.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Id_NacionalidadeHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Id_Nacionalidade).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Nacionalidade)
                If Not value Then
                    ' Stores a null. The property then reads 0 and the flag reads False.
                    SetColumnValue(Columns.Id_Nacionalidade, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only into a null column.
                    SetColumnValue(Columns.Id_Nacionalidade, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Id_Codigo_PostalHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Id_Codigo_Postal")> _
        Public Property Id_Codigo_Postal() As Integer
            Get
                ' Read as Integer?, so a null and a stored 0 still differ here, even though both
                ' return 0 below.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Codigo_Postal)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer, including 0, stores a real value.
                SetColumnValue(Columns.Id_Codigo_Postal, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Id_Codigo_PostalHasValue() As Boolean
            Get
                ' Only a database null gives False.
                If GetColumnValue(Of Integer?)(Columns.Id_Codigo_Postal).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Codigo_Postal)
                If Not value Then
                    ' Clears the column to null; Id_Codigo_Postal then reads 0.
                    SetColumnValue(Columns.Id_Codigo_Postal, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only when nothing is stored; an existing value stays.
                    SetColumnValue(Columns.Id_Codigo_Postal, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes the column spelled Codigo_deficiencia through
        ''' Columns.Codigo_Deficiencia. Null reads as 0.
        ''' </summary>
        <XmlAttribute("Codigo_Deficiencia")> _
        Public Property Codigo_Deficiencia() As Integer
            Get
                ' Read through Columns.Codigo_Deficiencia, whose string is the lower-case
                ' Codigo_deficiencia.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Codigo_Deficiencia)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Writes through the same lower-case column name that the getter reads.
                SetColumnValue(Columns.Codigo_Deficiencia, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Codigo_DeficienciaHasValue() As Boolean
            Get
                ' Tests the raw Integer?, because the property reads 0 both for a null and for a
                ' stored 0.
                If GetColumnValue(Of Integer?)(Columns.Codigo_Deficiencia).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Codigo_Deficiencia)
                If Not value Then
                    ' Stores null; the property then reads 0.
                    SetColumnValue(Columns.Codigo_Deficiencia, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only into a null column.
                    SetColumnValue(Columns.Codigo_Deficiencia, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes the column spelled Codigo_transporte. Null reads as 0.
        ''' </summary>
        <XmlAttribute("Codigo_Transporte")> _
        Public Property Codigo_Transporte() As Integer
            Get
                ' Read through Columns.Codigo_Transporte, whose string is the lower-case
                ' Codigo_transporte.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Codigo_Transporte)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Writes under the same lower-case column name that the getter reads.
                SetColumnValue(Columns.Codigo_Transporte, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Codigo_TransporteHasValue() As Boolean
            Get
                ' Only a database null gives False.
                If GetColumnValue(Of Integer?)(Columns.Codigo_Transporte).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Codigo_Transporte)
                If Not value Then
                    ' Stores null. Codigo_Transporte then reads 0 and this flag reads False.
                    SetColumnValue(Columns.Codigo_Transporte, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only where the column was null.
                    SetColumnValue(Columns.Codigo_Transporte, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Codigo_Nivel_PaiHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Codigo_Nivel_Pai")> _
        Public Property Codigo_Nivel_Pai() As Integer
            Get
                ' Read as Integer?. For example, a stored 2 returns 2 and a null returns 0 below.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Codigo_Nivel_Pai)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Insert passes varCodigo_Nivel_Pai here, so a newly inserted record always has a
                ' value in this column.
                SetColumnValue(Columns.Codigo_Nivel_Pai, value)
            End Set
        End Property

        ''' <summary>
        ''' Not serialized, so XML carries only the reading of Codigo_Nivel_Pai, with a null written
        ''' as 0.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Codigo_Nivel_PaiHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Codigo_Nivel_Pai).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Codigo_Nivel_Pai)
                If Not value Then
                    ' Stores null rather than 0, since Nothing is passed as Object.
                    SetColumnValue(Columns.Codigo_Nivel_Pai, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only while the column is null.
                    SetColumnValue(Columns.Codigo_Nivel_Pai, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Codigo_Nivel_MaeHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Codigo_Nivel_Mae")> _
        Public Property Codigo_Nivel_Mae() As Integer
            Get
                ' Same null-to-0 reading as Codigo_Nivel_Pai.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Codigo_Nivel_Mae)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer written here, 0 included, leaves the column non-null.
                SetColumnValue(Columns.Codigo_Nivel_Mae, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Codigo_Nivel_MaeHasValue() As Boolean
            Get
                ' Only a database null gives False.
                If GetColumnValue(Of Integer?)(Columns.Codigo_Nivel_Mae).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Codigo_Nivel_Mae)
                If Not value Then
                    ' Clears the column; the property then reads 0.
                    SetColumnValue(Columns.Codigo_Nivel_Mae, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' A stored value is kept; 0 is written only into a null.
                    SetColumnValue(Columns.Codigo_Nivel_Mae, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Codigo_Socio_PaiHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Codigo_Socio_Pai")> _
        Public Property Codigo_Socio_Pai() As Integer
            Get
                ' Read as Integer?, so the null case is seen before it is turned into 0.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Codigo_Socio_Pai)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Update passes varCodigo_Socio_Pai here, replacing whatever was stored, null
                ' included.
                SetColumnValue(Columns.Codigo_Socio_Pai, value)
            End Set
        End Property

        ''' <summary>
        ''' Left out of XML like the other flags.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Codigo_Socio_PaiHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Codigo_Socio_Pai).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Codigo_Socio_Pai)
                If Not value Then
                    ' Stores a null reference through the Object parameter.
                    SetColumnValue(Columns.Codigo_Socio_Pai, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Reached only for a null column; an existing number is left as it is.
                    SetColumnValue(Columns.Codigo_Socio_Pai, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Codigo_Socio_MaeHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Codigo_Socio_Mae")> _
        Public Property Codigo_Socio_Mae() As Integer
            Get
                ' Read as Integer?; a stored 0 and a null both return 0 below.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Codigo_Socio_Mae)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Writes a real value, so Codigo_Socio_MaeHasValue reads True afterwards.
                SetColumnValue(Columns.Codigo_Socio_Mae, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Codigo_Socio_MaeHasValue() As Boolean
            Get
                ' Only a database null gives False.
                If GetColumnValue(Of Integer?)(Columns.Codigo_Socio_Mae).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Codigo_Socio_Mae)
                If Not value Then
                    ' Stores null; the property then reads 0.
                    SetColumnValue(Columns.Codigo_Socio_Mae, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only into a null column.
                    SetColumnValue(Columns.Codigo_Socio_Mae, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Id_UtilizadorHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Id_Utilizador")> _
        Public Property Id_Utilizador() As Integer
            Get
                ' Read as Integer?. For example, a stored 15 returns 15 and a null returns 0.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Utilizador)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Insert and Update both route varId_Utilizador through this setter, so neither
                ' leaves it null.
                SetColumnValue(Columns.Id_Utilizador, value)
            End Set
        End Property

        ''' <summary>
        ''' Not serialized; a null Id_Utilizador reaches XML as 0.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Id_UtilizadorHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Id_Utilizador).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Utilizador)
                If Not value Then
                    ' Stores null; Id_Utilizador then reads 0 and the flag reads False.
                    SetColumnValue(Columns.Id_Utilizador, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' An existing value such as 15 is left unchanged; only a null receives 0.
                    SetColumnValue(Columns.Id_Utilizador, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Id_PostoHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Id_Posto")> _
        Public Property Id_Posto() As Integer
            Get
                ' Read as Integer?, so null can be told apart here before it becomes 0.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Posto)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer written here makes Id_PostoHasValue read True.
                SetColumnValue(Columns.Id_Posto, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Id_PostoHasValue() As Boolean
            Get
                ' Only a database null gives False.
                If GetColumnValue(Of Integer?)(Columns.Id_Posto).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Posto)
                If Not value Then
                    ' Stores null through the Object parameter.
                    SetColumnValue(Columns.Id_Posto, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only while the column is null.
                    SetColumnValue(Columns.Id_Posto, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 1 January 1900; Data_AltHasValue tells that apart from a stored date.
        ''' </summary>
        <XmlAttribute("Data_Alt")> _
        Public Property Data_Alt() As DateTime
            Get
                ' Read as DateTime?; a null is replaced below by the sentinel.
                Dim result As DateTime? = GetColumnValue(Of DateTime?)(Columns.Data_Alt)
                If Not result.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return result.Value
            End Get
            Set(ByVal value As DateTime)
                ' Insert and Update store their varData_Alt here, so after either one the column
                ' is not null.
                SetColumnValue(Columns.Data_Alt, value)
            End Set
        End Property

        ''' <summary>
        ''' Not serialized. XML carries Data_Alt alone, with a null written as the sentinel.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Data_AltHasValue() As Boolean
            Get
                If GetColumnValue(Of DateTime?)(Columns.Data_Alt).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As DateTime? = GetColumnValue(Of DateTime?)(Columns.Data_Alt)
                If Not value Then
                    ' Stores null; Data_Alt then reads the sentinel.
                    SetColumnValue(Columns.Data_Alt, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes the same 1900 sentinel the getter returns for null, so switching the
                    ' flag on does not change what Data_Alt reads.
                    SetColumnValue(Columns.Data_Alt, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        ''' <summary>
        ''' A full DateTime, even though the name suggests a time of day. Null reads as midnight on
        ''' 1 January 1900.
        ''' </summary>
        <XmlAttribute("Hora_Alt")> _
        Public Property Hora_Alt() As DateTime
            Get
                ' Read as DateTime?; a stored value keeps both its date part and its time of day.
                Dim result As DateTime? = GetColumnValue(Of DateTime?)(Columns.Hora_Alt)
                If Not result.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return result.Value
            End Get
            Set(ByVal value As DateTime)
                ' Stores the whole DateTime passed in, date part included.
                SetColumnValue(Columns.Hora_Alt, value)
            End Set
        End Property

        ''' <summary>
        ''' Not serialized. An XML round trip turns a null Hora_Alt into a stored sentinel.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Hora_AltHasValue() As Boolean
            Get
                If GetColumnValue(Of DateTime?)(Columns.Hora_Alt).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As DateTime? = GetColumnValue(Of DateTime?)(Columns.Hora_Alt)
                If Not value Then
                    ' Clears the column to null; Hora_Alt then reads midnight on 1 January 1900.
                    SetColumnValue(Columns.Hora_Alt, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes midnight on 1 January 1900, the same value the getter shows for null.
                    SetColumnValue(Columns.Hora_Alt, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Id_GrupoCulturalHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Id_GrupoCultural")> _
        Public Property Id_GrupoCultural() As Integer
            Get
                ' Read as Integer?; a null returns 0 below.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Id_GrupoCultural)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer, 0 included, makes the column non-null.
                SetColumnValue(Columns.Id_GrupoCultural, value)
            End Set
        End Property

        ''' <summary>
        ''' Left out of XML like every HasValue flag.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Id_GrupoCulturalHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Id_GrupoCultural).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Id_GrupoCultural)
                If Not value Then
                    ' Stores null; Id_GrupoCultural then reads 0.
                    SetColumnValue(Columns.Id_GrupoCultural, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only into a null column; a stored value stays.
                    SetColumnValue(Columns.Id_GrupoCultural, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Id_NaturalidadePaisHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Id_NaturalidadePais")> _
        Public Property Id_NaturalidadePais() As Integer
            Get
                ' Read as Integer?, the same null-to-0 pattern as Id_Naturalidade, but on a
                ' separate column.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Id_NaturalidadePais)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Writes a real value, so Id_NaturalidadePaisHasValue reads True afterwards.
                SetColumnValue(Columns.Id_NaturalidadePais, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Id_NaturalidadePaisHasValue() As Boolean
            Get
                ' Only a database null gives False.
                If GetColumnValue(Of Integer?)(Columns.Id_NaturalidadePais).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Id_NaturalidadePais)
                If Not value Then
                    ' Stores null through the Object parameter.
                    SetColumnValue(Columns.Id_NaturalidadePais, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only where the column was null.
                    SetColumnValue(Columns.Id_NaturalidadePais, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Up to 8000 characters in the database, the widest text column here.
        ''' </summary>
        <XmlAttribute("Observ")> _
        Public Property Observ() As String
            Get
                ' Returned as stored; text of any length up to the 8000-character column passes
                ' through unchanged.
                Return GetColumnValue(Of String)(Columns.Observ)
            End Get
            Set(ByVal value As String)
                ' Insert and Update pass varObserv here as received.
                SetColumnValue(Columns.Observ, value)
            End Set
        End Property

        ''' <summary>
        ''' XML attribute Telemovel, the same spelling as the column.
        ''' </summary>
        <XmlAttribute("Telemovel")> _
        Public Property Telemovel() As String
            Get
                ' Returned as stored, with no null replacement.
                Return GetColumnValue(Of String)(Columns.Telemovel)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Telemovel, value)
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Id_ArquivoHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Id_Arquivo")> _
        Public Property Id_Arquivo() As Integer
            Get
                ' Read as Integer?; null returns 0 below, while a stored 9 returns 9.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Arquivo)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer, 0 included, stores a real value.
                SetColumnValue(Columns.Id_Arquivo, value)
            End Set
        End Property

        ''' <summary>
        ''' Not serialized; a null Id_Arquivo reaches XML as 0.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Id_ArquivoHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Id_Arquivo).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Arquivo)
                If Not value Then
                    ' Stores null; Id_Arquivo then reads 0 and the flag reads False.
                    SetColumnValue(Columns.Id_Arquivo, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Reached only for a null column; a stored 9 is kept.
                    SetColumnValue(Columns.Id_Arquivo, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Codigo_Prof_PaiHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Codigo_Prof_Pai")> _
        Public Property Codigo_Prof_Pai() As Integer
            Get
                ' Read as Integer?; a null becomes 0 below.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Codigo_Prof_Pai)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Insert and Update both call this setter, so neither leaves the column null.
                SetColumnValue(Columns.Codigo_Prof_Pai, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Codigo_Prof_PaiHasValue() As Boolean
            Get
                ' Only a database null gives False.
                If GetColumnValue(Of Integer?)(Columns.Codigo_Prof_Pai).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Codigo_Prof_Pai)
                If Not value Then
                    ' Stores null rather than 0, since Nothing is passed as Object.
                    SetColumnValue(Columns.Codigo_Prof_Pai, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only while the column is null.
                    SetColumnValue(Columns.Codigo_Prof_Pai, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Codigo_Prof_MaeHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Codigo_Prof_Mae")> _
        Public Property Codigo_Prof_Mae() As Integer
            Get
                ' Same null-to-0 reading as Codigo_Prof_Pai.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Codigo_Prof_Mae)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer, including 0, stores a real value.
                SetColumnValue(Columns.Codigo_Prof_Mae, value)
            End Set
        End Property

        ''' <summary>
        ''' Left out of XML like the other flags.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Codigo_Prof_MaeHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Codigo_Prof_Mae).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Codigo_Prof_Mae)
                If Not value Then
                    ' Clears the column; the property then reads 0.
                    SetColumnValue(Columns.Codigo_Prof_Mae, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' An existing value is kept; only a null receives 0.
                    SetColumnValue(Columns.Codigo_Prof_Mae, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' XML attribute Passaporte, the same spelling as the column.
        ''' </summary>
        <XmlAttribute("Passaporte")> _
        Public Property Passaporte() As String
            Get
                ' Returned as stored, with no null replacement.
                Return GetColumnValue(Of String)(Columns.Passaporte)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Passaporte, value)
            End Set
        End Property

        ''' <summary>
        ''' XML attribute Cedula, the same spelling as the column.
        ''' </summary>
        <XmlAttribute("Cedula")> _
        Public Property Cedula() As String
            Get
                Return GetColumnValue(Of String)(Columns.Cedula)
            End Get
            Set(ByVal value As String)
                ' Insert and Update pass varCedula here as received.
                SetColumnValue(Columns.Cedula, value)
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0, so a count of zero and "not recorded" match unless
        ''' NElementosAgregadoHasValue is checked.
        ''' </summary>
        <XmlAttribute("NElementosAgregado")> _
        Public Property NElementosAgregado() As Integer
            Get
                ' Read as Integer?. For example, a stored 4 returns 4, while a stored 0 and a null
                ' both return 0.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.NElementosAgregado)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Writing 0 records a real zero, after which NElementosAgregadoHasValue reads
                ' True.
                SetColumnValue(Columns.NElementosAgregado, value)
            End Set
        End Property

        ''' <summary>
        ''' Not serialized. A null count reaches XML as 0 and comes back as a stored 0.
        ''' </summary>
        <XmlIgnore()> _
        Public Property NElementosAgregadoHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.NElementosAgregado).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.NElementosAgregado)
                If Not value Then
                    ' Stores null; the property then reads 0 and the flag reads False.
                    SetColumnValue(Columns.NElementosAgregado, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Reached only for a null column; a stored 4 is left alone.
                    SetColumnValue(Columns.NElementosAgregado, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Int32, up to 2,147,483,647. Null reads as 0.
        ''' </summary>
        <XmlAttribute("NFiscal")> _
        Public Property NFiscal() As Integer
            Get
                ' Read as Integer?, so a null is seen before it becomes 0.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.NFiscal)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Accepts any Integer, negative values included; the setter adds no range check.
                SetColumnValue(Columns.NFiscal, value)
            End Set
        End Property

        ''' <summary>
        ''' Left out of XML like every HasValue flag.
        ''' </summary>
        <XmlIgnore()> _
        Public Property NFiscalHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.NFiscal).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.NFiscal)
                If Not value Then
                    ' Stores null through the Object parameter.
                    SetColumnValue(Columns.NFiscal, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only into a null column.
                    SetColumnValue(Columns.NFiscal, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Int32, up to 2,147,483,647. Null reads as 0.
        ''' </summary>
        <XmlAttribute("NFiscalPAI")> _
        Public Property NFiscalPAI() As Integer
            Get
                ' Same reading as NFiscal: Integer?, with null turned into 0.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.NFiscalPAI)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer written here makes NFiscalPAIHasValue read True.
                SetColumnValue(Columns.NFiscalPAI, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property NFiscalPAIHasValue() As Boolean
            Get
                ' Only a database null gives False.
                If GetColumnValue(Of Integer?)(Columns.NFiscalPAI).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.NFiscalPAI)
                If Not value Then
                    ' Stores null; NFiscalPAI then reads 0.
                    SetColumnValue(Columns.NFiscalPAI, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only while the column is null.
                    SetColumnValue(Columns.NFiscalPAI, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Int32, up to 2,147,483,647. Null reads as 0.
        ''' </summary>
        <XmlAttribute("NFiscalMAE")> _
        Public Property NFiscalMAE() As Integer
            Get
                ' Same reading as NFiscal: Integer?, with null turned into 0.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.NFiscalMAE)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer written here makes NFiscalMAEHasValue read True.
                SetColumnValue(Columns.NFiscalMAE, value)
            End Set
        End Property

        ''' <summary>
        ''' Not serialized; a null NFiscalMAE reaches XML as 0.
        ''' </summary>
        <XmlIgnore()> _
        Public Property NFiscalMAEHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.NFiscalMAE).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.NFiscalMAE)
                If Not value Then
                    ' Stores null; NFiscalMAE then reads 0.
                    SetColumnValue(Columns.NFiscalMAE, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only while the column is null.
                    SetColumnValue(Columns.NFiscalMAE, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Id_Nacionalidade_PaiHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Id_Nacionalidade_Pai")> _
        Public Property Id_Nacionalidade_Pai() As Integer
            Get
                ' Read as Integer?; a null returns 0 below.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Nacionalidade_Pai)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Insert and Update both pass their varId_Nacionalidade_Pai here.
                SetColumnValue(Columns.Id_Nacionalidade_Pai, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Id_Nacionalidade_PaiHasValue() As Boolean
            Get
                ' Only a database null gives False.
                If GetColumnValue(Of Integer?)(Columns.Id_Nacionalidade_Pai).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Nacionalidade_Pai)
                If Not value Then
                    ' Stores null rather than 0.
                    SetColumnValue(Columns.Id_Nacionalidade_Pai, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only into a null column; a stored value stays.
                    SetColumnValue(Columns.Id_Nacionalidade_Pai, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Id_Nacionalidade_MaeHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Id_Nacionalidade_Mae")> _
        Public Property Id_Nacionalidade_Mae() As Integer
            Get
                ' Read as Integer?; a null returns 0 below.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Nacionalidade_Mae)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer, 0 included, makes the column non-null.
                SetColumnValue(Columns.Id_Nacionalidade_Mae, value)
            End Set
        End Property

        ''' <summary>
        ''' Left out of XML like the other flags.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Id_Nacionalidade_MaeHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Id_Nacionalidade_Mae).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Nacionalidade_Mae)
                If Not value Then
                    ' Stores null; Id_Nacionalidade_Mae then reads 0.
                    SetColumnValue(Columns.Id_Nacionalidade_Mae, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only where the column was null.
                    SetColumnValue(Columns.Id_Nacionalidade_Mae, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Id_Freguesia_ResidenciaHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Id_Freguesia_Residencia")> _
        Public Property Id_Freguesia_Residencia() As Integer
            Get
                ' Read as Integer?, separately from Id_Freguesia_Residencia_Antiga, which has its
                ' own column.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Freguesia_Residencia)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer written here makes Id_Freguesia_ResidenciaHasValue read True.
                SetColumnValue(Columns.Id_Freguesia_Residencia, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Id_Freguesia_ResidenciaHasValue() As Boolean
            Get
                ' Only a database null gives False.
                If GetColumnValue(Of Integer?)(Columns.Id_Freguesia_Residencia).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Freguesia_Residencia)
                If Not value Then
                    ' Stores null through the Object parameter.
                    SetColumnValue(Columns.Id_Freguesia_Residencia, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only while the column is null.
                    SetColumnValue(Columns.Id_Freguesia_Residencia, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Id_SituacaoEmp_PaiHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Id_SituacaoEmp_Pai")> _
        Public Property Id_SituacaoEmp_Pai() As Integer
            Get
                ' Read as Integer?; a null returns 0 below.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Id_SituacaoEmp_Pai)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Insert and Update both pass their varId_SituacaoEmp_Pai here.
                SetColumnValue(Columns.Id_SituacaoEmp_Pai, value)
            End Set
        End Property

        ''' <summary>
        ''' Not serialized; a null reaches XML as 0.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Id_SituacaoEmp_PaiHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Id_SituacaoEmp_Pai).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Id_SituacaoEmp_Pai)
                If Not value Then
                    ' Stores null; the property then reads 0.
                    SetColumnValue(Columns.Id_SituacaoEmp_Pai, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' An existing value is kept; only a null receives 0.
                    SetColumnValue(Columns.Id_SituacaoEmp_Pai, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Id_SituacaoEmp_MaeHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Id_SituacaoEmp_Mae")> _
        Public Property Id_SituacaoEmp_Mae() As Integer
            Get
                ' Same null-to-0 reading as Id_SituacaoEmp_Pai.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Id_SituacaoEmp_Mae)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer, 0 included, stores a real value.
                SetColumnValue(Columns.Id_SituacaoEmp_Mae, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Id_SituacaoEmp_MaeHasValue() As Boolean
            Get
                ' Only a database null gives False.
                If GetColumnValue(Of Integer?)(Columns.Id_SituacaoEmp_Mae).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Id_SituacaoEmp_Mae)
                If Not value Then
                    ' Clears the column to null.
                    SetColumnValue(Columns.Id_SituacaoEmp_Mae, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only into a null column.
                    SetColumnValue(Columns.Id_SituacaoEmp_Mae, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Id_Naturalidade_MaeHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Id_Naturalidade_Mae")> _
        Public Property Id_Naturalidade_Mae() As Integer
            Get
                ' Read as Integer?; a null returns 0 below.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Naturalidade_Mae)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Insert and Update reach this setter before the one for Id_Naturalidade_Pai,
                ' following the column order.
                SetColumnValue(Columns.Id_Naturalidade_Mae, value)
            End Set
        End Property

        ''' <summary>
        ''' Left out of XML like the other flags.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Id_Naturalidade_MaeHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Id_Naturalidade_Mae).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Naturalidade_Mae)
                If Not value Then
                    ' Stores null; Id_Naturalidade_Mae then reads 0.
                    SetColumnValue(Columns.Id_Naturalidade_Mae, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only while the column is null.
                    SetColumnValue(Columns.Id_Naturalidade_Mae, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Id_Naturalidade_PaiHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Id_Naturalidade_Pai")> _
        Public Property Id_Naturalidade_Pai() As Integer
            Get
                ' Read as Integer?; a null returns 0 below.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Naturalidade_Pai)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer written here makes Id_Naturalidade_PaiHasValue read True.
                SetColumnValue(Columns.Id_Naturalidade_Pai, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Id_Naturalidade_PaiHasValue() As Boolean
            Get
                ' Only a database null gives False.
                If GetColumnValue(Of Integer?)(Columns.Id_Naturalidade_Pai).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Naturalidade_Pai)
                If Not value Then
                    ' Stores null rather than 0.
                    SetColumnValue(Columns.Id_Naturalidade_Pai, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only where the column was null.
                    SetColumnValue(Columns.Id_Naturalidade_Pai, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null and False both read as False. Setting Falecido_PaiHasValue True on a null column
        ''' also stores False.
        ''' </summary>
        <XmlAttribute("Falecido_Pai")> _
        Public Property Falecido_Pai() As Boolean
            Get
                ' Read as Boolean? so that a null is visible before it becomes False.
                Dim result As Boolean? = GetColumnValue(Of Boolean?)(Columns.Falecido_Pai)
                If Not result.HasValue Then
                    Return False
                End If
                ' Only a stored True returns True.
                Return result.Value
            End Get
            Set(ByVal value As Boolean)
                ' Assigning True here is the only way in this class to store True in this column.
                SetColumnValue(Columns.Falecido_Pai, value)
            End Set
        End Property

        ''' <summary>
        ''' Not serialized. A null Falecido_Pai goes to XML as False and comes back as a stored
        ''' False.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Falecido_PaiHasValue() As Boolean
            Get
                ' Only a database null gives False.
                If GetColumnValue(Of Boolean?)(Columns.Falecido_Pai).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Boolean? = GetColumnValue(Of Boolean?)(Columns.Falecido_Pai)
                If Not value Then
                    ' Writes null; Falecido_Pai then reads False, the same as for a stored False.
                    SetColumnValue(Columns.Falecido_Pai, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Stores False, never True; an existing True is left untouched because this
                    ' branch runs only for a null.
                    SetColumnValue(Columns.Falecido_Pai, False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null and False both read as False. Setting Falecido_MaeHasValue True on a null column
        ''' also stores False.
        ''' </summary>
        <XmlAttribute("Falecido_Mae")> _
        Public Property Falecido_Mae() As Boolean
            Get
                ' Read as Boolean?; a null becomes False below.
                Dim result As Boolean? = GetColumnValue(Of Boolean?)(Columns.Falecido_Mae)
                If Not result.HasValue Then
                    Return False
                End If
                Return result.Value
            End Get
            Set(ByVal value As Boolean)
                ' Assigning True here is the only way in this class to store True in this column.
                SetColumnValue(Columns.Falecido_Mae, value)
            End Set
        End Property

        ''' <summary>
        ''' Left out of XML like the other flags.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Falecido_MaeHasValue() As Boolean
            Get
                If GetColumnValue(Of Boolean?)(Columns.Falecido_Mae).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Boolean? = GetColumnValue(Of Boolean?)(Columns.Falecido_Mae)
                If Not value Then
                    ' Writes null; Falecido_Mae then reads False.
                    SetColumnValue(Columns.Falecido_Mae, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Stores False only into a null column; a stored True is kept.
                    SetColumnValue(Columns.Falecido_Mae, False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; SubsidioEntidadeHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("SubsidioEntidade")> _
        Public Property SubsidioEntidade() As Integer
            Get
                ' Read as Integer?; a null returns 0 below.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.SubsidioEntidade)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer, 0 included, makes the column non-null.
                SetColumnValue(Columns.SubsidioEntidade, value)
            End Set
        End Property

        ''' <summary>
        ''' Not serialized; a null SubsidioEntidade reaches XML as 0.
        ''' </summary>
        <XmlIgnore()> _
        Public Property SubsidioEntidadeHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.SubsidioEntidade).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.SubsidioEntidade)
                If Not value Then
                    ' Stores null; SubsidioEntidade then reads 0.
                    SetColumnValue(Columns.SubsidioEntidade, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only into a null column.
                    SetColumnValue(Columns.SubsidioEntidade, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Text, unlike the Integer SubsidioEntidade, so it has no HasValue flag; Nothing is its
        ''' null.
        ''' </summary>
        <XmlAttribute("SubsidioNumero")> _
        Public Property SubsidioNumero() As String
            Get
                ' Returned as stored, with no null replacement.
                Return GetColumnValue(Of String)(Columns.SubsidioNumero)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.SubsidioNumero, value)
            End Set
        End Property

        ''' <summary>
        ''' Up to 21 characters in the database.
        ''' </summary>
        <XmlAttribute("Nib")> _
        Public Property Nib() As String
            Get
                ' Looked up through Columns.Nib, whose string is the upper-case NIB.
                Return GetColumnValue(Of String)(Columns.Nib)
            End Get
            Set(ByVal value As String)
                ' Insert and Update pass varNib here as received.
                SetColumnValue(Columns.Nib, value)
            End Set
        End Property

        ''' <summary>
        ''' XML attribute Email_Pai; the column behind it is EMAIL_Pai.
        ''' </summary>
        <XmlAttribute("Email_Pai")> _
        Public Property Email_Pai() As String
            Get
                ' Looked up through Columns.Email_Pai with its upper-case EMAIL prefix.
                Return GetColumnValue(Of String)(Columns.Email_Pai)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Email_Pai, value)
            End Set
        End Property

        ''' <summary>
        ''' XML attribute Email_Mae; the column behind it is EMAIL_Mae.
        ''' </summary>
        <XmlAttribute("Email_Mae")> _
        Public Property Email_Mae() As String
            Get
                Return GetColumnValue(Of String)(Columns.Email_Mae)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Email_Mae, value)
            End Set
        End Property

        ''' <summary>
        ''' XML attribute Telemovel_Pai, the same spelling as the column.
        ''' </summary>
        <XmlAttribute("Telemovel_Pai")> _
        Public Property Telemovel_Pai() As String
            Get
                Return GetColumnValue(Of String)(Columns.Telemovel_Pai)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Telemovel_Pai, value)
            End Set
        End Property

        ''' <summary>
        ''' XML attribute Telemovel_Mae, the same spelling as the column.
        ''' </summary>
        <XmlAttribute("Telemovel_Mae")> _
        Public Property Telemovel_Mae() As String
            Get
                Return GetColumnValue(Of String)(Columns.Telemovel_Mae)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Telemovel_Mae, value)
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Id_TipoDocIdentHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Id_TipoDocIdent")> _
        Public Property Id_TipoDocIdent() As Integer
            Get
                ' Read as Integer?; a null returns 0 below.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Id_TipoDocIdent)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer written here makes Id_TipoDocIdentHasValue read True.
                SetColumnValue(Columns.Id_TipoDocIdent, value)
            End Set
        End Property

        ''' <summary>
        ''' Left out of XML like the other flags.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Id_TipoDocIdentHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Id_TipoDocIdent).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Id_TipoDocIdent)
                If Not value Then
                    ' Stores null; Id_TipoDocIdent then reads 0.
                    SetColumnValue(Columns.Id_TipoDocIdent, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only while the column is null.
                    SetColumnValue(Columns.Id_TipoDocIdent, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' XML attribute NArquivoMorto, the same spelling as the column.
        ''' </summary>
        <XmlAttribute("NArquivoMorto")> _
        Public Property NArquivoMorto() As String
            Get
                Return GetColumnValue(Of String)(Columns.NArquivoMorto)
            End Get
            Set(ByVal value As String)
                ' Insert and Update pass varNArquivoMorto here as received.
                SetColumnValue(Columns.NArquivoMorto, value)
            End Set
        End Property

        ''' <summary>
        ''' Up to 32 characters in the database.
        ''' </summary>
        <XmlAttribute("OutroDocIdent")> _
        Public Property OutroDocIdent() As String
            Get
                ' Returned as stored, with no null replacement.
                Return GetColumnValue(Of String)(Columns.OutroDocIdent)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.OutroDocIdent, value)
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; NumeroProcessoHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("NumeroProcesso")> _
        Public Property NumeroProcesso() As Integer
            Get
                ' Read as Integer?. For example, a stored 120 returns 120 and a null returns 0.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.NumeroProcesso)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer, 0 included, stores a real value.
                SetColumnValue(Columns.NumeroProcesso, value)
            End Set
        End Property

        ''' <summary>
        ''' Not serialized; a null NumeroProcesso reaches XML as 0.
        ''' </summary>
        <XmlIgnore()> _
        Public Property NumeroProcessoHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.NumeroProcesso).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.NumeroProcesso)
                If Not value Then
                    ' Stores null; the property then reads 0 and the flag reads False.
                    SetColumnValue(Columns.NumeroProcesso, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Reached only for a null column; a stored 120 is kept.
                    SetColumnValue(Columns.NumeroProcesso, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Fk_EscolaHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Fk_Escola")> _
        Public Property Fk_Escola() As Integer
            Get
                ' Read as Integer?; a null returns 0 below.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Escola)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Stores whatever Integer is given; nothing here checks it against another table.
                SetColumnValue(Columns.Fk_Escola, value)
            End Set
        End Property

        ''' <summary>
        ''' Left out of XML like the other flags.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_EscolaHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Fk_Escola).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Escola)
                If Not value Then
                    ' Stores null; Fk_Escola then reads 0.
                    SetColumnValue(Columns.Fk_Escola, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only where the column was null.
                    SetColumnValue(Columns.Fk_Escola, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null and False both read as False. The HasValue flag, switched on for a null column,
        ''' stores False.
        ''' </summary>
        <XmlAttribute("BoletimVacinasActualizado")> _
        Public Property BoletimVacinasActualizado() As Boolean
            Get
                ' Read as Boolean?; a null becomes False below.
                Dim result As Boolean? = GetColumnValue(Of Boolean?)(Columns.BoletimVacinasActualizado)
                If Not result.HasValue Then
                    Return False
                End If
                ' Only a stored True returns True.
                Return result.Value
            End Get
            Set(ByVal value As Boolean)
                ' Either value stores a real Boolean, after which
                ' BoletimVacinasActualizadoHasValue reads True.
                SetColumnValue(Columns.BoletimVacinasActualizado, value)
            End Set
        End Property

        ''' <summary>
        ''' Not serialized. A null goes to XML as False and comes back as a stored False.
        ''' </summary>
        <XmlIgnore()> _
        Public Property BoletimVacinasActualizadoHasValue() As Boolean
            Get
                ' Only a database null gives False.
                If GetColumnValue(Of Boolean?)(Columns.BoletimVacinasActualizado).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Boolean? = GetColumnValue(Of Boolean?)(Columns.BoletimVacinasActualizado)
                If Not value Then
                    ' Writes null; the property then reads False.
                    SetColumnValue(Columns.BoletimVacinasActualizado, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Stores False only into a null column; an existing True is kept.
                    SetColumnValue(Columns.BoletimVacinasActualizado, False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 1 January 1900, a date in the past; DataProximaVacinaHasValue tells
        ''' whether a date was stored.
        ''' </summary>
        <XmlAttribute("DataProximaVacina")> _
        Public Property DataProximaVacina() As DateTime
            Get
                ' Read as DateTime?; a null is replaced below by the sentinel.
                Dim result As DateTime? = GetColumnValue(Of DateTime?)(Columns.DataProximaVacina)
                If Not result.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return result.Value
            End Get
            Set(ByVal value As DateTime)
                ' Stores the date as given; any date written here makes DataProximaVacinaHasValue
                ' read True.
                SetColumnValue(Columns.DataProximaVacina, value)
            End Set
        End Property

        ''' <summary>
        ''' Left out of XML like every HasValue flag.
        ''' </summary>
        <XmlIgnore()> _
        Public Property DataProximaVacinaHasValue() As Boolean
            Get
                If GetColumnValue(Of DateTime?)(Columns.DataProximaVacina).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As DateTime? = GetColumnValue(Of DateTime?)(Columns.DataProximaVacina)
                If Not value Then
                    ' Stores null; DataProximaVacina then reads the sentinel.
                    SetColumnValue(Columns.DataProximaVacina, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes the same sentinel the getter returns for null, so the property
                    ' reading stays the same.
                    SetColumnValue(Columns.DataProximaVacina, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 1 January 1900; ValidadeDocIdentHasValue tells whether a date was stored.
        ''' </summary>
        <XmlAttribute("ValidadeDocIdent")> _
        Public Property ValidadeDocIdent() As DateTime
            Get
                ' Read as DateTime?; a null is replaced below by the sentinel.
                Dim result As DateTime? = GetColumnValue(Of DateTime?)(Columns.ValidadeDocIdent)
                If Not result.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return result.Value
            End Get
            Set(ByVal value As DateTime)
                ' Stores the date as given, the sentinel included.
                SetColumnValue(Columns.ValidadeDocIdent, value)
            End Set
        End Property

        ''' <summary>
        ''' Not serialized; a null ValidadeDocIdent reaches XML as the sentinel.
        ''' </summary>
        <XmlIgnore()> _
        Public Property ValidadeDocIdentHasValue() As Boolean
            Get
                If GetColumnValue(Of DateTime?)(Columns.ValidadeDocIdent).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As DateTime? = GetColumnValue(Of DateTime?)(Columns.ValidadeDocIdent)
                If Not value Then
                    ' Stores null; the property then reads the sentinel and the flag reads False.
                    SetColumnValue(Columns.ValidadeDocIdent, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes the sentinel only into a null column; a stored date is kept.
                    SetColumnValue(Columns.ValidadeDocIdent, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        ''' <summary>
        ''' XML attribute EntidadeEmpregadoraPai, the same spelling as the column.
        ''' </summary>
        <XmlAttribute("EntidadeEmpregadoraPai")> _
        Public Property EntidadeEmpregadoraPai() As String
            Get
                Return GetColumnValue(Of String)(Columns.EntidadeEmpregadoraPai)
            End Get
            Set(ByVal value As String)
                ' Insert and Update pass varEntidadeEmpregadoraPai here as received.
                SetColumnValue(Columns.EntidadeEmpregadoraPai, value)
            End Set
        End Property

        ''' <summary>
        ''' XML attribute EntidadeEmpregadoraMae, the same spelling as the column.
        ''' </summary>
        <XmlAttribute("EntidadeEmpregadoraMae")> _
        Public Property EntidadeEmpregadoraMae() As String
            Get
                Return GetColumnValue(Of String)(Columns.EntidadeEmpregadoraMae)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.EntidadeEmpregadoraMae, value)
            End Set
        End Property

        ''' <summary>
        ''' XML attribute Iban; the column behind it is IBAN.
        ''' </summary>
        <XmlAttribute("Iban")> _
        Public Property Iban() As String
            Get
                ' Looked up through Columns.Iban, whose string is upper case.
                Return GetColumnValue(Of String)(Columns.Iban)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Iban, value)
            End Set
        End Property

        ''' <summary>
        ''' XML attribute Swift_Bic; the column behind it is SWIFT_BIC.
        ''' </summary>
        <XmlAttribute("Swift_Bic")> _
        Public Property Swift_Bic() As String
            Get
                ' Returned as stored, with no null replacement.
                Return GetColumnValue(Of String)(Columns.Swift_Bic)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Swift_Bic, value)
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Id_Freguesia_Residencia_AntigaHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Id_Freguesia_Residencia_Antiga")> _
        Public Property Id_Freguesia_Residencia_Antiga() As Integer
            Get
                ' Read as Integer?, on a column separate from Id_Freguesia_Residencia.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Freguesia_Residencia_Antiga)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer, 0 included, makes the column non-null.
                SetColumnValue(Columns.Id_Freguesia_Residencia_Antiga, value)
            End Set
        End Property

        ''' <summary>
        ''' Left out of XML like the other flags.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Id_Freguesia_Residencia_AntigaHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Id_Freguesia_Residencia_Antiga).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Freguesia_Residencia_Antiga)
                If Not value Then
                    ' Stores null; the property then reads 0.
                    SetColumnValue(Columns.Id_Freguesia_Residencia_Antiga, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only while the column is null.
                    SetColumnValue(Columns.Id_Freguesia_Residencia_Antiga, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Fk_ProvinciaHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Fk_Provincia")> _
        Public Property Fk_Provincia() As Integer
            Get
                ' Read as Integer?; a null returns 0 below.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Provincia)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Stores whatever Integer is given, with no check against another table here.
                SetColumnValue(Columns.Fk_Provincia, value)
            End Set
        End Property

        ''' <summary>
        ''' Not serialized; a null Fk_Provincia reaches XML as 0.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_ProvinciaHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Fk_Provincia).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Provincia)
                If Not value Then
                    ' Stores null; Fk_Provincia then reads 0.
                    SetColumnValue(Columns.Fk_Provincia, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only into a null column.
                    SetColumnValue(Columns.Fk_Provincia, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Fk_MunicipioHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Fk_Municipio")> _
        Public Property Fk_Municipio() As Integer
            Get
                ' Read as Integer?; a null returns 0 below.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Municipio)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer written here makes Fk_MunicipioHasValue read True.
                SetColumnValue(Columns.Fk_Municipio, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Fk_MunicipioHasValue() As Boolean
            Get
                ' Only a database null gives False.
                If GetColumnValue(Of Integer?)(Columns.Fk_Municipio).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Municipio)
                If Not value Then
                    ' Stores null rather than 0.
                    SetColumnValue(Columns.Fk_Municipio, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only where the column was null.
                    SetColumnValue(Columns.Fk_Municipio, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Fk_ComunaHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Fk_Comuna")> _
        Public Property Fk_Comuna() As Integer
            Get
                ' Read as Integer?; a null returns 0 below.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Comuna)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer, 0 included, stores a real value.
                SetColumnValue(Columns.Fk_Comuna, value)
            End Set
        End Property

        ''' <summary>
        ''' Left out of XML like the other flags.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_ComunaHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Fk_Comuna).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Comuna)
                If Not value Then
                    ' Stores null; Fk_Comuna then reads 0.
                    SetColumnValue(Columns.Fk_Comuna, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only while the column is null.
                    SetColumnValue(Columns.Fk_Comuna, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Fk_ProvinciaResidenciaHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Fk_ProvinciaResidencia")> _
        Public Property Fk_ProvinciaResidencia() As Integer
            Get
                ' Read as Integer?, on a column separate from Fk_Provincia.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_ProvinciaResidencia)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer written here makes Fk_ProvinciaResidenciaHasValue read True.
                SetColumnValue(Columns.Fk_ProvinciaResidencia, value)
            End Set
        End Property

        ''' <summary>
        ''' Not serialized; a null reaches XML as 0.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_ProvinciaResidenciaHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Fk_ProvinciaResidencia).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_ProvinciaResidencia)
                If Not value Then
                    ' Stores null; the property then reads 0.
                    SetColumnValue(Columns.Fk_ProvinciaResidencia, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only into a null column.
                    SetColumnValue(Columns.Fk_ProvinciaResidencia, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Fk_MunicipioResidenciaHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Fk_MunicipioResidencia")> _
        Public Property Fk_MunicipioResidencia() As Integer
            Get
                ' Read as Integer?, on a column separate from Fk_Municipio.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_MunicipioResidencia)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer, 0 included, makes the column non-null.
                SetColumnValue(Columns.Fk_MunicipioResidencia, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Fk_MunicipioResidenciaHasValue() As Boolean
            Get
                ' Only a database null gives False.
                If GetColumnValue(Of Integer?)(Columns.Fk_MunicipioResidencia).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_MunicipioResidencia)
                If Not value Then
                    ' Stores null through the Object parameter.
                    SetColumnValue(Columns.Fk_MunicipioResidencia, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only where the column was null.
                    SetColumnValue(Columns.Fk_MunicipioResidencia, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0; Fk_ComunaResidenciaHasValue tells the two apart.
        ''' </summary>
        <XmlAttribute("Fk_ComunaResidencia")> _
        Public Property Fk_ComunaResidencia() As Integer
            Get
                ' Read as Integer?, on a column separate from Fk_Comuna.
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_ComunaResidencia)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                ' Any Integer written here makes Fk_ComunaResidenciaHasValue read True.
                SetColumnValue(Columns.Fk_ComunaResidencia, value)
            End Set
        End Property

        ''' <summary>
        ''' Left out of XML like the other flags.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_ComunaResidenciaHasValue() As Boolean
            Get
                If GetColumnValue(Of Integer?)(Columns.Fk_ComunaResidencia).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_ComunaResidencia)
                If Not value Then
                    ' Stores null; Fk_ComunaResidencia then reads 0.
                    SetColumnValue(Columns.Fk_ComunaResidencia, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes 0 only while the column is null.
                    SetColumnValue(Columns.Fk_ComunaResidencia, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Up to 1000 characters in the database.
        ''' </summary>
        <XmlAttribute("NomeAbreviado")> _
        Public Property NomeAbreviado() As String
            Get
                ' Returned as stored, with no null replacement.
                Return GetColumnValue(Of String)(Columns.NomeAbreviado)
            End Get
            Set(ByVal value As String)
                ' Insert and Update pass varNomeAbreviado here as received.
                SetColumnValue(Columns.NomeAbreviado, value)
            End Set
        End Property

        ''' <summary>
        ''' XML attribute NumIDAngola, the same spelling as the column.
        ''' </summary>
        <XmlAttribute("NumIDAngola")> _
        Public Property NumIDAngola() As String
            Get
                Return GetColumnValue(Of String)(Columns.NumIDAngola)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.NumIDAngola, value)
            End Set
        End Property

        ''' <summary>
        ''' XML attribute Residencia2, the same spelling as its mixed-case column.
        ''' </summary>
        <XmlAttribute("Residencia2")> _
        Public Property Residencia2() As String
            Get
                ' Looked up through Columns.Residencia2, not through RESIDENCIA.
                Return GetColumnValue(Of String)(Columns.Residencia2)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Residencia2, value)
            End Set
        End Property

        ''' <summary>
        ''' XML attribute NumIDAngolaPai, the same spelling as the column.
        ''' </summary>
        <XmlAttribute("NumIDAngolaPai")> _
        Public Property NumIDAngolaPai() As String
            Get
                Return GetColumnValue(Of String)(Columns.NumIDAngolaPai)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.NumIDAngolaPai, value)
            End Set
        End Property

        ''' <summary>
        ''' XML attribute NumIDAngolaMae, the same spelling as the column.
        ''' </summary>
        <XmlAttribute("NumIDAngolaMae")> _
        Public Property NumIDAngolaMae() As String
            Get
                Return GetColumnValue(Of String)(Columns.NumIDAngolaMae)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.NumIDAngolaMae, value)
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 1 January 1900. Insert and Update always store a non-null value here,
        ''' because their parameter is a plain DateTime.
        ''' </summary>
        <XmlAttribute("CreatedOn")> _
        Public Property CreatedOn() As DateTime
            Get
                ' Read as DateTime?; a null is replaced below by the sentinel.
                Dim result As DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
                If Not result.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return result.Value
            End Get
            Set(ByVal value As DateTime)
                ' Stores exactly the date given; nothing in this setter reads the clock.
                SetColumnValue(Columns.CreatedOn, value)
            End Set
        End Property

        ''' <summary>
        ''' Not serialized; a null CreatedOn reaches XML as the sentinel.
        ''' </summary>
        <XmlIgnore()> _
        Public Property CreatedOnHasValue() As Boolean
            Get
                If GetColumnValue(Of DateTime?)(Columns.CreatedOn).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
                If Not value Then
                    ' Stores null; CreatedOn then reads the sentinel and the flag reads False.
                    SetColumnValue(Columns.CreatedOn, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes the sentinel only into a null column; a stored creation date is kept.
                    SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        ''' <summary>
        ''' XML attribute CreatedBy, the same spelling as the column.
        ''' </summary>
        <XmlAttribute("CreatedBy")> _
        Public Property CreatedBy() As String
            Get
                Return GetColumnValue(Of String)(Columns.CreatedBy)
            End Get
            Set(ByVal value As String)
                ' Stores the value as given; this setter does not look up the current user.
                SetColumnValue(Columns.CreatedBy, value)
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 1 January 1900. Insert and Update always store a non-null value here.
        ''' </summary>
        <XmlAttribute("ModifiedOn")> _
        Public Property ModifiedOn() As DateTime
            Get
                ' Read as DateTime?; a null is replaced below by the sentinel.
                Dim result As DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
                If Not result.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return result.Value
            End Get
            Set(ByVal value As DateTime)
                ' Stores exactly the date given; nothing in this setter reads the clock.
                SetColumnValue(Columns.ModifiedOn, value)
            End Set
        End Property

        ''' <summary>
        ''' Left out of XML like every HasValue flag.
        ''' </summary>
        <XmlIgnore()> _
        Public Property ModifiedOnHasValue() As Boolean
            Get
                If GetColumnValue(Of DateTime?)(Columns.ModifiedOn).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
                If Not value Then
                    ' Stores null; ModifiedOn then reads the sentinel.
                    SetColumnValue(Columns.ModifiedOn, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes the sentinel only into a null column.
                    SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        ''' <summary>
        ''' XML attribute ModifiedBy, the same spelling as the column.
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
        ''' Null reads as 1 January 1900. Because Insert and Update take a plain DateTime, a record
        ''' written through them always has a DeletedOn value; DeletedOnHasValue is the only way to
        ''' keep it null.
        ''' </summary>
        <XmlAttribute("DeletedOn")> _
        Public Property DeletedOn() As DateTime
            Get
                ' Read as DateTime?; a null is replaced below by the sentinel.
                Dim result As DateTime? = GetColumnValue(Of DateTime?)(Columns.DeletedOn)
                If Not result.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return result.Value
            End Get
            Set(ByVal value As DateTime)
                ' Any date stored here, the sentinel included, makes DeletedOnHasValue read True.
                SetColumnValue(Columns.DeletedOn, value)
            End Set
        End Property

        ''' <summary>
        ''' Not serialized. A null DeletedOn goes to XML as the sentinel and comes back as a stored
        ''' date.
        ''' </summary>
        <XmlIgnore()> _
        Public Property DeletedOnHasValue() As Boolean
            Get
                If GetColumnValue(Of DateTime?)(Columns.DeletedOn).HasValue Then
                    Return True
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim current As DateTime? = GetColumnValue(Of DateTime?)(Columns.DeletedOn)
                If Not value Then
                    ' Stores a null reference; this is the line that leaves DeletedOn empty.
                    SetColumnValue(Columns.DeletedOn, Nothing)
                ElseIf value And Not current.HasValue Then
                    ' Writes the sentinel only into a null column; an existing date is kept.
                    SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        ''' <summary>
        ''' XML attribute DeletedBy, the same spelling as the column.
        ''' </summary>
        <XmlAttribute("DeletedBy")> _
        Public Property DeletedBy() As String
            Get
                Return GetColumnValue(Of String)(Columns.DeletedBy)
            End Get
            Set(ByVal value As String)
                ' Last property setter. Insert and Update end their assignments with this one.
                SetColumnValue(Columns.DeletedBy, value)
            End Set
        End Property
#End Region


#Region "Aggregate Props"

#End Region

#Region "Aggregate Methods"

#End Region

#Region "Inserts and Updates"
        ''' <summary>
        ''' Inserts a record, can be used with the Object Data Source
        ''' </summary>
        Public Shared Sub Insert(ByVal varNome As String, ByVal varPai As String, ByVal varMae As String, ByVal varSexo As String, ByVal varNascimento As DateTime, ByVal varBi As Integer, ByVal varData_Bi As DateTime, ByVal varResidencia As String, ByVal varTELEFONE1 As String, ByVal varTELEFONE2 As String, ByVal varTELEFONE3 As String, ByVal varFax As String, ByVal varEmail As String, ByVal varDeslocado As Boolean, ByVal varTempo_Percurso As Integer, ByVal varN_Benef As String, ByVal varFotografia As Boolean, ByVal varId_Servico_Social As Integer, ByVal varId_Naturalidade As Integer, ByVal varId_Nacionalidade As Integer, ByVal varId_Codigo_Postal As Integer, ByVal varCodigo_Deficiencia As Integer, ByVal varCodigo_Transporte As Integer, ByVal varCodigo_Nivel_Pai As Integer, ByVal varCodigo_Nivel_Mae As Integer, ByVal varCodigo_Socio_Pai As Integer, ByVal varCodigo_Socio_Mae As Integer, ByVal varId_Utilizador As Integer, ByVal varId_Posto As Integer, ByVal varData_Alt As DateTime, ByVal varHora_Alt As DateTime, ByVal varId_GrupoCultural As Integer, ByVal varId_NaturalidadePais As Integer, ByVal varObserv As String, ByVal varTelemovel As String, ByVal varId_Arquivo As Integer, ByVal varCodigo_Prof_Pai As Integer, ByVal varCodigo_Prof_Mae As Integer, ByVal varPassaporte As String, ByVal varCedula As String, ByVal varNElementosAgregado As Integer, ByVal varNFiscal As Integer, ByVal varNFiscalPAI As Integer, ByVal varNFiscalMAE As Integer, ByVal varId_Nacionalidade_Pai As Integer, ByVal varId_Nacionalidade_Mae As Integer, ByVal varId_Freguesia_Residencia As Integer, ByVal varId_SituacaoEmp_Pai As Integer, ByVal varId_SituacaoEmp_Mae As Integer, ByVal varId_Naturalidade_Mae As Integer, ByVal varId_Naturalidade_Pai As Integer, ByVal varFalecido_Pai As Boolean, ByVal varFalecido_Mae As Boolean, ByVal varSubsidioEntidade As Integer, ByVal varSubsidioNumero As String, ByVal varNib As String, ByVal varEmail_Pai As String, ByVal varEmail_Mae As String, ByVal varTelemovel_Pai As String, ByVal varTelemovel_Mae As String, ByVal varId_TipoDocIdent As Integer, ByVal varNArquivoMorto As String, ByVal varOutroDocIdent As String, ByVal varNumeroProcesso As Integer, ByVal varFk_Escola As Integer, ByVal varBoletimVacinasActualizado As Boolean, ByVal varDataProximaVacina As DateTime, ByVal varValidadeDocIdent As DateTime, ByVal varEntidadeEmpregadoraPai As String, ByVal varEntidadeEmpregadoraMae As String, ByVal varIban As String, ByVal varSwift_Bic As String, ByVal varId_Freguesia_Residencia_Antiga As Integer, ByVal varFk_Provincia As Integer, ByVal varFk_Municipio As Integer, ByVal varFk_Comuna As Integer, ByVal varFk_ProvinciaResidencia As Integer, ByVal varFk_MunicipioResidencia As Integer, ByVal varFk_ComunaResidencia As Integer, ByVal varNomeAbreviado As String, ByVal varNumIDAngola As String, ByVal varResidencia2 As String, ByVal varNumIDAngolaPai As String, ByVal varNumIDAngolaMae As String, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String, ByVal varDeletedOn As DateTime, ByVal varDeletedBy As String)
            ' Begins from the default constructor, so defaults are applied and the record is
            ' marked new, and Save inserts. The parameters are not nullable, so every nullable
            ' Integer, Boolean and DateTime column receives 0, False or a real date and never
            ' null. To insert nulls, set the matching HasValue flags to False on an instance
            ' before saving. Parameter names take part in ObjectDataSource parameter matching, so
            ' renaming them can break bindings to this method.
            Dim item As New IdentAluno()

            ' Pk_IdentAluno is deliberately not assigned; the database generates it for the
            ' auto-increment key.
            item.Nome = varNome

            ' Strings reach their setters as received. A Nothing argument becomes Nothing in the
            ' column value, and an over-long one is not shortened here.
            item.Pai = varPai

            item.Mae = varMae

            ' varSexo is passed on at whatever length the caller gave, although SEXO is declared
            ' one character wide.
            item.Sexo = varSexo

            ' Stores the date as passed, even 1 January 1900, so the column is never left null by
            ' this method.
            item.Nascimento = varNascimento

            ' A varBi of 0 stores a real 0, so BiHasValue reads True on the saved record.
            item.Bi = varBi

            ' Stores varData_Bi as given. A caller who passes the 1900 sentinel to mean no date
            ' still gets a stored date, not a null.
            item.Data_Bi = varData_Bi

            item.Residencia = varResidencia

            item.TELEFONE1 = varTELEFONE1

            item.TELEFONE2 = varTELEFONE2

            item.TELEFONE3 = varTELEFONE3

            item.Fax = varFax

            item.Email = varEmail

            ' A False argument stores False rather than null, so an inserted Deslocado always has
            ' a value.
            item.Deslocado = varDeslocado

            ' A 0 here is stored as 0, never as null.
            item.Tempo_Percurso = varTempo_Percurso

            item.N_Benef = varN_Benef

            ' False is stored as False. Leaving this column null takes an instance with
            ' FotografiaHasValue set to False.
            item.Fotografia = varFotografia

            ' From here the Integer identifiers are stored as passed, and an argument of 0 becomes
            ' a stored 0 in each one.
            item.Id_Servico_Social = varId_Servico_Social

            item.Id_Naturalidade = varId_Naturalidade

            item.Id_Nacionalidade = varId_Nacionalidade

            item.Id_Codigo_Postal = varId_Codigo_Postal

            ' Stored under the lower-case column name Codigo_deficiencia, through its property.
            item.Codigo_Deficiencia = varCodigo_Deficiencia

            ' Stored under the lower-case column name Codigo_transporte.
            item.Codigo_Transporte = varCodigo_Transporte

            item.Codigo_Nivel_Pai = varCodigo_Nivel_Pai

            item.Codigo_Nivel_Mae = varCodigo_Nivel_Mae

            item.Codigo_Socio_Pai = varCodigo_Socio_Pai

            item.Codigo_Socio_Mae = varCodigo_Socio_Mae

            item.Id_Utilizador = varId_Utilizador

            item.Id_Posto = varId_Posto

            ' Stored as given. Neither this value nor Hora_Alt below is taken from the clock here.
            item.Data_Alt = varData_Alt

            ' The full DateTime of varHora_Alt is stored, date part included.
            item.Hora_Alt = varHora_Alt

            item.Id_GrupoCultural = varId_GrupoCultural

            item.Id_NaturalidadePais = varId_NaturalidadePais

            ' The column allows up to 8000 characters; nothing here checks the length of
            ' varObserv.
            item.Observ = varObserv

            item.Telemovel = varTelemovel

            item.Id_Arquivo = varId_Arquivo

            item.Codigo_Prof_Pai = varCodigo_Prof_Pai

            item.Codigo_Prof_Mae = varCodigo_Prof_Mae

            item.Passaporte = varPassaporte

            item.Cedula = varCedula

            ' A count of 0 passed here is stored as 0. Through the property it looks like a null,
            ' but NElementosAgregadoHasValue reads True.
            item.NElementosAgregado = varNElementosAgregado

            ' NFiscal, NFiscalPAI and NFiscalMAE arrive as Integers, so any leading zeros are
            ' already gone by this point.
            item.NFiscal = varNFiscal

            item.NFiscalPAI = varNFiscalPAI

            item.NFiscalMAE = varNFiscalMAE

            item.Id_Nacionalidade_Pai = varId_Nacionalidade_Pai

            item.Id_Nacionalidade_Mae = varId_Nacionalidade_Mae

            item.Id_Freguesia_Residencia = varId_Freguesia_Residencia

            item.Id_SituacaoEmp_Pai = varId_SituacaoEmp_Pai

            item.Id_SituacaoEmp_Mae = varId_SituacaoEmp_Mae

            ' Mae before Pai here, following the column order at indices 50 and 51.
            item.Id_Naturalidade_Mae = varId_Naturalidade_Mae

            item.Id_Naturalidade_Pai = varId_Naturalidade_Pai

            ' False is stored as False for both Falecido columns, never as null.
            item.Falecido_Pai = varFalecido_Pai

            item.Falecido_Mae = varFalecido_Mae

            item.SubsidioEntidade = varSubsidioEntidade

            item.SubsidioNumero = varSubsidioNumero

            item.Nib = varNib

            item.Email_Pai = varEmail_Pai

            item.Email_Mae = varEmail_Mae

            item.Telemovel_Pai = varTelemovel_Pai

            item.Telemovel_Mae = varTelemovel_Mae

            item.Id_TipoDocIdent = varId_TipoDocIdent

            item.NArquivoMorto = varNArquivoMorto

            item.OutroDocIdent = varOutroDocIdent

            item.NumeroProcesso = varNumeroProcesso

            item.Fk_Escola = varFk_Escola

            ' Stored as a real Boolean, False included.
            item.BoletimVacinasActualizado = varBoletimVacinasActualizado

            ' DataProximaVacina and ValidadeDocIdent below are both stored as passed, so a record
            ' inserted here has a date in each.
            item.DataProximaVacina = varDataProximaVacina

            item.ValidadeDocIdent = varValidadeDocIdent

            item.EntidadeEmpregadoraPai = varEntidadeEmpregadoraPai

            item.EntidadeEmpregadoraMae = varEntidadeEmpregadoraMae

            item.Iban = varIban

            item.Swift_Bic = varSwift_Bic

            ' Stored as passed, separately from Id_Freguesia_Residencia above.
            item.Id_Freguesia_Residencia_Antiga = varId_Freguesia_Residencia_Antiga

            ' The six FK_ assignments from here store whatever Integer the caller passes. A 0 is
            ' stored as 0, and this method checks no related row.
            item.Fk_Provincia = varFk_Provincia

            item.Fk_Municipio = varFk_Municipio

            item.Fk_Comuna = varFk_Comuna

            item.Fk_ProvinciaResidencia = varFk_ProvinciaResidencia

            item.Fk_MunicipioResidencia = varFk_MunicipioResidencia

            item.Fk_ComunaResidencia = varFk_ComunaResidencia

            ' NomeAbreviado allows up to 1000 characters; no length check happens here.
            item.NomeAbreviado = varNomeAbreviado

            item.NumIDAngola = varNumIDAngola

            item.Residencia2 = varResidencia2

            item.NumIDAngolaPai = varNumIDAngolaPai

            item.NumIDAngolaMae = varNumIDAngolaMae

            ' The audit columns are written from the arguments like any other column. Nothing in
            ' this method fills them from the clock or from the current user.
            item.CreatedOn = varCreatedOn

            ' varCreatedBy is stored as given. It is separate from the user name handed to Save
            ' below.
            item.CreatedBy = varCreatedBy

            item.ModifiedOn = varModifiedOn

            item.ModifiedBy = varModifiedBy

            ' Stored from the argument like every audit column. Passing the 1900 sentinel still
            ' stores a value.
            item.DeletedOn = varDeletedOn

            item.DeletedBy = varDeletedBy

            ' The name handed to Save comes from the web request when one exists, and from the
            ' thread's principal otherwise. Calls made outside a request are therefore attributed
            ' to whatever principal that thread carries.
            If System.Web.HttpContext.Current IsNot Nothing Then
                ' Whenever a request context exists, its User must be set. Only the absence of the
                ' context itself switches to the thread principal.
                item.Save(System.Web.HttpContext.Current.User.Identity.Name)
            Else
                ' Outside a request, the thread's current principal supplies the name, and its
                ' Identity.Name goes to Save unchanged.
                item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
            End If
        End Sub

        ''' <summary>
        ''' Updates a record, can be used with the Object Data Source
        ''' </summary>
        Public Shared Sub Update(ByVal varPk_IdentAluno As Integer, ByVal varNome As String, ByVal varPai As String, ByVal varMae As String, ByVal varSexo As String, ByVal varNascimento As DateTime, ByVal varBi As Integer, ByVal varData_Bi As DateTime, ByVal varResidencia As String, ByVal varTELEFONE1 As String, ByVal varTELEFONE2 As String, ByVal varTELEFONE3 As String, ByVal varFax As String, ByVal varEmail As String, ByVal varDeslocado As Boolean, ByVal varTempo_Percurso As Integer, ByVal varN_Benef As String, ByVal varFotografia As Boolean, ByVal varId_Servico_Social As Integer, ByVal varId_Naturalidade As Integer, ByVal varId_Nacionalidade As Integer, ByVal varId_Codigo_Postal As Integer, ByVal varCodigo_Deficiencia As Integer, ByVal varCodigo_Transporte As Integer, ByVal varCodigo_Nivel_Pai As Integer, ByVal varCodigo_Nivel_Mae As Integer, ByVal varCodigo_Socio_Pai As Integer, ByVal varCodigo_Socio_Mae As Integer, ByVal varId_Utilizador As Integer, ByVal varId_Posto As Integer, ByVal varData_Alt As DateTime, ByVal varHora_Alt As DateTime, ByVal varId_GrupoCultural As Integer, ByVal varId_NaturalidadePais As Integer, ByVal varObserv As String, ByVal varTelemovel As String, ByVal varId_Arquivo As Integer, ByVal varCodigo_Prof_Pai As Integer, ByVal varCodigo_Prof_Mae As Integer, ByVal varPassaporte As String, ByVal varCedula As String, ByVal varNElementosAgregado As Integer, ByVal varNFiscal As Integer, ByVal varNFiscalPAI As Integer, ByVal varNFiscalMAE As Integer, ByVal varId_Nacionalidade_Pai As Integer, ByVal varId_Nacionalidade_Mae As Integer, ByVal varId_Freguesia_Residencia As Integer, ByVal varId_SituacaoEmp_Pai As Integer, ByVal varId_SituacaoEmp_Mae As Integer, ByVal varId_Naturalidade_Mae As Integer, ByVal varId_Naturalidade_Pai As Integer, ByVal varFalecido_Pai As Boolean, ByVal varFalecido_Mae As Boolean, ByVal varSubsidioEntidade As Integer, ByVal varSubsidioNumero As String, ByVal varNib As String, ByVal varEmail_Pai As String, ByVal varEmail_Mae As String, ByVal varTelemovel_Pai As String, ByVal varTelemovel_Mae As String, ByVal varId_TipoDocIdent As Integer, ByVal varNArquivoMorto As String, ByVal varOutroDocIdent As String, ByVal varNumeroProcesso As Integer, ByVal varFk_Escola As Integer, ByVal varBoletimVacinasActualizado As Boolean, ByVal varDataProximaVacina As DateTime, ByVal varValidadeDocIdent As DateTime, ByVal varEntidadeEmpregadoraPai As String, ByVal varEntidadeEmpregadoraMae As String, ByVal varIban As String, ByVal varSwift_Bic As String, ByVal varId_Freguesia_Residencia_Antiga As Integer, ByVal varFk_Provincia As Integer, ByVal varFk_Municipio As Integer, ByVal varFk_Comuna As Integer, ByVal varFk_ProvinciaResidencia As Integer, ByVal varFk_MunicipioResidencia As Integer, ByVal varFk_ComunaResidencia As Integer, ByVal varNomeAbreviado As String, ByVal varNumIDAngola As String, ByVal varResidencia2 As String, ByVal varNumIDAngolaPai As String, ByVal varNumIDAngolaMae As String, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String, ByVal varDeletedOn As DateTime, ByVal varDeletedBy As String)
            ' Not loaded from the database. A blank record is filled entirely from the arguments,
            ' so the values passed make up the whole row that Save writes for this key, the audit
            ' columns included. Every nullable value column again receives a non-null value.
            Dim item As New IdentAluno()

            ' Picks the row to update. It must be an existing PK_IdentAluno, because nothing here
            ' reads the row first.
            item.Pk_IdentAluno = varPk_IdentAluno

            ' From here every column is overwritten from the arguments, so a caller who wants to
            ' keep a field has to pass its current value back in.
            item.Nome = varNome

            item.Pai = varPai

            item.Mae = varMae

            item.Sexo = varSexo

            ' Always writes a real date, so a null stored in NASCIMENTO before this call does not
            ' survive it.
            item.Nascimento = varNascimento

            ' The 0 or other number passed here replaces whatever BI held, a null included.
            item.Bi = varBi

            item.Data_Bi = varData_Bi

            item.Residencia = varResidencia

            item.TELEFONE1 = varTELEFONE1

            item.TELEFONE2 = varTELEFONE2

            item.TELEFONE3 = varTELEFONE3

            item.Fax = varFax

            item.Email = varEmail

            ' Stored as a real Boolean, so a previously null Deslocado becomes False or True after
            ' the update.
            item.Deslocado = varDeslocado

            item.Tempo_Percurso = varTempo_Percurso

            item.N_Benef = varN_Benef

            ' The same holds for FOTOGRAFIA: a null does not survive an update through this
            ' method.
            item.Fotografia = varFotografia

            ' Each Integer argument from here overwrites its column, and a 0 replaces a null as
            ' well as any stored number.
            item.Id_Servico_Social = varId_Servico_Social

            item.Id_Naturalidade = varId_Naturalidade

            item.Id_Nacionalidade = varId_Nacionalidade

            item.Id_Codigo_Postal = varId_Codigo_Postal

            ' Written under the lower-case name Codigo_deficiencia.
            item.Codigo_Deficiencia = varCodigo_Deficiencia

            ' Written under the lower-case name Codigo_transporte.
            item.Codigo_Transporte = varCodigo_Transporte

            item.Codigo_Nivel_Pai = varCodigo_Nivel_Pai

            item.Codigo_Nivel_Mae = varCodigo_Nivel_Mae

            item.Codigo_Socio_Pai = varCodigo_Socio_Pai

            item.Codigo_Socio_Mae = varCodigo_Socio_Mae

            item.Id_Utilizador = varId_Utilizador

            item.Id_Posto = varId_Posto

            ' Data_Alt and Hora_Alt both come from the arguments; nothing here stamps them with
            ' the current time.
            item.Data_Alt = varData_Alt

            item.Hora_Alt = varHora_Alt

            item.Id_GrupoCultural = varId_GrupoCultural

            item.Id_NaturalidadePais = varId_NaturalidadePais

            ' The whole Observ text is replaced, and passing Nothing replaces it with Nothing.
            item.Observ = varObserv

            item.Telemovel = varTelemovel

            item.Id_Arquivo = varId_Arquivo

            item.Codigo_Prof_Pai = varCodigo_Prof_Pai

            item.Codigo_Prof_Mae = varCodigo_Prof_Mae

            item.Passaporte = varPassaporte

            item.Cedula = varCedula

            ' A 0 argument overwrites the stored count with 0.
            item.NElementosAgregado = varNElementosAgregado

            item.NFiscal = varNFiscal

            item.NFiscalPAI = varNFiscalPAI

            item.NFiscalMAE = varNFiscalMAE

            item.Id_Nacionalidade_Pai = varId_Nacionalidade_Pai

            item.Id_Nacionalidade_Mae = varId_Nacionalidade_Mae

            item.Id_Freguesia_Residencia = varId_Freguesia_Residencia

            item.Id_SituacaoEmp_Pai = varId_SituacaoEmp_Pai

            item.Id_SituacaoEmp_Mae = varId_SituacaoEmp_Mae

            ' Mae before Pai, as in Insert and in the schema.
            item.Id_Naturalidade_Mae = varId_Naturalidade_Mae

            item.Id_Naturalidade_Pai = varId_Naturalidade_Pai

            ' Both Falecido columns receive real Booleans here.
            item.Falecido_Pai = varFalecido_Pai

            item.Falecido_Mae = varFalecido_Mae

            item.SubsidioEntidade = varSubsidioEntidade

            item.SubsidioNumero = varSubsidioNumero

            item.Nib = varNib

            item.Email_Pai = varEmail_Pai

            item.Email_Mae = varEmail_Mae

            item.Telemovel_Pai = varTelemovel_Pai

            item.Telemovel_Mae = varTelemovel_Mae

            item.Id_TipoDocIdent = varId_TipoDocIdent

            item.NArquivoMorto = varNArquivoMorto

            item.OutroDocIdent = varOutroDocIdent

            item.NumeroProcesso = varNumeroProcesso

            ' Stored as passed; a 0 replaces any earlier value.
            item.Fk_Escola = varFk_Escola

            ' A previous null becomes False when False is passed.
            item.BoletimVacinasActualizado = varBoletimVacinasActualizado

            ' The date passed replaces the stored one outright.
            item.DataProximaVacina = varDataProximaVacina

            item.ValidadeDocIdent = varValidadeDocIdent

            item.EntidadeEmpregadoraPai = varEntidadeEmpregadoraPai

            item.EntidadeEmpregadoraMae = varEntidadeEmpregadoraMae

            item.Iban = varIban

            item.Swift_Bic = varSwift_Bic

            item.Id_Freguesia_Residencia_Antiga = varId_Freguesia_Residencia_Antiga

            item.Fk_Provincia = varFk_Provincia

            item.Fk_Municipio = varFk_Municipio

            item.Fk_Comuna = varFk_Comuna

            item.Fk_ProvinciaResidencia = varFk_ProvinciaResidencia

            item.Fk_MunicipioResidencia = varFk_MunicipioResidencia

            item.Fk_ComunaResidencia = varFk_ComunaResidencia

            item.NomeAbreviado = varNomeAbreviado

            item.NumIDAngola = varNumIDAngola

            item.Residencia2 = varResidencia2

            item.NumIDAngolaPai = varNumIDAngolaPai

            item.NumIDAngolaMae = varNumIDAngolaMae

            ' CreatedOn is overwritten too, so a caller who wants to keep the original creation
            ' date has to pass it back in.
            item.CreatedOn = varCreatedOn

            ' Overwritten from the argument as well, like every other text column.
            item.CreatedBy = varCreatedBy

            ' ModifiedOn comes only from the argument here.
            item.ModifiedOn = varModifiedOn

            item.ModifiedBy = varModifiedBy

            ' Written from the argument, so a row updated here always ends with a DeletedOn value.
            item.DeletedOn = varDeletedOn

            ' Last assignment. IsNew is changed only after every column has its value.
            item.DeletedBy = varDeletedBy

            ' Set after the assignments and before Save. Without it, the MarkNew from the default
            ' constructor would make Save insert a new row instead of updating this key.
            item.IsNew = False

            ' Same user-name rule as Insert: the request user when a request exists, otherwise the
            ' thread principal.
            If System.Web.HttpContext.Current IsNot Nothing Then
                ' Same rule as in Insert: when a request context exists, its User.Identity.Name is
                ' the name Save receives.
                item.Save(System.Web.HttpContext.Current.User.Identity.Name)
            Else
                ' Without a request, the name of the current thread principal is used.
                item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
            End If
        End Sub

#End Region

#Region "Typed Columns"

        ''' <summary>
        ''' Typed access to each column definition by position. Each index must equal the order of
        ''' Columns.Add in GetTableSchema, from 0 for PK_IdentAluno to 90 for DeletedBy.
        ''' </summary>
        Public Shared ReadOnly Property Pk_IdentAlunoColumn() As TableSchema.TableColumn
            Get
                ' Going through Schema builds the column list on first use, so this property works
                ' before any instance exists.
                Return Schema.Columns(0)
            End Get
        End Property

        ''' <summary>
        ''' Returns the column definition, not a value from any record, and needs no instance.
        ''' </summary>
        Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
            Get
                ' Lands on NOME, the second column added.
                Return Schema.Columns(1)
            End Get
        End Property

        ''' <summary>
        ''' Shared like every typed column property, so it is read as IdentAluno.PaiColumn with no
        ''' instance.
        ''' </summary>
        Public Shared ReadOnly Property PaiColumn() As TableSchema.TableColumn
            Get
                ' Lands on PAI, the third column added.
                Return Schema.Columns(2)
            End Get
        End Property

        Public Shared ReadOnly Property MaeColumn() As TableSchema.TableColumn
            Get
                ' Lands on MAE, the fourth column added.
                Return Schema.Columns(3)
            End Get
        End Property

        ''' <summary>
        ''' The definition returned carries MaxLength 1.
        ''' </summary>
        Public Shared ReadOnly Property SexoColumn() As TableSchema.TableColumn
            Get
                ' Lands on SEXO, the fifth column added.
                Return Schema.Columns(4)
            End Get
        End Property

        ''' <summary>
        ''' Returns the nullable DateTime definition that NascimentoHasValue relies on.
        ''' </summary>
        Public Shared ReadOnly Property NascimentoColumn() As TableSchema.TableColumn
            Get
                ' Index 5 is NASCIMENTO, the sixth column added.
                Return Schema.Columns(5)
            End Get
        End Property

        ''' <summary>
        ''' Returns the same shared column object on every call.
        ''' </summary>
        Public Shared ReadOnly Property BiColumn() As TableSchema.TableColumn
            Get
                ' Index 6 is BI.
                Return Schema.Columns(6)
            End Get
        End Property

        Public Shared ReadOnly Property Data_BiColumn() As TableSchema.TableColumn
            Get
                ' Lands on DATA_BI.
                Return Schema.Columns(7)
            End Get
        End Property

        Public Shared ReadOnly Property ResidenciaColumn() As TableSchema.TableColumn
            Get
                ' Lands on RESIDENCIA, not Residencia2.
                Return Schema.Columns(8)
            End Get
        End Property

        Public Shared ReadOnly Property TELEFONE1Column() As TableSchema.TableColumn
            Get
                ' Lands on TELEFONE1, the 20-character phone column.
                Return Schema.Columns(9)
            End Get
        End Property

        Public Shared ReadOnly Property TELEFONE2Column() As TableSchema.TableColumn
            Get
                ' Lands on TELEFONE2.
                Return Schema.Columns(10)
            End Get
        End Property

        Public Shared ReadOnly Property TELEFONE3Column() As TableSchema.TableColumn
            Get
                ' Lands on TELEFONE3.
                Return Schema.Columns(11)
            End Get
        End Property

        Public Shared ReadOnly Property FaxColumn() As TableSchema.TableColumn
            Get
                ' Lands on FAX.
                Return Schema.Columns(12)
            End Get
        End Property

        Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
            Get
                ' Lands on EMAIL.
                Return Schema.Columns(13)
            End Get
        End Property

        ''' <summary>
        ''' Its definition reports DbType.Boolean with IsNullable True.
        ''' </summary>
        Public Shared ReadOnly Property DeslocadoColumn() As TableSchema.TableColumn
            Get
                ' Index 14 is Deslocado, the first Boolean column.
                Return Schema.Columns(14)
            End Get
        End Property

        Public Shared ReadOnly Property Tempo_PercursoColumn() As TableSchema.TableColumn
            Get
                ' Lands on Tempo_Percurso.
                Return Schema.Columns(15)
            End Get
        End Property

        Public Shared ReadOnly Property N_BenefColumn() As TableSchema.TableColumn
            Get
                ' Lands on N_BENEF.
                Return Schema.Columns(16)
            End Get
        End Property

        Public Shared ReadOnly Property FotografiaColumn() As TableSchema.TableColumn
            Get
                ' Lands on FOTOGRAFIA.
                Return Schema.Columns(17)
            End Get
        End Property

        Public Shared ReadOnly Property Id_Servico_SocialColumn() As TableSchema.TableColumn
            Get
                ' Lands on ID_Servico_Social, the first of the ID_ columns.
                Return Schema.Columns(18)
            End Get
        End Property

        Public Shared ReadOnly Property Id_NaturalidadeColumn() As TableSchema.TableColumn
            Get
                ' Lands on ID_Naturalidade, not on its Pai, Mae or Pais variants.
                Return Schema.Columns(19)
            End Get
        End Property

        Public Shared ReadOnly Property Id_NacionalidadeColumn() As TableSchema.TableColumn
            Get
                ' Lands on ID_Nacionalidade.
                Return Schema.Columns(20)
            End Get
        End Property

        Public Shared ReadOnly Property Id_Codigo_PostalColumn() As TableSchema.TableColumn
            Get
                ' Lands on ID_Codigo_Postal.
                Return Schema.Columns(21)
            End Get
        End Property

        ''' <summary>
        ''' The definition it returns carries the lower-case ColumnName.
        ''' </summary>
        Public Shared ReadOnly Property Codigo_DeficienciaColumn() As TableSchema.TableColumn
            Get
                ' Index 22 is the column spelled Codigo_deficiencia.
                Return Schema.Columns(22)
            End Get
        End Property

        Public Shared ReadOnly Property Codigo_TransporteColumn() As TableSchema.TableColumn
            Get
                ' Lands on Codigo_transporte, spelled with a lower-case t.
                Return Schema.Columns(23)
            End Get
        End Property

        Public Shared ReadOnly Property Codigo_Nivel_PaiColumn() As TableSchema.TableColumn
            Get
                ' Lands on Codigo_Nivel_Pai.
                Return Schema.Columns(24)
            End Get
        End Property

        Public Shared ReadOnly Property Codigo_Nivel_MaeColumn() As TableSchema.TableColumn
            Get
                ' Lands on Codigo_Nivel_Mae.
                Return Schema.Columns(25)
            End Get
        End Property

        Public Shared ReadOnly Property Codigo_Socio_PaiColumn() As TableSchema.TableColumn
            Get
                ' Lands on Codigo_Socio_Pai.
                Return Schema.Columns(26)
            End Get
        End Property

        Public Shared ReadOnly Property Codigo_Socio_MaeColumn() As TableSchema.TableColumn
            Get
                ' Lands on Codigo_Socio_Mae.
                Return Schema.Columns(27)
            End Get
        End Property

        Public Shared ReadOnly Property Id_UtilizadorColumn() As TableSchema.TableColumn
            Get
                ' Lands on ID_Utilizador.
                Return Schema.Columns(28)
            End Get
        End Property

        Public Shared ReadOnly Property Id_PostoColumn() As TableSchema.TableColumn
            Get
                ' Lands on ID_Posto.
                Return Schema.Columns(29)
            End Get
        End Property

        Public Shared ReadOnly Property Data_AltColumn() As TableSchema.TableColumn
            Get
                ' Lands on Data_Alt.
                Return Schema.Columns(30)
            End Get
        End Property

        ''' <summary>
        ''' Its definition reports DbType.DateTime, not a time-only type.
        ''' </summary>
        Public Shared ReadOnly Property Hora_AltColumn() As TableSchema.TableColumn
            Get
                ' Index 31 is Hora_Alt, a DateTime column.
                Return Schema.Columns(31)
            End Get
        End Property

        Public Shared ReadOnly Property Id_GrupoCulturalColumn() As TableSchema.TableColumn
            Get
                ' Lands on ID_GrupoCultural.
                Return Schema.Columns(32)
            End Get
        End Property

        Public Shared ReadOnly Property Id_NaturalidadePaisColumn() As TableSchema.TableColumn
            Get
                ' Lands on ID_NaturalidadePais.
                Return Schema.Columns(33)
            End Get
        End Property

        ''' <summary>
        ''' Its definition reports MaxLength 8000.
        ''' </summary>
        Public Shared ReadOnly Property ObservColumn() As TableSchema.TableColumn
            Get
                ' Index 34 is Observ, the 8000-character column.
                Return Schema.Columns(34)
            End Get
        End Property

        Public Shared ReadOnly Property TelemovelColumn() As TableSchema.TableColumn
            Get
                ' Lands on Telemovel.
                Return Schema.Columns(35)
            End Get
        End Property

        Public Shared ReadOnly Property Id_ArquivoColumn() As TableSchema.TableColumn
            Get
                ' Lands on ID_Arquivo.
                Return Schema.Columns(36)
            End Get
        End Property

        Public Shared ReadOnly Property Codigo_Prof_PaiColumn() As TableSchema.TableColumn
            Get
                ' Lands on Codigo_Prof_Pai.
                Return Schema.Columns(37)
            End Get
        End Property

        Public Shared ReadOnly Property Codigo_Prof_MaeColumn() As TableSchema.TableColumn
            Get
                ' Lands on Codigo_Prof_Mae.
                Return Schema.Columns(38)
            End Get
        End Property

        Public Shared ReadOnly Property PassaporteColumn() As TableSchema.TableColumn
            Get
                ' Lands on Passaporte.
                Return Schema.Columns(39)
            End Get
        End Property

        Public Shared ReadOnly Property CedulaColumn() As TableSchema.TableColumn
            Get
                ' Lands on Cedula.
                Return Schema.Columns(40)
            End Get
        End Property

        Public Shared ReadOnly Property NElementosAgregadoColumn() As TableSchema.TableColumn
            Get
                ' Lands on NElementosAgregado.
                Return Schema.Columns(41)
            End Get
        End Property

        ''' <summary>
        ''' Its definition reports DbType.Int32.
        ''' </summary>
        Public Shared ReadOnly Property NFiscalColumn() As TableSchema.TableColumn
            Get
                ' Index 42 is NFiscal.
                Return Schema.Columns(42)
            End Get
        End Property

        Public Shared ReadOnly Property NFiscalPAIColumn() As TableSchema.TableColumn
            Get
                ' Lands on NFiscalPAI.
                Return Schema.Columns(43)
            End Get
        End Property

        Public Shared ReadOnly Property NFiscalMAEColumn() As TableSchema.TableColumn
            Get
                ' Lands on NFiscalMAE.
                Return Schema.Columns(44)
            End Get
        End Property

        Public Shared ReadOnly Property Id_Nacionalidade_PaiColumn() As TableSchema.TableColumn
            Get
                ' Lands on ID_Nacionalidade_Pai.
                Return Schema.Columns(45)
            End Get
        End Property

        Public Shared ReadOnly Property Id_Nacionalidade_MaeColumn() As TableSchema.TableColumn
            Get
                ' Lands on ID_Nacionalidade_Mae.
                Return Schema.Columns(46)
            End Get
        End Property

        Public Shared ReadOnly Property Id_Freguesia_ResidenciaColumn() As TableSchema.TableColumn
            Get
                ' Lands on ID_Freguesia_Residencia, not the Antiga column at 73.
                Return Schema.Columns(47)
            End Get
        End Property

        Public Shared ReadOnly Property Id_SituacaoEmp_PaiColumn() As TableSchema.TableColumn
            Get
                ' Lands on ID_SituacaoEmp_Pai.
                Return Schema.Columns(48)
            End Get
        End Property

        Public Shared ReadOnly Property Id_SituacaoEmp_MaeColumn() As TableSchema.TableColumn
            Get
                ' Lands on ID_SituacaoEmp_Mae.
                Return Schema.Columns(49)
            End Get
        End Property

        ''' <summary>
        ''' Paired with Id_Naturalidade_PaiColumn, whose index is one higher.
        ''' </summary>
        Public Shared ReadOnly Property Id_Naturalidade_MaeColumn() As TableSchema.TableColumn
            Get
                ' Index 50 is ID_Naturalidade_Mae. It comes before ID_Naturalidade_Pai at 51, the
                ' reverse of the other Pai/Mae pairs.
                Return Schema.Columns(50)
            End Get
        End Property

        Public Shared ReadOnly Property Id_Naturalidade_PaiColumn() As TableSchema.TableColumn
            Get
                ' Lands on ID_Naturalidade_Pai, one after the Mae column.
                Return Schema.Columns(51)
            End Get
        End Property

        Public Shared ReadOnly Property Falecido_PaiColumn() As TableSchema.TableColumn
            Get
                ' Lands on Falecido_Pai.
                Return Schema.Columns(52)
            End Get
        End Property

        Public Shared ReadOnly Property Falecido_MaeColumn() As TableSchema.TableColumn
            Get
                ' Lands on Falecido_Mae.
                Return Schema.Columns(53)
            End Get
        End Property

        Public Shared ReadOnly Property SubsidioEntidadeColumn() As TableSchema.TableColumn
            Get
                ' Lands on SubsidioEntidade, the Int32 column.
                Return Schema.Columns(54)
            End Get
        End Property

        Public Shared ReadOnly Property SubsidioNumeroColumn() As TableSchema.TableColumn
            Get
                ' Lands on SubsidioNumero, the text column.
                Return Schema.Columns(55)
            End Get
        End Property

        ''' <summary>
        ''' Its definition reports MaxLength 21.
        ''' </summary>
        Public Shared ReadOnly Property NibColumn() As TableSchema.TableColumn
            Get
                ' Index 56 is NIB.
                Return Schema.Columns(56)
            End Get
        End Property

        Public Shared ReadOnly Property Email_PaiColumn() As TableSchema.TableColumn
            Get
                ' Lands on EMAIL_Pai.
                Return Schema.Columns(57)
            End Get
        End Property

        Public Shared ReadOnly Property Email_MaeColumn() As TableSchema.TableColumn
            Get
                ' Lands on EMAIL_Mae.
                Return Schema.Columns(58)
            End Get
        End Property

        Public Shared ReadOnly Property Telemovel_PaiColumn() As TableSchema.TableColumn
            Get
                ' Lands on Telemovel_Pai.
                Return Schema.Columns(59)
            End Get
        End Property

        Public Shared ReadOnly Property Telemovel_MaeColumn() As TableSchema.TableColumn
            Get
                ' Lands on Telemovel_Mae.
                Return Schema.Columns(60)
            End Get
        End Property

        Public Shared ReadOnly Property Id_TipoDocIdentColumn() As TableSchema.TableColumn
            Get
                ' Lands on ID_TipoDocIdent.
                Return Schema.Columns(61)
            End Get
        End Property

        Public Shared ReadOnly Property NArquivoMortoColumn() As TableSchema.TableColumn
            Get
                ' Lands on NArquivoMorto.
                Return Schema.Columns(62)
            End Get
        End Property

        Public Shared ReadOnly Property OutroDocIdentColumn() As TableSchema.TableColumn
            Get
                ' Lands on OutroDocIdent.
                Return Schema.Columns(63)
            End Get
        End Property

        Public Shared ReadOnly Property NumeroProcessoColumn() As TableSchema.TableColumn
            Get
                ' Lands on NumeroProcesso.
                Return Schema.Columns(64)
            End Get
        End Property

        ''' <summary>
        ''' Its definition reports IsForeignKey False.
        ''' </summary>
        Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
            Get
                ' Index 65 is FK_Escola.
                Return Schema.Columns(65)
            End Get
        End Property

        Public Shared ReadOnly Property BoletimVacinasActualizadoColumn() As TableSchema.TableColumn
            Get
                ' Lands on BoletimVacinasActualizado.
                Return Schema.Columns(66)
            End Get
        End Property

        Public Shared ReadOnly Property DataProximaVacinaColumn() As TableSchema.TableColumn
            Get
                ' Lands on DataProximaVacina.
                Return Schema.Columns(67)
            End Get
        End Property

        Public Shared ReadOnly Property ValidadeDocIdentColumn() As TableSchema.TableColumn
            Get
                ' Lands on ValidadeDocIdent.
                Return Schema.Columns(68)
            End Get
        End Property

        Public Shared ReadOnly Property EntidadeEmpregadoraPaiColumn() As TableSchema.TableColumn
            Get
                ' Lands on EntidadeEmpregadoraPai.
                Return Schema.Columns(69)
            End Get
        End Property

        Public Shared ReadOnly Property EntidadeEmpregadoraMaeColumn() As TableSchema.TableColumn
            Get
                ' Lands on EntidadeEmpregadoraMae.
                Return Schema.Columns(70)
            End Get
        End Property

        ''' <summary>
        ''' Its definition reports MaxLength 50.
        ''' </summary>
        Public Shared ReadOnly Property IbanColumn() As TableSchema.TableColumn
            Get
                ' Index 71 is IBAN.
                Return Schema.Columns(71)
            End Get
        End Property

        Public Shared ReadOnly Property Swift_BicColumn() As TableSchema.TableColumn
            Get
                ' Lands on SWIFT_BIC.
                Return Schema.Columns(72)
            End Get
        End Property

        Public Shared ReadOnly Property Id_Freguesia_Residencia_AntigaColumn() As TableSchema.TableColumn
            Get
                ' Lands on ID_Freguesia_Residencia_Antiga.
                Return Schema.Columns(73)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_ProvinciaColumn() As TableSchema.TableColumn
            Get
                ' Lands on FK_Provincia.
                Return Schema.Columns(74)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_MunicipioColumn() As TableSchema.TableColumn
            Get
                ' Lands on FK_Municipio.
                Return Schema.Columns(75)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_ComunaColumn() As TableSchema.TableColumn
            Get
                ' Lands on FK_Comuna.
                Return Schema.Columns(76)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_ProvinciaResidenciaColumn() As TableSchema.TableColumn
            Get
                ' Lands on FK_ProvinciaResidencia.
                Return Schema.Columns(77)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_MunicipioResidenciaColumn() As TableSchema.TableColumn
            Get
                ' Lands on FK_MunicipioResidencia.
                Return Schema.Columns(78)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_ComunaResidenciaColumn() As TableSchema.TableColumn
            Get
                ' Lands on FK_ComunaResidencia.
                Return Schema.Columns(79)
            End Get
        End Property

        ''' <summary>
        ''' Its definition reports MaxLength 1000.
        ''' </summary>
        Public Shared ReadOnly Property NomeAbreviadoColumn() As TableSchema.TableColumn
            Get
                ' Index 80 is NomeAbreviado.
                Return Schema.Columns(80)
            End Get
        End Property

        Public Shared ReadOnly Property NumIDAngolaColumn() As TableSchema.TableColumn
            Get
                ' Lands on NumIDAngola.
                Return Schema.Columns(81)
            End Get
        End Property

        Public Shared ReadOnly Property Residencia2Column() As TableSchema.TableColumn
            Get
                ' Lands on Residencia2, the 250-character column, not on RESIDENCIA.
                Return Schema.Columns(82)
            End Get
        End Property

        Public Shared ReadOnly Property NumIDAngolaPaiColumn() As TableSchema.TableColumn
            Get
                ' Lands on NumIDAngolaPai.
                Return Schema.Columns(83)
            End Get
        End Property

        Public Shared ReadOnly Property NumIDAngolaMaeColumn() As TableSchema.TableColumn
            Get
                ' Lands on NumIDAngolaMae.
                Return Schema.Columns(84)
            End Get
        End Property

        ''' <summary>
        ''' Its definition reports DbType.DateTime with IsNullable True.
        ''' </summary>
        Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
            Get
                ' Index 85 is CreatedOn, the first of the six audit columns.
                Return Schema.Columns(85)
            End Get
        End Property

        Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
            Get
                ' Lands on CreatedBy.
                Return Schema.Columns(86)
            End Get
        End Property

        Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
            Get
                ' Lands on ModifiedOn.
                Return Schema.Columns(87)
            End Get
        End Property

        Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
            Get
                ' Lands on ModifiedBy.
                Return Schema.Columns(88)
            End Get
        End Property

        Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
            Get
                ' Lands on DeletedOn.
                Return Schema.Columns(89)
            End Get
        End Property

        ''' <summary>
        ''' Its definition is the 255-character DeletedBy text column.
        ''' </summary>
        Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
            Get
                ' Last valid index. The collection holds 91 entries, so any index above 90 is out
                ' of range.
                Return Schema.Columns(90)
            End Get
        End Property

#End Region

#Region "Columns Struct"
        ''' <summary>
        ''' Database column names as strings, used by every property getter and setter and suitable
        ''' for the column constructor. Each string must equal the ColumnName given in
        ''' GetTableSchema, including case, for example "Codigo_deficiencia" and "N_BENEF".
        ''' </summary>
        Public Structure Columns
            ''' <summary>
            ''' A Visual Basic structure must declare at least one instance member. This field
            ''' exists for that reason and holds no data; every name below is Shared.
            ''' </summary>
            Dim x As Integer
            ''' <summary>
            ''' Upper-case PK, matching the schema, although the member is Pk_IdentAluno.
            ''' </summary>
            Public Shared Pk_IdentAluno As String = "PK_IdentAluno"
            ''' <summary>
            ''' Upper case, as declared at index 1. The Nome getter and setter both pass this
            ''' string.
            ''' </summary>
            Public Shared Nome As String = "NOME"
            ''' <summary>
            ''' Upper case, as declared at index 2.
            ''' </summary>
            Public Shared Pai As String = "PAI"
            ''' <summary>
            ''' Upper case, as declared at index 3.
            ''' </summary>
            Public Shared Mae As String = "MAE"
            ''' <summary>
            ''' Upper case, as declared at index 4, the one-character column.
            ''' </summary>
            Public Shared Sexo As String = "SEXO"
            ''' <summary>
            ''' Used by Nascimento and by every branch of NascimentoHasValue.
            ''' </summary>
            Public Shared Nascimento As String = "NASCIMENTO"
            ''' <summary>
            ''' Upper case, as declared at index 6, and used by Bi and BiHasValue.
            ''' </summary>
            Public Shared Bi As String = "BI"
            ''' <summary>
            ''' Upper case with an underscore, as declared at index 7.
            ''' </summary>
            Public Shared Data_Bi As String = "DATA_BI"
            ''' <summary>
            ''' Upper case, and distinct from the mixed-case Residencia2 entry further down.
            ''' </summary>
            Public Shared Residencia As String = "RESIDENCIA"
            ''' <summary>
            ''' Same spelling as the property TELEFONE1.
            ''' </summary>
            Public Shared TELEFONE1 As String = "TELEFONE1"
            ''' <summary>
            ''' Same spelling as the property TELEFONE2.
            ''' </summary>
            Public Shared TELEFONE2 As String = "TELEFONE2"
            ''' <summary>
            ''' Same spelling as the property TELEFONE3.
            ''' </summary>
            Public Shared TELEFONE3 As String = "TELEFONE3"
            ''' <summary>
            ''' Upper case, while the property is Fax.
            ''' </summary>
            Public Shared Fax As String = "FAX"
            ''' <summary>
            ''' Upper case, while the property is Email.
            ''' </summary>
            Public Shared Email As String = "EMAIL"
            ''' <summary>
            ''' Mixed case, the first such entry after the key.
            ''' </summary>
            Public Shared Deslocado As String = "Deslocado"
            ''' <summary>
            ''' Same spelling as the property Tempo_Percurso.
            ''' </summary>
            Public Shared Tempo_Percurso As String = "Tempo_Percurso"
            ''' <summary>
            ''' Upper case, as declared in the schema.
            ''' </summary>
            Public Shared N_Benef As String = "N_BENEF"
            ''' <summary>
            ''' Upper case, while the property is Fotografia.
            ''' </summary>
            Public Shared Fotografia As String = "FOTOGRAFIA"
            ''' <summary>
            ''' ID in upper case, while the property uses Id.
            ''' </summary>
            Public Shared Id_Servico_Social As String = "ID_Servico_Social"
            ''' <summary>
            ''' ID in upper case, as declared at index 19.
            ''' </summary>
            Public Shared Id_Naturalidade As String = "ID_Naturalidade"
            ''' <summary>
            ''' ID in upper case, as declared at index 20.
            ''' </summary>
            Public Shared Id_Nacionalidade As String = "ID_Nacionalidade"
            ''' <summary>
            ''' ID in upper case, as declared at index 21.
            ''' </summary>
            Public Shared Id_Codigo_Postal As String = "ID_Codigo_Postal"
            ''' <summary>
            ''' Lower-case d, matching the schema's ColumnName, even though the member is
            ''' Codigo_Deficiencia.
            ''' </summary>
            Public Shared Codigo_Deficiencia As String = "Codigo_deficiencia"
            ''' <summary>
            ''' Lower-case t, matching the schema's ColumnName.
            ''' </summary>
            Public Shared Codigo_Transporte As String = "Codigo_transporte"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 24.
            ''' </summary>
            Public Shared Codigo_Nivel_Pai As String = "Codigo_Nivel_Pai"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 25.
            ''' </summary>
            Public Shared Codigo_Nivel_Mae As String = "Codigo_Nivel_Mae"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 26.
            ''' </summary>
            Public Shared Codigo_Socio_Pai As String = "Codigo_Socio_Pai"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 27.
            ''' </summary>
            Public Shared Codigo_Socio_Mae As String = "Codigo_Socio_Mae"
            ''' <summary>
            ''' ID in upper case, as declared at index 28.
            ''' </summary>
            Public Shared Id_Utilizador As String = "ID_Utilizador"
            ''' <summary>
            ''' ID in upper case, as declared at index 29.
            ''' </summary>
            Public Shared Id_Posto As String = "ID_Posto"
            ''' <summary>
            ''' Used by Data_Alt and Data_AltHasValue.
            ''' </summary>
            Public Shared Data_Alt As String = "Data_Alt"
            ''' <summary>
            ''' Used by Hora_Alt and Hora_AltHasValue.
            ''' </summary>
            Public Shared Hora_Alt As String = "Hora_Alt"
            ''' <summary>
            ''' ID in upper case, as declared at index 32.
            ''' </summary>
            Public Shared Id_GrupoCultural As String = "ID_GrupoCultural"
            ''' <summary>
            ''' ID in upper case, and a separate column from ID_Naturalidade.
            ''' </summary>
            Public Shared Id_NaturalidadePais As String = "ID_NaturalidadePais"
            ''' <summary>
            ''' Used by Observ, the 8000-character column.
            ''' </summary>
            Public Shared Observ As String = "Observ"
            ''' <summary>
            ''' Mixed case, unlike the TELEFONE entries.
            ''' </summary>
            Public Shared Telemovel As String = "Telemovel"
            ''' <summary>
            ''' ID in upper case, as declared at index 36.
            ''' </summary>
            Public Shared Id_Arquivo As String = "ID_Arquivo"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 37.
            ''' </summary>
            Public Shared Codigo_Prof_Pai As String = "Codigo_Prof_Pai"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 38.
            ''' </summary>
            Public Shared Codigo_Prof_Mae As String = "Codigo_Prof_Mae"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 39.
            ''' </summary>
            Public Shared Passaporte As String = "Passaporte"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 40.
            ''' </summary>
            Public Shared Cedula As String = "Cedula"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 41.
            ''' </summary>
            Public Shared NElementosAgregado As String = "NElementosAgregado"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 42.
            ''' </summary>
            Public Shared NFiscal As String = "NFiscal"
            ''' <summary>
            ''' Upper-case PAI suffix, the same as in the property name.
            ''' </summary>
            Public Shared NFiscalPAI As String = "NFiscalPAI"
            ''' <summary>
            ''' Upper-case MAE suffix, the same as in the property name.
            ''' </summary>
            Public Shared NFiscalMAE As String = "NFiscalMAE"
            ''' <summary>
            ''' ID in upper case, as declared at index 45.
            ''' </summary>
            Public Shared Id_Nacionalidade_Pai As String = "ID_Nacionalidade_Pai"
            ''' <summary>
            ''' ID in upper case, as declared at index 46.
            ''' </summary>
            Public Shared Id_Nacionalidade_Mae As String = "ID_Nacionalidade_Mae"
            ''' <summary>
            ''' ID in upper case, and distinct from the _Antiga entry below.
            ''' </summary>
            Public Shared Id_Freguesia_Residencia As String = "ID_Freguesia_Residencia"
            ''' <summary>
            ''' ID in upper case, as declared at index 48.
            ''' </summary>
            Public Shared Id_SituacaoEmp_Pai As String = "ID_SituacaoEmp_Pai"
            ''' <summary>
            ''' ID in upper case, as declared at index 49.
            ''' </summary>
            Public Shared Id_SituacaoEmp_Mae As String = "ID_SituacaoEmp_Mae"
            ''' <summary>
            ''' Listed before the Pai entry, in the same order as the schema.
            ''' </summary>
            Public Shared Id_Naturalidade_Mae As String = "ID_Naturalidade_Mae"
            ''' <summary>
            ''' ID in upper case, as declared at index 51.
            ''' </summary>
            Public Shared Id_Naturalidade_Pai As String = "ID_Naturalidade_Pai"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 52.
            ''' </summary>
            Public Shared Falecido_Pai As String = "Falecido_Pai"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 53.
            ''' </summary>
            Public Shared Falecido_Mae As String = "Falecido_Mae"
            ''' <summary>
            ''' Used by the Integer property SubsidioEntidade.
            ''' </summary>
            Public Shared SubsidioEntidade As String = "SubsidioEntidade"
            ''' <summary>
            ''' Used by the String property SubsidioNumero.
            ''' </summary>
            Public Shared SubsidioNumero As String = "SubsidioNumero"
            ''' <summary>
            ''' Upper case, as declared in the schema.
            ''' </summary>
            Public Shared Nib As String = "NIB"
            ''' <summary>
            ''' Upper-case EMAIL prefix with a mixed-case _Pai suffix.
            ''' </summary>
            Public Shared Email_Pai As String = "EMAIL_Pai"
            ''' <summary>
            ''' Upper-case EMAIL prefix with a mixed-case _Mae suffix.
            ''' </summary>
            Public Shared Email_Mae As String = "EMAIL_Mae"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 59.
            ''' </summary>
            Public Shared Telemovel_Pai As String = "Telemovel_Pai"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 60.
            ''' </summary>
            Public Shared Telemovel_Mae As String = "Telemovel_Mae"
            ''' <summary>
            ''' ID in upper case, as declared at index 61.
            ''' </summary>
            Public Shared Id_TipoDocIdent As String = "ID_TipoDocIdent"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 62.
            ''' </summary>
            Public Shared NArquivoMorto As String = "NArquivoMorto"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 63.
            ''' </summary>
            Public Shared OutroDocIdent As String = "OutroDocIdent"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 64.
            ''' </summary>
            Public Shared NumeroProcesso As String = "NumeroProcesso"
            ''' <summary>
            ''' FK in upper case, as with the other FK_ columns below.
            ''' </summary>
            Public Shared Fk_Escola As String = "FK_Escola"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 66.
            ''' </summary>
            Public Shared BoletimVacinasActualizado As String = "BoletimVacinasActualizado"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 67.
            ''' </summary>
            Public Shared DataProximaVacina As String = "DataProximaVacina"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 68.
            ''' </summary>
            Public Shared ValidadeDocIdent As String = "ValidadeDocIdent"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 69.
            ''' </summary>
            Public Shared EntidadeEmpregadoraPai As String = "EntidadeEmpregadoraPai"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 70.
            ''' </summary>
            Public Shared EntidadeEmpregadoraMae As String = "EntidadeEmpregadoraMae"
            ''' <summary>
            ''' Upper case, as declared in the schema.
            ''' </summary>
            Public Shared Iban As String = "IBAN"
            ''' <summary>
            ''' Upper case, as declared in the schema.
            ''' </summary>
            Public Shared Swift_Bic As String = "SWIFT_BIC"
            ''' <summary>
            ''' ID in upper case, and a separate column from ID_Freguesia_Residencia.
            ''' </summary>
            Public Shared Id_Freguesia_Residencia_Antiga As String = "ID_Freguesia_Residencia_Antiga"
            ''' <summary>
            ''' FK in upper case, as declared at index 74.
            ''' </summary>
            Public Shared Fk_Provincia As String = "FK_Provincia"
            ''' <summary>
            ''' FK in upper case, as declared at index 75.
            ''' </summary>
            Public Shared Fk_Municipio As String = "FK_Municipio"
            ''' <summary>
            ''' FK in upper case, as declared at index 76.
            ''' </summary>
            Public Shared Fk_Comuna As String = "FK_Comuna"
            ''' <summary>
            ''' FK in upper case, as declared at index 77.
            ''' </summary>
            Public Shared Fk_ProvinciaResidencia As String = "FK_ProvinciaResidencia"
            ''' <summary>
            ''' FK in upper case, as declared at index 78.
            ''' </summary>
            Public Shared Fk_MunicipioResidencia As String = "FK_MunicipioResidencia"
            ''' <summary>
            ''' FK in upper case, as declared at index 79.
            ''' </summary>
            Public Shared Fk_ComunaResidencia As String = "FK_ComunaResidencia"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 80.
            ''' </summary>
            Public Shared NomeAbreviado As String = "NomeAbreviado"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 81.
            ''' </summary>
            Public Shared NumIDAngola As String = "NumIDAngola"
            ''' <summary>
            ''' Mixed case, and distinct from the upper-case RESIDENCIA entry.
            ''' </summary>
            Public Shared Residencia2 As String = "Residencia2"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 83.
            ''' </summary>
            Public Shared NumIDAngolaPai As String = "NumIDAngolaPai"
            ''' <summary>
            ''' Same spelling as the property, as declared at index 84.
            ''' </summary>
            Public Shared NumIDAngolaMae As String = "NumIDAngolaMae"
            ''' <summary>
            ''' Used by CreatedOn and CreatedOnHasValue.
            ''' </summary>
            Public Shared CreatedOn As String = "CreatedOn"
            ''' <summary>
            ''' Used by the CreatedBy property.
            ''' </summary>
            Public Shared CreatedBy As String = "CreatedBy"
            ''' <summary>
            ''' Used by ModifiedOn and ModifiedOnHasValue.
            ''' </summary>
            Public Shared ModifiedOn As String = "ModifiedOn"
            ''' <summary>
            ''' Used by the ModifiedBy property.
            ''' </summary>
            Public Shared ModifiedBy As String = "ModifiedBy"
            ''' <summary>
            ''' Used by DeletedOn and DeletedOnHasValue.
            ''' </summary>
            Public Shared DeletedOn As String = "DeletedOn"
            ''' <summary>
            ''' Last of the 91 names. Its position matches index 90 in the typed columns.
            ''' </summary>
            Public Shared DeletedBy As String = "DeletedBy"
        End Structure
#End Region

    End Class
End Namespace
