Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
    ''' <summary>
    ''' This is an ActiveRecord class which wraps the D_Configuracao table.
    ''' </summary>
    <Serializable()> _
    Public Class Configuracao
        Inherits ActiveRecord(Of Configuracao)
#Region " .ctors and Default Settings "
        ''' <summary>
        ''' The schema is prepared, then defaults are applied, then the record is marked new. A Save
        ''' on this object therefore inserts.
        ''' </summary>
        Public Sub New()
            ' SetSQLProps is Shared, so this call touches class-level state only. On the first
            ' Configuracao built in the process it runs the full 50-column build in
            ' GetTableSchema. On every later construction, GetTableSchema finds the schema
            ' initialised and returns without creating any column objects.
            SetSQLProps()
            ' InitSetDefaults is the step that the Boolean constructor replaces with an optional
            ' ForceDefaults. Placing it between SetSQLProps and MarkNew means defaults are applied
            ' once the schema is in place and before the record is flagged new.
            InitSetDefaults()
            ' MarkNew sets the flag that Update later clears with IsNew = False. Insert leaves it
            ' set, and that is what makes its Save add a row rather than change one.
            MarkNew()
        End Sub

        ''' <summary>
        ''' If useDatabaseDefaults is False, neither SetDefaults nor ForceDefaults runs, so the
        ''' record starts with no defaults applied. If it is True, ForceDefaults runs instead of the
        ''' SetDefaults call the other constructors make. Both paths end in MarkNew, so a later Save
        ''' inserts.
        ''' </summary>
        Public Sub New(ByVal useDatabaseDefaults As Boolean)
            ' Schema preparation does not depend on useDatabaseDefaults. It runs first on both
            ' branches, so the table description exists whichever branch follows.
            SetSQLProps()
            If useDatabaseDefaults Then
                ' ForceDefaults is reached only from this constructor, and only when the argument
                ' is True. The three other constructors apply defaults through InitSetDefaults and
                ' SetDefaults instead.
                ForceDefaults()
            End If
            ' This constructor never loads a row, so MarkNew runs unconditionally. New
            ' Configuracao(False) and New Configuracao(True) therefore both produce records that a
            ' Save would insert.
            MarkNew()
        End Sub

        ''' <summary>
        ''' Three constructors call this: New(), New(keyID) and New(columnName, columnValue).
        ''' New(useDatabaseDefaults) is the only constructor that bypasses it. A change made here
        ''' therefore reaches three construction paths but not the Boolean one.
        ''' </summary>
        Private Sub InitSetDefaults()
            SetDefaults()
        End Sub

        ''' <summary>
        ''' Loads the row whose primary key equals keyID. The load runs after SetDefaults, so values
        ''' read from the row take precedence over the defaults.
        ''' </summary>
        Public Sub New(ByVal keyID As Object)
            ' keyID is typed Object, so any value can be passed. The key column PK_Configuracao is
            ' declared Int32 in GetTableSchema, so an Integer such as 3 is the kind of value that
            ' matches a stored key.
            SetSQLProps()
            InitSetDefaults()
            ' Unlike the two constructors above, this one does not call MarkNew. Whether the
            ' loaded object counts as new is left to LoadByKey.
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads by a single column. columnName should be one of the Columns strings, with the
        ''' database's spelling, for example "SMTP" rather than "Smtp".
        ''' </summary>
        Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
            ' Every constructor starts with the same schema call. A caller may therefore pass
            ' Configuracao.Columns.Fk_Escola as columnName without first reading Schema.
            SetSQLProps()
            InitSetDefaults()
            ' columnName goes to LoadByParam unchanged. Passing a Columns field such as
            ' Columns.Fk_Escola, which holds "FK_Escola", keeps the name identical to the
            ' ColumnName set in GetTableSchema. A hand-typed "Fk_Escola" would differ from it in
            ' letter case.
            LoadByParam(columnName, columnValue)
        End Sub


        ''' <summary>
        ''' Every constructor calls this first, so the table description exists before defaults are
        ''' applied or a row is loaded. Repeat calls cost little because GetTableSchema returns
        ''' early once initialised.
        ''' </summary>
        Protected Shared Sub SetSQLProps()
            ' SetSQLProps wraps GetTableSchema, so the constructors and the Schema property share
            ' one protected entry point. That entry point leaves an already-initialised
            ' description alone.
            GetTableSchema()
        End Sub

#End Region

#Region " Schema and Query Accessor  "
        ''' <summary>
        ''' Reading Schema initialises it on first use. Shared members such as CreateQuery and the
        ''' typed column properties therefore work before any instance has been constructed.
        ''' </summary>
        Public Shared ReadOnly Property Schema() As TableSchema.Table
            Get
                ' This test looks at BaseSchema directly rather than at IsSchemaInitialized. Once
                ' GetTableSchema has stored the table, reading Schema costs one comparison and
                ' makes no call.
                If BaseSchema Is Nothing Then
                    SetSQLProps()
                End If
                ' The value returned is the table object assigned near the end of GetTableSchema.
                ' CreateQuery and every typed column property read their columns through this
                ' property.
                Return BaseSchema
            End Get
        End Property

        ''' <summary>
        ''' Builds the table description once per process. Later calls do nothing while
        ''' IsSchemaInitialized holds. Each column's name, type, length and nullability tell
        ''' SubSonic how to read and write that column. The column order here also fixes the indexes
        ''' used by the typed column properties.
        ''' </summary>
        Private Shared Sub GetTableSchema()
            ' When the flag already holds, none of the 50 column objects is created, and the
            ' provider registration at the end of the method is not repeated.
            If (Not IsSchemaInitialized) Then
                'Schema declaration
                Dim tblSchema As TableSchema.Table = New TableSchema.Table("D_Configuracao", TableType.Table, DataService.GetInstance("SubSonicProvider"))
                ' The collection starts empty and receives 50 columns, at indexes 0 through 49.
                ' TipoMXPortaria235 is added last, so it is index 49.
                tblSchema.Columns = New TableSchema.TableColumnCollection()
                ' SchemaName records the database schema dbo alongside the table name
                ' D_Configuracao given to the constructor above.
                tblSchema.SchemaName = "dbo"
                'columns
                Dim colvarPk_Configuracao As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' PK_Configuracao becomes index 0, which is the position Pk_ConfiguracaoColumn
                ' reads.
                colvarPk_Configuracao.ColumnName = "PK_Configuracao"
                colvarPk_Configuracao.DataType = DbType.Int32
                ' MaxLength 0 is set on every Int32, Boolean and DateTime column in this method.
                ' Only the nine AnsiString columns carry a non-zero length, either 50 or 255.
                colvarPk_Configuracao.MaxLength = 0
                ' The database assigns the key on insert, which is why Insert never sets it and
                ' Update must supply it.
                colvarPk_Configuracao.AutoIncrement = True
                ' PK_Configuracao is the only column declared with IsNullable False, and the other
                ' 49 columns are nullable. That is why the non-string properties substitute a
                ' value for null and come with HasValue companions, while the string properties
                ' return Nothing.
                colvarPk_Configuracao.IsNullable = False
                ' This is the only column marked as primary key. LoadByKey in the keyID
                ' constructor and the row that Update targets both rest on it.
                colvarPk_Configuracao.IsPrimaryKey = True
                ' IsForeignKey is False on all 50 columns here, so this schema describes no
                ' relation to any other table.
                colvarPk_Configuracao.IsForeignKey = False
                ' IsReadOnly is False on every column, including the auto-increment key. Update
                ' assigns the key through the Pk_Configuracao property before it saves.
                colvarPk_Configuracao.IsReadOnly = False
                ' This is the first Add, so this column is Schema.Columns(0).
                tblSchema.Columns.Add(colvarPk_Configuracao)

                Dim colvarFk_Escola As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 1. The stored spelling FK_Escola differs from the property name
                ' Fk_Escola only in letter case, and Columns.Fk_Escola carries the stored
                ' spelling.
                colvarFk_Escola.ColumnName = "FK_Escola"
                colvarFk_Escola.DataType = DbType.Int32
                colvarFk_Escola.MaxLength = 0
                colvarFk_Escola.AutoIncrement = False
                colvarFk_Escola.IsNullable = True
                colvarFk_Escola.IsPrimaryKey = False
                ' IsForeignKey is False, so the schema declares no relation for FK_Escola. The
                ' column is nullable, and its property substitutes 0 for null.
                colvarFk_Escola.IsForeignKey = False
                colvarFk_Escola.IsReadOnly = False
                ' FK_Escola is the second Add, and Fk_EscolaColumn reads index 1.
                tblSchema.Columns.Add(colvarFk_Escola)

                Dim colvarNumeroNaPautaProcesso As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarNumeroNaPautaProcesso.ColumnName = "NumeroNaPautaProcesso"
                ' This is index 2, the first of the 33 nullable Boolean columns. Each of them can
                ' hold True, False or null, while its property shows only True or False.
                colvarNumeroNaPautaProcesso.DataType = DbType.Boolean
                colvarNumeroNaPautaProcesso.MaxLength = 0
                colvarNumeroNaPautaProcesso.AutoIncrement = False
                colvarNumeroNaPautaProcesso.IsNullable = True
                colvarNumeroNaPautaProcesso.IsPrimaryKey = False
                colvarNumeroNaPautaProcesso.IsForeignKey = False
                colvarNumeroNaPautaProcesso.IsReadOnly = False
                tblSchema.Columns.Add(colvarNumeroNaPautaProcesso)

                Dim colvarTotalFaltasPorAnoLectivo As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 3. Its property follows the same null-as-False rule as
                ' NumeroNaPautaProcesso.
                colvarTotalFaltasPorAnoLectivo.ColumnName = "TotalFaltasPorAnoLectivo"
                colvarTotalFaltasPorAnoLectivo.DataType = DbType.Boolean
                colvarTotalFaltasPorAnoLectivo.MaxLength = 0
                colvarTotalFaltasPorAnoLectivo.AutoIncrement = False
                colvarTotalFaltasPorAnoLectivo.IsNullable = True
                colvarTotalFaltasPorAnoLectivo.IsPrimaryKey = False
                colvarTotalFaltasPorAnoLectivo.IsForeignKey = False
                colvarTotalFaltasPorAnoLectivo.IsReadOnly = False
                tblSchema.Columns.Add(colvarTotalFaltasPorAnoLectivo)

                Dim colvarServidorGestRec As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 4, the first string column. ServidorGestRecColumn reads this
                ' position.
                colvarServidorGestRec.ColumnName = "ServidorGestRec"
                ' AnsiString is a non-Unicode string type. Characters outside the database code
                ' page may not survive a write and read. MaxLength 50 records the column size.
                colvarServidorGestRec.DataType = DbType.AnsiString
                colvarServidorGestRec.MaxLength = 50
                colvarServidorGestRec.AutoIncrement = False
                colvarServidorGestRec.IsNullable = True
                colvarServidorGestRec.IsPrimaryKey = False
                colvarServidorGestRec.IsForeignKey = False
                colvarServidorGestRec.IsReadOnly = False
                tblSchema.Columns.Add(colvarServidorGestRec)

                Dim colvarSmtp As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' The stored name is upper-case "SMTP" while the property is Smtp. The Columns
                ' entry carries the stored spelling.
                colvarSmtp.ColumnName = "SMTP"
                colvarSmtp.DataType = DbType.AnsiString
                colvarSmtp.MaxLength = 50
                colvarSmtp.AutoIncrement = False
                colvarSmtp.IsNullable = True
                colvarSmtp.IsPrimaryKey = False
                colvarSmtp.IsForeignKey = False
                colvarSmtp.IsReadOnly = False
                ' SMTP is added at index 5, which is the position SmtpColumn reads.
                tblSchema.Columns.Add(colvarSmtp)

                Dim colvarLoginSMTP As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 6. Unlike SMTP, this name has mixed case, and the property
                ' LoginSMTP and its Columns field use the same spelling as the database.
                colvarLoginSMTP.ColumnName = "LoginSMTP"
                colvarLoginSMTP.DataType = DbType.AnsiString
                colvarLoginSMTP.MaxLength = 50
                colvarLoginSMTP.AutoIncrement = False
                colvarLoginSMTP.IsNullable = True
                colvarLoginSMTP.IsPrimaryKey = False
                colvarLoginSMTP.IsForeignKey = False
                colvarLoginSMTP.IsReadOnly = False
                tblSchema.Columns.Add(colvarLoginSMTP)

                ' PasswSMTP is declared and accessed like every other AnsiString column. This
                ' class applies no transformation to its value on read or write.
                Dim colvarPasswSMTP As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 7, the position PasswSMTPColumn reads.
                colvarPasswSMTP.ColumnName = "PasswSMTP"
                colvarPasswSMTP.DataType = DbType.AnsiString
                colvarPasswSMTP.MaxLength = 50
                colvarPasswSMTP.AutoIncrement = False
                colvarPasswSMTP.IsNullable = True
                colvarPasswSMTP.IsPrimaryKey = False
                colvarPasswSMTP.IsForeignKey = False
                colvarPasswSMTP.IsReadOnly = False
                tblSchema.Columns.Add(colvarPasswSMTP)

                Dim colvarCreatedOn As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 8, the first of the two DateTime columns. Its getter shows null as
                ' 1 January 1900.
                colvarCreatedOn.ColumnName = "CreatedOn"
                colvarCreatedOn.DataType = DbType.DateTime
                colvarCreatedOn.MaxLength = 0
                colvarCreatedOn.AutoIncrement = False
                colvarCreatedOn.IsNullable = True
                colvarCreatedOn.IsPrimaryKey = False
                colvarCreatedOn.IsForeignKey = False
                colvarCreatedOn.IsReadOnly = False
                ' DefaultSetting holds the SQL Server default expression for CreatedOn as text.
                ' The Insert method below always assigns CreatedOn, so a row created through it
                ' takes the caller's value.
                colvarCreatedOn.DefaultSetting = "(getdate())"
                tblSchema.Columns.Add(colvarCreatedOn)

                Dim colvarCreatedBy As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 9, a nullable string of up to 50 characters that CreatedByColumn
                ' reads.
                colvarCreatedBy.ColumnName = "CreatedBy"
                colvarCreatedBy.DataType = DbType.AnsiString
                colvarCreatedBy.MaxLength = 50
                colvarCreatedBy.AutoIncrement = False
                colvarCreatedBy.IsNullable = True
                colvarCreatedBy.IsPrimaryKey = False
                colvarCreatedBy.IsForeignKey = False
                colvarCreatedBy.IsReadOnly = False
                tblSchema.Columns.Add(colvarCreatedBy)

                Dim colvarModifiedOn As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 10, the second DateTime column. Its getter and HasValue companion
                ' use the same 1900 substitute as CreatedOn.
                colvarModifiedOn.ColumnName = "ModifiedOn"
                colvarModifiedOn.DataType = DbType.DateTime
                colvarModifiedOn.MaxLength = 0
                colvarModifiedOn.AutoIncrement = False
                colvarModifiedOn.IsNullable = True
                colvarModifiedOn.IsPrimaryKey = False
                colvarModifiedOn.IsForeignKey = False
                colvarModifiedOn.IsReadOnly = False
                ' This is the same default expression as CreatedOn. Update assigns ModifiedOn from
                ' its parameter like every other column.
                colvarModifiedOn.DefaultSetting = "(getdate())"
                tblSchema.Columns.Add(colvarModifiedOn)

                Dim colvarModifiedBy As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 11, the position ModifiedByColumn reads.
                colvarModifiedBy.ColumnName = "ModifiedBy"
                colvarModifiedBy.DataType = DbType.AnsiString
                colvarModifiedBy.MaxLength = 50
                colvarModifiedBy.AutoIncrement = False
                colvarModifiedBy.IsNullable = True
                colvarModifiedBy.IsPrimaryKey = False
                colvarModifiedBy.IsForeignKey = False
                colvarModifiedBy.IsReadOnly = False
                tblSchema.Columns.Add(colvarModifiedBy)

                Dim colvarUsaProgramaWinga As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 12. From here to index 18 every column is Boolean.
                colvarUsaProgramaWinga.ColumnName = "UsaProgramaWinga"
                colvarUsaProgramaWinga.DataType = DbType.Boolean
                colvarUsaProgramaWinga.MaxLength = 0
                colvarUsaProgramaWinga.AutoIncrement = False
                colvarUsaProgramaWinga.IsNullable = True
                colvarUsaProgramaWinga.IsPrimaryKey = False
                colvarUsaProgramaWinga.IsForeignKey = False
                colvarUsaProgramaWinga.IsReadOnly = False
                tblSchema.Columns.Add(colvarUsaProgramaWinga)

                Dim colvarUsaProgramaGestRec As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 13. Take care not to confuse it with UsaProgramaGestRecP at index
                ' 14, whose name differs only by the trailing P.
                colvarUsaProgramaGestRec.ColumnName = "UsaProgramaGestRec"
                colvarUsaProgramaGestRec.DataType = DbType.Boolean
                colvarUsaProgramaGestRec.MaxLength = 0
                colvarUsaProgramaGestRec.AutoIncrement = False
                colvarUsaProgramaGestRec.IsNullable = True
                colvarUsaProgramaGestRec.IsPrimaryKey = False
                colvarUsaProgramaGestRec.IsForeignKey = False
                colvarUsaProgramaGestRec.IsReadOnly = False
                tblSchema.Columns.Add(colvarUsaProgramaGestRec)

                Dim colvarUsaProgramaGestRecP As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 14. The two GestRec flags are separate columns, and setting one
                ' never changes the other.
                colvarUsaProgramaGestRecP.ColumnName = "UsaProgramaGestRecP"
                colvarUsaProgramaGestRecP.DataType = DbType.Boolean
                colvarUsaProgramaGestRecP.MaxLength = 0
                colvarUsaProgramaGestRecP.AutoIncrement = False
                colvarUsaProgramaGestRecP.IsNullable = True
                colvarUsaProgramaGestRecP.IsPrimaryKey = False
                colvarUsaProgramaGestRecP.IsForeignKey = False
                colvarUsaProgramaGestRecP.IsReadOnly = False
                tblSchema.Columns.Add(colvarUsaProgramaGestRecP)

                Dim colvarMarcacaoSumariosDiaria As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 15, the position MarcacaoSumariosDiariaColumn reads.
                colvarMarcacaoSumariosDiaria.ColumnName = "MarcacaoSumariosDiaria"
                colvarMarcacaoSumariosDiaria.DataType = DbType.Boolean
                colvarMarcacaoSumariosDiaria.MaxLength = 0
                colvarMarcacaoSumariosDiaria.AutoIncrement = False
                colvarMarcacaoSumariosDiaria.IsNullable = True
                colvarMarcacaoSumariosDiaria.IsPrimaryKey = False
                colvarMarcacaoSumariosDiaria.IsForeignKey = False
                colvarMarcacaoSumariosDiaria.IsReadOnly = False
                tblSchema.Columns.Add(colvarMarcacaoSumariosDiaria)

                Dim colvarSumariosObrigatoriosFaltas As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 16, the position SumariosObrigatoriosFaltasColumn reads.
                colvarSumariosObrigatoriosFaltas.ColumnName = "SumariosObrigatoriosFaltas"
                colvarSumariosObrigatoriosFaltas.DataType = DbType.Boolean
                colvarSumariosObrigatoriosFaltas.MaxLength = 0
                colvarSumariosObrigatoriosFaltas.AutoIncrement = False
                colvarSumariosObrigatoriosFaltas.IsNullable = True
                colvarSumariosObrigatoriosFaltas.IsPrimaryKey = False
                colvarSumariosObrigatoriosFaltas.IsForeignKey = False
                colvarSumariosObrigatoriosFaltas.IsReadOnly = False
                tblSchema.Columns.Add(colvarSumariosObrigatoriosFaltas)

                Dim colvarOrdemNaturalModulos As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 17, the position OrdemNaturalModulosColumn reads.
                colvarOrdemNaturalModulos.ColumnName = "OrdemNaturalModulos"
                colvarOrdemNaturalModulos.DataType = DbType.Boolean
                colvarOrdemNaturalModulos.MaxLength = 0
                colvarOrdemNaturalModulos.AutoIncrement = False
                colvarOrdemNaturalModulos.IsNullable = True
                colvarOrdemNaturalModulos.IsPrimaryKey = False
                colvarOrdemNaturalModulos.IsForeignKey = False
                colvarOrdemNaturalModulos.IsReadOnly = False
                tblSchema.Columns.Add(colvarOrdemNaturalModulos)

                Dim colvarOrdemTurmaPeloNumeroMatricula As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 18, the last of the run of Boolean columns that starts at index
                ' 12.
                colvarOrdemTurmaPeloNumeroMatricula.ColumnName = "OrdemTurmaPeloNumeroMatricula"
                colvarOrdemTurmaPeloNumeroMatricula.DataType = DbType.Boolean
                colvarOrdemTurmaPeloNumeroMatricula.MaxLength = 0
                colvarOrdemTurmaPeloNumeroMatricula.AutoIncrement = False
                colvarOrdemTurmaPeloNumeroMatricula.IsNullable = True
                colvarOrdemTurmaPeloNumeroMatricula.IsPrimaryKey = False
                colvarOrdemTurmaPeloNumeroMatricula.IsForeignKey = False
                colvarOrdemTurmaPeloNumeroMatricula.IsReadOnly = False
                tblSchema.Columns.Add(colvarOrdemTurmaPeloNumeroMatricula)

                Dim colvarEnderecoHTTP As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 19, the first of the two 255-character string columns.
                colvarEnderecoHTTP.ColumnName = "EnderecoHTTP"
                colvarEnderecoHTTP.DataType = DbType.AnsiString
                ' EnderecoHTTP and WebServiceSIGE3 are the only string columns sized 255. All
                ' other string columns are 50.
                colvarEnderecoHTTP.MaxLength = 255
                colvarEnderecoHTTP.AutoIncrement = False
                colvarEnderecoHTTP.IsNullable = True
                colvarEnderecoHTTP.IsPrimaryKey = False
                colvarEnderecoHTTP.IsForeignKey = False
                colvarEnderecoHTTP.IsReadOnly = False
                tblSchema.Columns.Add(colvarEnderecoHTTP)

                Dim colvarMostraEnderecoHTTP As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 20. Nothing in this class ties MostraEnderecoHTTP to the
                ' EnderecoHTTP text at index 19, and either one can be set without the other.
                colvarMostraEnderecoHTTP.ColumnName = "MostraEnderecoHTTP"
                colvarMostraEnderecoHTTP.DataType = DbType.Boolean
                colvarMostraEnderecoHTTP.MaxLength = 0
                colvarMostraEnderecoHTTP.AutoIncrement = False
                colvarMostraEnderecoHTTP.IsNullable = True
                colvarMostraEnderecoHTTP.IsPrimaryKey = False
                colvarMostraEnderecoHTTP.IsForeignKey = False
                colvarMostraEnderecoHTTP.IsReadOnly = False
                tblSchema.Columns.Add(colvarMostraEnderecoHTTP)

                Dim colvarMostraLicencaNosRelatorios As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 21, the position MostraLicencaNosRelatoriosColumn reads.
                colvarMostraLicencaNosRelatorios.ColumnName = "MostraLicencaNosRelatorios"
                colvarMostraLicencaNosRelatorios.DataType = DbType.Boolean
                colvarMostraLicencaNosRelatorios.MaxLength = 0
                colvarMostraLicencaNosRelatorios.AutoIncrement = False
                colvarMostraLicencaNosRelatorios.IsNullable = True
                colvarMostraLicencaNosRelatorios.IsPrimaryKey = False
                colvarMostraLicencaNosRelatorios.IsForeignKey = False
                colvarMostraLicencaNosRelatorios.IsReadOnly = False
                tblSchema.Columns.Add(colvarMostraLicencaNosRelatorios)

                Dim colvarProfessorPodeApagarSumario As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 22, the position ProfessorPodeApagarSumarioColumn reads.
                colvarProfessorPodeApagarSumario.ColumnName = "ProfessorPodeApagarSumario"
                colvarProfessorPodeApagarSumario.DataType = DbType.Boolean
                colvarProfessorPodeApagarSumario.MaxLength = 0
                colvarProfessorPodeApagarSumario.AutoIncrement = False
                colvarProfessorPodeApagarSumario.IsNullable = True
                colvarProfessorPodeApagarSumario.IsPrimaryKey = False
                colvarProfessorPodeApagarSumario.IsForeignKey = False
                colvarProfessorPodeApagarSumario.IsReadOnly = False
                tblSchema.Columns.Add(colvarProfessorPodeApagarSumario)

                ' This is a nullable Int32 column. Its property reads 0 when the column is null.
                Dim colvarNumMinutosUmTempo As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 23. The properties region and the Columns structure place
                ' TipoMXPortaria235 right after this column, but in this schema TipoMXPortaria235
                ' is added last, at index 49.
                colvarNumMinutosUmTempo.ColumnName = "NumMinutosUmTempo"
                colvarNumMinutosUmTempo.DataType = DbType.Int32
                colvarNumMinutosUmTempo.MaxLength = 0
                colvarNumMinutosUmTempo.AutoIncrement = False
                colvarNumMinutosUmTempo.IsNullable = True
                colvarNumMinutosUmTempo.IsPrimaryKey = False
                colvarNumMinutosUmTempo.IsForeignKey = False
                colvarNumMinutosUmTempo.IsReadOnly = False
                tblSchema.Columns.Add(colvarNumMinutosUmTempo)

                Dim colvarSumariosPorHoraInicioFim As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 24. SumariosPorHoraInicioFimColumn reads this position, even
                ' though the typed column list places it after TipoMXPortaria235Column.
                colvarSumariosPorHoraInicioFim.ColumnName = "SumariosPorHoraInicioFim"
                colvarSumariosPorHoraInicioFim.DataType = DbType.Boolean
                colvarSumariosPorHoraInicioFim.MaxLength = 0
                colvarSumariosPorHoraInicioFim.AutoIncrement = False
                colvarSumariosPorHoraInicioFim.IsNullable = True
                colvarSumariosPorHoraInicioFim.IsPrimaryKey = False
                colvarSumariosPorHoraInicioFim.IsForeignKey = False
                colvarSumariosPorHoraInicioFim.IsReadOnly = False
                tblSchema.Columns.Add(colvarSumariosPorHoraInicioFim)

                Dim colvarOrdemPautasAlfabetica As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 25, the position OrdemPautasAlfabeticaColumn reads.
                colvarOrdemPautasAlfabetica.ColumnName = "OrdemPautasAlfabetica"
                colvarOrdemPautasAlfabetica.DataType = DbType.Boolean
                colvarOrdemPautasAlfabetica.MaxLength = 0
                colvarOrdemPautasAlfabetica.AutoIncrement = False
                colvarOrdemPautasAlfabetica.IsNullable = True
                colvarOrdemPautasAlfabetica.IsPrimaryKey = False
                colvarOrdemPautasAlfabetica.IsForeignKey = False
                colvarOrdemPautasAlfabetica.IsReadOnly = False
                tblSchema.Columns.Add(colvarOrdemPautasAlfabetica)

                Dim colvarNumeroMaximoDiasParaFazerSumario As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 26, one of five nullable Int32 columns. Its property reads null as
                ' 0.
                colvarNumeroMaximoDiasParaFazerSumario.ColumnName = "NumeroMaximoDiasParaFazerSumario"
                colvarNumeroMaximoDiasParaFazerSumario.DataType = DbType.Int32
                colvarNumeroMaximoDiasParaFazerSumario.MaxLength = 0
                colvarNumeroMaximoDiasParaFazerSumario.AutoIncrement = False
                colvarNumeroMaximoDiasParaFazerSumario.IsNullable = True
                colvarNumeroMaximoDiasParaFazerSumario.IsPrimaryKey = False
                colvarNumeroMaximoDiasParaFazerSumario.IsForeignKey = False
                colvarNumeroMaximoDiasParaFazerSumario.IsReadOnly = False
                tblSchema.Columns.Add(colvarNumeroMaximoDiasParaFazerSumario)

                Dim colvarFaltasRecupParaLimiteFaltas As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 27, the position FaltasRecupParaLimiteFaltasColumn reads.
                colvarFaltasRecupParaLimiteFaltas.ColumnName = "FaltasRecupParaLimiteFaltas"
                colvarFaltasRecupParaLimiteFaltas.DataType = DbType.Boolean
                colvarFaltasRecupParaLimiteFaltas.MaxLength = 0
                colvarFaltasRecupParaLimiteFaltas.AutoIncrement = False
                colvarFaltasRecupParaLimiteFaltas.IsNullable = True
                colvarFaltasRecupParaLimiteFaltas.IsPrimaryKey = False
                colvarFaltasRecupParaLimiteFaltas.IsForeignKey = False
                colvarFaltasRecupParaLimiteFaltas.IsReadOnly = False
                tblSchema.Columns.Add(colvarFaltasRecupParaLimiteFaltas)

                Dim colvarUsarGamaIPs As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 28. In the Columns structure the next three fields are
                ' UsaObjetivosDeAvaliacao, NotificacaoLimiteFaltas and AnoCurricular123. They are
                ' not added here, and they come at indexes 48, 47 and 46.
                colvarUsarGamaIPs.ColumnName = "UsarGamaIPs"
                colvarUsarGamaIPs.DataType = DbType.Boolean
                colvarUsarGamaIPs.MaxLength = 0
                colvarUsarGamaIPs.AutoIncrement = False
                colvarUsarGamaIPs.IsNullable = True
                colvarUsarGamaIPs.IsPrimaryKey = False
                colvarUsarGamaIPs.IsForeignKey = False
                colvarUsarGamaIPs.IsReadOnly = False
                tblSchema.Columns.Add(colvarUsarGamaIPs)

                Dim colvarSumariosPeloHorario As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 29, which directly follows UsarGamaIPs in the Add order.
                colvarSumariosPeloHorario.ColumnName = "SumariosPeloHorario"
                colvarSumariosPeloHorario.DataType = DbType.Boolean
                colvarSumariosPeloHorario.MaxLength = 0
                colvarSumariosPeloHorario.AutoIncrement = False
                colvarSumariosPeloHorario.IsNullable = True
                colvarSumariosPeloHorario.IsPrimaryKey = False
                colvarSumariosPeloHorario.IsForeignKey = False
                colvarSumariosPeloHorario.IsReadOnly = False
                tblSchema.Columns.Add(colvarSumariosPeloHorario)

                Dim colvarProfessorPodeApagarFaltas As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 30, the position ProfessorPodeApagarFaltasColumn reads.
                colvarProfessorPodeApagarFaltas.ColumnName = "ProfessorPodeApagarFaltas"
                colvarProfessorPodeApagarFaltas.DataType = DbType.Boolean
                colvarProfessorPodeApagarFaltas.MaxLength = 0
                colvarProfessorPodeApagarFaltas.AutoIncrement = False
                colvarProfessorPodeApagarFaltas.IsNullable = True
                colvarProfessorPodeApagarFaltas.IsPrimaryKey = False
                colvarProfessorPodeApagarFaltas.IsForeignKey = False
                colvarProfessorPodeApagarFaltas.IsReadOnly = False
                tblSchema.Columns.Add(colvarProfessorPodeApagarFaltas)

                Dim colvarPortaSMTP As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 31, the position PortaSMTPColumn reads.
                colvarPortaSMTP.ColumnName = "PortaSMTP"
                ' PortaSMTP is a string column of up to 50 characters, not a number. Any
                ' conversion to a port number happens outside this class and must cope with
                ' Nothing, empty or non-numeric text.
                colvarPortaSMTP.DataType = DbType.AnsiString
                colvarPortaSMTP.MaxLength = 50
                colvarPortaSMTP.AutoIncrement = False
                colvarPortaSMTP.IsNullable = True
                colvarPortaSMTP.IsPrimaryKey = False
                colvarPortaSMTP.IsForeignKey = False
                colvarPortaSMTP.IsReadOnly = False
                tblSchema.Columns.Add(colvarPortaSMTP)

                Dim colvarSMTPEnableSSL As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 32. SMTPEnableSSL, SMTPUseDefaultCredentials and MostraConfigSMTP
                ' follow one another at indexes 32, 33 and 34.
                colvarSMTPEnableSSL.ColumnName = "SMTPEnableSSL"
                colvarSMTPEnableSSL.DataType = DbType.Boolean
                colvarSMTPEnableSSL.MaxLength = 0
                colvarSMTPEnableSSL.AutoIncrement = False
                colvarSMTPEnableSSL.IsNullable = True
                colvarSMTPEnableSSL.IsPrimaryKey = False
                colvarSMTPEnableSSL.IsForeignKey = False
                colvarSMTPEnableSSL.IsReadOnly = False
                tblSchema.Columns.Add(colvarSMTPEnableSSL)

                Dim colvarSMTPUseDefaultCredentials As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 33. Like the other Boolean flags, its property reads null as
                ' False.
                colvarSMTPUseDefaultCredentials.ColumnName = "SMTPUseDefaultCredentials"
                colvarSMTPUseDefaultCredentials.DataType = DbType.Boolean
                colvarSMTPUseDefaultCredentials.MaxLength = 0
                colvarSMTPUseDefaultCredentials.AutoIncrement = False
                colvarSMTPUseDefaultCredentials.IsNullable = True
                colvarSMTPUseDefaultCredentials.IsPrimaryKey = False
                colvarSMTPUseDefaultCredentials.IsForeignKey = False
                colvarSMTPUseDefaultCredentials.IsReadOnly = False
                tblSchema.Columns.Add(colvarSMTPUseDefaultCredentials)

                Dim colvarMostraConfigSMTP As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 34, the last of the three SMTP-related Boolean flags.
                colvarMostraConfigSMTP.ColumnName = "MostraConfigSMTP"
                colvarMostraConfigSMTP.DataType = DbType.Boolean
                colvarMostraConfigSMTP.MaxLength = 0
                colvarMostraConfigSMTP.AutoIncrement = False
                colvarMostraConfigSMTP.IsNullable = True
                colvarMostraConfigSMTP.IsPrimaryKey = False
                colvarMostraConfigSMTP.IsForeignKey = False
                colvarMostraConfigSMTP.IsReadOnly = False
                tblSchema.Columns.Add(colvarMostraConfigSMTP)

                Dim colvarUsaProgramaSIGE2 As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 35. UsaProgramaSIGE3 follows at 36, and the 255-character
                ' WebServiceSIGE3 at 37.
                colvarUsaProgramaSIGE2.ColumnName = "UsaProgramaSIGE2"
                colvarUsaProgramaSIGE2.DataType = DbType.Boolean
                colvarUsaProgramaSIGE2.MaxLength = 0
                colvarUsaProgramaSIGE2.AutoIncrement = False
                colvarUsaProgramaSIGE2.IsNullable = True
                colvarUsaProgramaSIGE2.IsPrimaryKey = False
                colvarUsaProgramaSIGE2.IsForeignKey = False
                colvarUsaProgramaSIGE2.IsReadOnly = False
                tblSchema.Columns.Add(colvarUsaProgramaSIGE2)

                Dim colvarUsaProgramaSIGE3 As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 36, a separate column from UsaProgramaSIGE2 at 35.
                colvarUsaProgramaSIGE3.ColumnName = "UsaProgramaSIGE3"
                colvarUsaProgramaSIGE3.DataType = DbType.Boolean
                colvarUsaProgramaSIGE3.MaxLength = 0
                colvarUsaProgramaSIGE3.AutoIncrement = False
                colvarUsaProgramaSIGE3.IsNullable = True
                colvarUsaProgramaSIGE3.IsPrimaryKey = False
                colvarUsaProgramaSIGE3.IsForeignKey = False
                colvarUsaProgramaSIGE3.IsReadOnly = False
                tblSchema.Columns.Add(colvarUsaProgramaSIGE3)

                Dim colvarWebServiceSIGE3 As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 37, the second and last 255-character string column.
                colvarWebServiceSIGE3.ColumnName = "WebServiceSIGE3"
                colvarWebServiceSIGE3.DataType = DbType.AnsiString
                colvarWebServiceSIGE3.MaxLength = 255
                colvarWebServiceSIGE3.AutoIncrement = False
                colvarWebServiceSIGE3.IsNullable = True
                colvarWebServiceSIGE3.IsPrimaryKey = False
                colvarWebServiceSIGE3.IsForeignKey = False
                colvarWebServiceSIGE3.IsReadOnly = False
                tblSchema.Columns.Add(colvarWebServiceSIGE3)

                Dim colvarDCPodeMexerSumarios As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 38, the position DCPodeMexerSumariosColumn reads.
                colvarDCPodeMexerSumarios.ColumnName = "DCPodeMexerSumarios"
                colvarDCPodeMexerSumarios.DataType = DbType.Boolean
                colvarDCPodeMexerSumarios.MaxLength = 0
                colvarDCPodeMexerSumarios.AutoIncrement = False
                colvarDCPodeMexerSumarios.IsNullable = True
                colvarDCPodeMexerSumarios.IsPrimaryKey = False
                colvarDCPodeMexerSumarios.IsForeignKey = False
                colvarDCPodeMexerSumarios.IsReadOnly = False
                tblSchema.Columns.Add(colvarDCPodeMexerSumarios)

                Dim colvarDTPodeMarcarFaltas As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 39, the position DTPodeMarcarFaltasColumn reads.
                colvarDTPodeMarcarFaltas.ColumnName = "DTPodeMarcarFaltas"
                colvarDTPodeMarcarFaltas.DataType = DbType.Boolean
                colvarDTPodeMarcarFaltas.MaxLength = 0
                colvarDTPodeMarcarFaltas.AutoIncrement = False
                colvarDTPodeMarcarFaltas.IsNullable = True
                colvarDTPodeMarcarFaltas.IsPrimaryKey = False
                colvarDTPodeMarcarFaltas.IsForeignKey = False
                colvarDTPodeMarcarFaltas.IsReadOnly = False
                tblSchema.Columns.Add(colvarDTPodeMarcarFaltas)

                Dim colvarNumeroMaximoMinutosParaFazerSumario As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 40, another of the five nullable Int32 columns. Its property also
                ' reads null as 0.
                colvarNumeroMaximoMinutosParaFazerSumario.ColumnName = "NumeroMaximoMinutosParaFazerSumario"
                colvarNumeroMaximoMinutosParaFazerSumario.DataType = DbType.Int32
                colvarNumeroMaximoMinutosParaFazerSumario.MaxLength = 0
                colvarNumeroMaximoMinutosParaFazerSumario.AutoIncrement = False
                colvarNumeroMaximoMinutosParaFazerSumario.IsNullable = True
                colvarNumeroMaximoMinutosParaFazerSumario.IsPrimaryKey = False
                colvarNumeroMaximoMinutosParaFazerSumario.IsForeignKey = False
                colvarNumeroMaximoMinutosParaFazerSumario.IsReadOnly = False
                tblSchema.Columns.Add(colvarNumeroMaximoMinutosParaFazerSumario)

                Dim colvarDCMexeHabilitacoes As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 41, the position DCMexeHabilitacoesColumn reads.
                colvarDCMexeHabilitacoes.ColumnName = "DCMexeHabilitacoes"
                colvarDCMexeHabilitacoes.DataType = DbType.Boolean
                colvarDCMexeHabilitacoes.MaxLength = 0
                colvarDCMexeHabilitacoes.AutoIncrement = False
                colvarDCMexeHabilitacoes.IsNullable = True
                colvarDCMexeHabilitacoes.IsPrimaryKey = False
                colvarDCMexeHabilitacoes.IsForeignKey = False
                colvarDCMexeHabilitacoes.IsReadOnly = False
                tblSchema.Columns.Add(colvarDCMexeHabilitacoes)

                Dim colvarLimitarSumariosAosTemposModulos As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 42, the position LimitarSumariosAosTemposModulosColumn reads.
                colvarLimitarSumariosAosTemposModulos.ColumnName = "LimitarSumariosAosTemposModulos"
                colvarLimitarSumariosAosTemposModulos.DataType = DbType.Boolean
                colvarLimitarSumariosAosTemposModulos.MaxLength = 0
                colvarLimitarSumariosAosTemposModulos.AutoIncrement = False
                colvarLimitarSumariosAosTemposModulos.IsNullable = True
                colvarLimitarSumariosAosTemposModulos.IsPrimaryKey = False
                colvarLimitarSumariosAosTemposModulos.IsForeignKey = False
                colvarLimitarSumariosAosTemposModulos.IsReadOnly = False
                tblSchema.Columns.Add(colvarLimitarSumariosAosTemposModulos)

                Dim colvarConfigurarTipoSumario As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 43, the position ConfigurarTipoSumarioColumn reads.
                colvarConfigurarTipoSumario.ColumnName = "ConfigurarTipoSumario"
                colvarConfigurarTipoSumario.DataType = DbType.Boolean
                colvarConfigurarTipoSumario.MaxLength = 0
                colvarConfigurarTipoSumario.AutoIncrement = False
                colvarConfigurarTipoSumario.IsNullable = True
                colvarConfigurarTipoSumario.IsPrimaryKey = False
                colvarConfigurarTipoSumario.IsForeignKey = False
                colvarConfigurarTipoSumario.IsReadOnly = False
                tblSchema.Columns.Add(colvarConfigurarTipoSumario)

                Dim colvarDTPodeApagarFaltas As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 44, the position DTPodeApagarFaltasColumn reads.
                colvarDTPodeApagarFaltas.ColumnName = "DTPodeApagarFaltas"
                colvarDTPodeApagarFaltas.DataType = DbType.Boolean
                colvarDTPodeApagarFaltas.MaxLength = 0
                colvarDTPodeApagarFaltas.AutoIncrement = False
                colvarDTPodeApagarFaltas.IsNullable = True
                colvarDTPodeApagarFaltas.IsPrimaryKey = False
                colvarDTPodeApagarFaltas.IsForeignKey = False
                colvarDTPodeApagarFaltas.IsReadOnly = False
                tblSchema.Columns.Add(colvarDTPodeApagarFaltas)

                Dim colvarProfessorPodeMudarModuloSumario As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 45. Insert and Update assign their columns in this Add order, from
                ' FK_Escola at index 1 through this column.
                colvarProfessorPodeMudarModuloSumario.ColumnName = "ProfessorPodeMudarModuloSumario"
                colvarProfessorPodeMudarModuloSumario.DataType = DbType.Boolean
                colvarProfessorPodeMudarModuloSumario.MaxLength = 0
                colvarProfessorPodeMudarModuloSumario.AutoIncrement = False
                colvarProfessorPodeMudarModuloSumario.IsNullable = True
                colvarProfessorPodeMudarModuloSumario.IsPrimaryKey = False
                colvarProfessorPodeMudarModuloSumario.IsForeignKey = False
                colvarProfessorPodeMudarModuloSumario.IsReadOnly = False
                tblSchema.Columns.Add(colvarProfessorPodeMudarModuloSumario)

                Dim colvarAnoCurricular123 As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 46. The properties region and the Columns structure list
                ' AnoCurricular123 after NotificacaoLimiteFaltas, which is the reverse of their
                ' schema order.
                colvarAnoCurricular123.ColumnName = "AnoCurricular123"
                colvarAnoCurricular123.DataType = DbType.Boolean
                colvarAnoCurricular123.MaxLength = 0
                colvarAnoCurricular123.AutoIncrement = False
                colvarAnoCurricular123.IsNullable = True
                colvarAnoCurricular123.IsPrimaryKey = False
                colvarAnoCurricular123.IsForeignKey = False
                colvarAnoCurricular123.IsReadOnly = False
                tblSchema.Columns.Add(colvarAnoCurricular123)

                Dim colvarNotificacaoLimiteFaltas As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 47, the position NotificacaoLimiteFaltasColumn reads.
                colvarNotificacaoLimiteFaltas.ColumnName = "NotificacaoLimiteFaltas"
                colvarNotificacaoLimiteFaltas.DataType = DbType.Boolean
                colvarNotificacaoLimiteFaltas.MaxLength = 0
                colvarNotificacaoLimiteFaltas.AutoIncrement = False
                colvarNotificacaoLimiteFaltas.IsNullable = True
                colvarNotificacaoLimiteFaltas.IsPrimaryKey = False
                colvarNotificacaoLimiteFaltas.IsForeignKey = False
                colvarNotificacaoLimiteFaltas.IsReadOnly = False
                tblSchema.Columns.Add(colvarNotificacaoLimiteFaltas)

                Dim colvarUsaObjetivosDeAvaliacao As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 48, the position UsaObjetivosDeAvaliacaoColumn reads.
                colvarUsaObjetivosDeAvaliacao.ColumnName = "UsaObjetivosDeAvaliacao"
                colvarUsaObjetivosDeAvaliacao.DataType = DbType.Boolean
                colvarUsaObjetivosDeAvaliacao.MaxLength = 0
                colvarUsaObjetivosDeAvaliacao.AutoIncrement = False
                colvarUsaObjetivosDeAvaliacao.IsNullable = True
                colvarUsaObjetivosDeAvaliacao.IsPrimaryKey = False
                colvarUsaObjetivosDeAvaliacao.IsForeignKey = False
                colvarUsaObjetivosDeAvaliacao.IsReadOnly = False
                tblSchema.Columns.Add(colvarUsaObjetivosDeAvaliacao)

                Dim colvarTipoMXPortaria235 As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is index 49 and the last Add. Appending a new column after it would give
                ' that column index 50 and shift nothing. Inserting one earlier would move this
                ' column to index 50, and TipoMXPortaria235Column would then return a different
                ' column.
                colvarTipoMXPortaria235.ColumnName = "TipoMXPortaria235"
                colvarTipoMXPortaria235.DataType = DbType.Int32
                colvarTipoMXPortaria235.MaxLength = 0
                colvarTipoMXPortaria235.AutoIncrement = False
                colvarTipoMXPortaria235.IsNullable = True
                colvarTipoMXPortaria235.IsPrimaryKey = False
                colvarTipoMXPortaria235.IsForeignKey = False
                colvarTipoMXPortaria235.IsReadOnly = False
                tblSchema.Columns.Add(colvarTipoMXPortaria235)

                ' Schema returns BaseSchema and rebuilds only when it is Nothing. The table is
                ' registered under "D_Configuracao" so queries built from this provider can find
                ' it by name.
                BaseSchema = tblSchema
                'add this schema to the provider
                'so we can query it later
                DataService.Providers("SubSonicProvider").AddSchema("D_Configuracao", tblSchema)
            End If
        End Sub
#End Region

#Region "Query Accessor"
        ''' <summary>
        ''' Each call returns a new Query over this table. Reading Schema first makes sure the table
        ''' is described and registered before the query uses it.
        ''' </summary>
        Public Shared Function CreateQuery() As Query
            Return New Query(Schema)
        End Function
#End Region

#Region " Props "

        ''' <summary>
        ''' The key column is not nullable, so it has no HasValue companion.
        ''' </summary>
        <XmlAttribute("Pk_Configuracao")> _
        Public Property Pk_Configuracao() As Integer
            Get
                ' The key is read as a plain Integer. The five nullable Int32 columns are instead
                ' read as Integer? and unwrapped.
                Return GetColumnValue(Of Integer)(Columns.Pk_Configuracao)
            End Get
            Set
                ' Assigning a key to a record built by New() does not by itself make Save update
                ' that row. Update also clears IsNew after making this assignment.
                SetColumnValue(Columns.Pk_Configuracao, Value)
            End Set
        End Property

        ''' <summary>
        ''' A null FK_Escola reads as 0, so a stored 0 and an empty column look the same through
        ''' this property. Use Fk_EscolaHasValue to tell them apart. The setter always writes an
        ''' Integer, never null.
        ''' </summary>
        <XmlAttribute("Fk_Escola")> _
        Public Property Fk_Escola() As Integer
            Get
                Dim varResult As Integer?
                varResult = GetColumnValue(Of Integer?)(Columns.Fk_Escola)
                ' For example, a stored 12 returns 12 and a null column returns 0. CType runs only
                ' on the non-null branch, so it never has to unwrap an empty value.
                Return If(varResult Is Nothing, 0, CType(varResult, Integer))
            End Get
            Set
                ' Value is a non-nullable Integer. The only way in this class to make FK_Escola
                ' null is Fk_EscolaHasValue = False.
                SetColumnValue(Columns.Fk_Escola, Value)
            End Set
        End Property

        ''' <summary>
        ''' This is the null switch for Fk_Escola. Setting it to False writes null. Setting it to
        ''' True writes 0 only if the column is currently null, and leaves a stored value alone.
        ''' Example: with 7 stored, True keeps 7. Then False stores null, and Fk_Escola reads 0.
        ''' Then True stores 0, and this property reads True. It is XmlIgnore because its state is
        ''' derived from the column itself.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_EscolaHasValue() As Boolean
            Get
                ' The column is read as Integer?, so null is seen before any substitution. The
                ' Fk_Escola getter would already have turned it into 0.
                Return If(GetColumnValue(Of Integer?)(Columns.Fk_Escola).HasValue, True, False)
            End Get
            Set
                ' The current value is read before either branch, but only the True branch uses
                ' it.
                Dim varResult As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Escola)
                If Value = False Then
                    ' Nothing is the value that every HasValue setter in this class passes to
                    ' SetColumnValue to mean null, whatever the column type.
                    SetColumnValue(Columns.Fk_Escola, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    ' This is reached only when Value is True and the column was null. CInt(0)
                    ' makes the stored value an Integer, which matches the column's Int32 type.
                    SetColumnValue(Columns.Fk_Escola, CInt(0))
                End If
            End Set
        End Property

        ''' <summary>
        ''' This is the pattern for every nullable Boolean column: null reads as False. The
        ''' XmlAttribute serialises this substituted value, and the HasValue companions are ignored,
        ''' so an XML round trip turns a null column into a stored False.
        ''' </summary>
        <XmlAttribute("NumeroNaPautaProcesso")> _
        Public Property NumeroNaPautaProcesso() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.NumeroNaPautaProcesso)
                ' For example, a stored True returns True, a stored False returns False and null
                ' returns False. A caller cannot tell the last two apart without
                ' NumeroNaPautaProcessoHasValue.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                ' Any assignment, including False, makes the column non-null. Afterwards
                ' NumeroNaPautaProcessoHasValue reads True.
                SetColumnValue(Columns.NumeroNaPautaProcesso, Value)
            End Set
        End Property

        ''' <summary>
        ''' This is the Boolean counterpart of the null switch. False writes null. True writes False
        ''' only when the column is null, and keeps an existing True or False unchanged.
        ''' </summary>
        <XmlIgnore()> _
        Public Property NumeroNaPautaProcessoHasValue() As Boolean
            Get
                ' The getter returns exactly the HasValue of the Boolean? read, so it is False
                ' only while the column is null.
                Return If(GetColumnValue(Of Boolean?)(Columns.NumeroNaPautaProcesso).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.NumeroNaPautaProcesso)
                If Value = False Then
                    ' For example, with True stored, setting HasValue False stores null and the
                    ' getter then reads False. Setting HasValue True afterwards stores False, so
                    ' the earlier True is not restored.
                    SetColumnValue(Columns.NumeroNaPautaProcesso, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.NumeroNaPautaProcesso, False)
                End If
            End Set
        End Property

        <XmlAttribute("TotalFaltasPorAnoLectivo")> _
        Public Property TotalFaltasPorAnoLectivo() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.TotalFaltasPorAnoLectivo)
                ' This follows the same null-as-False rule as NumeroNaPautaProcesso. Insert and
                ' Update can only write True or False to this column.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.TotalFaltasPorAnoLectivo, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property TotalFaltasPorAnoLectivoHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.TotalFaltasPorAnoLectivo).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.TotalFaltasPorAnoLectivo)
                If Value = False Then
                    SetColumnValue(Columns.TotalFaltasPorAnoLectivo, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    ' When a value is restored to a null column, the value written is False, never
                    ' True.
                    SetColumnValue(Columns.TotalFaltasPorAnoLectivo, False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' String columns have no HasValue companion and no substitution, so a null column reads as
        ''' Nothing. Callers must handle Nothing as well as an empty string.
        ''' </summary>
        <XmlAttribute("ServidorGestRec")> _
        Public Property ServidorGestRec() As String
            Get
                ' GetColumnValue(Of String) is returned as it is. An empty stored string reads as
                ' an empty string, and a null column reads as Nothing.
                Return GetColumnValue(Of String)(Columns.ServidorGestRec)
            End Get
            Set
                SetColumnValue(Columns.ServidorGestRec, Value)
            End Set
        End Property

        <XmlAttribute("Smtp")> _
        Public Property Smtp() As String
            Get
                ' The property reads through Columns.Smtp, whose value is "SMTP". The XmlAttribute
                ' name is "Smtp", so the XML and the database spell the same field with different
                ' case.
                Return GetColumnValue(Of String)(Columns.Smtp)
            End Get
            Set
                SetColumnValue(Columns.Smtp, Value)
            End Set
        End Property

        <XmlAttribute("LoginSMTP")> _
        Public Property LoginSMTP() As String
            Get
                ' Like every string property here, it has no HasValue companion. Nothing is how a
                ' null column shows.
                Return GetColumnValue(Of String)(Columns.LoginSMTP)
            End Get
            Set
                SetColumnValue(Columns.LoginSMTP, Value)
            End Set
        End Property

        <XmlAttribute("PasswSMTP")> _
        Public Property PasswSMTP() As String
            Get
                Return GetColumnValue(Of String)(Columns.PasswSMTP)
            End Get
            Set
                SetColumnValue(Columns.PasswSMTP, Value)
            End Set
        End Property

        ''' <summary>
        ''' A null CreatedOn reads as 1 January 1900, not DateTime.MinValue and not the current
        ''' time. Code that tests for "no date" must compare against that value or use
        ''' CreatedOnHasValue.
        ''' </summary>
        <XmlAttribute("CreatedOn")> _
        Public Property CreatedOn() As DateTime
            Get
                Dim varResult As DateTime?
                varResult = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
                ' For example, a stored date returns itself, and null returns 1 January 1900 at
                ' midnight. A row whose stored date is exactly that moment looks the same, and
                ' only CreatedOnHasValue separates the two cases.
                Return If(varResult Is Nothing, New DateTime(1900, 1, 1), CType(varResult, DateTime))
            End Get
            Set
                ' Value is a non-nullable DateTime, so this setter always makes the column
                ' non-null. Clearing the column takes CreatedOnHasValue = False.
                SetColumnValue(Columns.CreatedOn, Value)
            End Set
        End Property

        ''' <summary>
        ''' Setting this to True on a null column stores the 1 January 1900 date itself. From then
        ''' on the column is non-null, and this property reads True.
        ''' </summary>
        <XmlIgnore()> _
        Public Property CreatedOnHasValue() As Boolean
            Get
                ' The column is read as DateTime?, so null is detected before the getter's 1900
                ' substitute can hide it.
                Return If(GetColumnValue(Of DateTime?)(Columns.CreatedOn).HasValue, True, False)
            End Get
            Set
                Dim varResult As DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
                If Value = False Then
                    SetColumnValue(Columns.CreatedOn, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        <XmlAttribute("CreatedBy")> _
        Public Property CreatedBy() As String
            Get
                Return GetColumnValue(Of String)(Columns.CreatedBy)
            End Get
            Set
                SetColumnValue(Columns.CreatedBy, Value)
            End Set
        End Property

        ''' <summary>
        ''' ModifiedOn follows the same null-as-1900 rule as CreatedOn. Update assigns whatever the
        ''' caller passes here.
        ''' </summary>
        <XmlAttribute("ModifiedOn")> _
        Public Property ModifiedOn() As DateTime
            Get
                Dim varResult As DateTime?
                varResult = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
                ' This uses New DateTime(1900, 1, 1), the same sentinel as CreatedOn, so both
                ' DateTime getters share one value for null.
                Return If(varResult Is Nothing, New DateTime(1900, 1, 1), CType(varResult, DateTime))
            End Get
            Set
                ' Any assigned DateTime, including the 1900 sentinel, makes the column non-null.
                SetColumnValue(Columns.ModifiedOn, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property ModifiedOnHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of DateTime?)(Columns.ModifiedOn).HasValue, True, False)
            End Get
            Set
                Dim varResult As DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
                If Value = False Then
                    SetColumnValue(Columns.ModifiedOn, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    ' This stores the 1900 date itself. Afterwards ModifiedOn reads that date and
                    ' ModifiedOnHasValue reads True, although the getter output did not change.
                    SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        <XmlAttribute("ModifiedBy")> _
        Public Property ModifiedBy() As String
            Get
                Return GetColumnValue(Of String)(Columns.ModifiedBy)
            End Get
            Set
                SetColumnValue(Columns.ModifiedBy, Value)
            End Set
        End Property

        <XmlAttribute("UsaProgramaWinga")> _
        Public Property UsaProgramaWinga() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.UsaProgramaWinga)
                ' Reading this property and writing the result back, as a bound form would, turns
                ' a null column into a stored False.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.UsaProgramaWinga, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property UsaProgramaWingaHasValue() As Boolean
            Get
                ' The result is False only for a null column. A stored False reads True here.
                Return If(GetColumnValue(Of Boolean?)(Columns.UsaProgramaWinga).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.UsaProgramaWinga)
                If Value = False Then
                    SetColumnValue(Columns.UsaProgramaWinga, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.UsaProgramaWinga, False)
                End If
            End Set
        End Property

        <XmlAttribute("UsaProgramaGestRec")> _
        Public Property UsaProgramaGestRec() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.UsaProgramaGestRec)
                ' Null reads as False here. UsaProgramaGestRecP is a separate column with its own
                ' getter.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.UsaProgramaGestRec, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property UsaProgramaGestRecHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.UsaProgramaGestRec).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.UsaProgramaGestRec)
                If Value = False Then
                    SetColumnValue(Columns.UsaProgramaGestRec, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.UsaProgramaGestRec, False)
                End If
            End Set
        End Property

        <XmlAttribute("UsaProgramaGestRecP")> _
        Public Property UsaProgramaGestRecP() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.UsaProgramaGestRecP)
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                ' UsaProgramaGestRecP and UsaProgramaGestRec are separate columns, at indexes 14
                ' and 13, and setting one never touches the other.
                SetColumnValue(Columns.UsaProgramaGestRecP, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property UsaProgramaGestRecPHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.UsaProgramaGestRecP).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.UsaProgramaGestRecP)
                If Value = False Then
                    SetColumnValue(Columns.UsaProgramaGestRecP, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.UsaProgramaGestRecP, False)
                End If
            End Set
        End Property

        <XmlAttribute("MarcacaoSumariosDiaria")> _
        Public Property MarcacaoSumariosDiaria() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.MarcacaoSumariosDiaria)
                ' This is column index 15. Null reads as False, the same as a stored False.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.MarcacaoSumariosDiaria, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property MarcacaoSumariosDiariaHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.MarcacaoSumariosDiaria).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.MarcacaoSumariosDiaria)
                If Value = False Then
                    SetColumnValue(Columns.MarcacaoSumariosDiaria, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    ' False is written only when the column was null, so an existing True survives
                    ' setting HasValue to True.
                    SetColumnValue(Columns.MarcacaoSumariosDiaria, False)
                End If
            End Set
        End Property

        <XmlAttribute("SumariosObrigatoriosFaltas")> _
        Public Property SumariosObrigatoriosFaltas() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.SumariosObrigatoriosFaltas)
                ' This is column index 16. Only SumariosObrigatoriosFaltasHasValue shows whether
                ' the False returned here was stored or substituted.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.SumariosObrigatoriosFaltas, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property SumariosObrigatoriosFaltasHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.SumariosObrigatoriosFaltas).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.SumariosObrigatoriosFaltas)
                If Value = False Then
                    SetColumnValue(Columns.SumariosObrigatoriosFaltas, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.SumariosObrigatoriosFaltas, False)
                End If
            End Set
        End Property

        <XmlAttribute("OrdemNaturalModulos")> _
        Public Property OrdemNaturalModulos() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.OrdemNaturalModulos)
                ' This is column index 17, with the usual null-as-False substitution.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.OrdemNaturalModulos, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property OrdemNaturalModulosHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.OrdemNaturalModulos).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.OrdemNaturalModulos)
                If Value = False Then
                    SetColumnValue(Columns.OrdemNaturalModulos, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.OrdemNaturalModulos, False)
                End If
            End Set
        End Property

        <XmlAttribute("OrdemTurmaPeloNumeroMatricula")> _
        Public Property OrdemTurmaPeloNumeroMatricula() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.OrdemTurmaPeloNumeroMatricula)
                ' This is column index 18, the last of the Boolean run that starts at
                ' UsaProgramaWinga.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.OrdemTurmaPeloNumeroMatricula, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property OrdemTurmaPeloNumeroMatriculaHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.OrdemTurmaPeloNumeroMatricula).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.OrdemTurmaPeloNumeroMatricula)
                If Value = False Then
                    SetColumnValue(Columns.OrdemTurmaPeloNumeroMatricula, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.OrdemTurmaPeloNumeroMatricula, False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' This is a string of up to 255 characters that reads Nothing when null.
        ''' MostraEnderecoHTTP is a separate Boolean column.
        ''' </summary>
        <XmlAttribute("EnderecoHTTP")> _
        Public Property EnderecoHTTP() As String
            Get
                Return GetColumnValue(Of String)(Columns.EnderecoHTTP)
            End Get
            Set
                SetColumnValue(Columns.EnderecoHTTP, Value)
            End Set
        End Property

        <XmlAttribute("MostraEnderecoHTTP")> _
        Public Property MostraEnderecoHTTP() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.MostraEnderecoHTTP)
                ' This is column index 20. Null reads as False whatever EnderecoHTTP holds.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.MostraEnderecoHTTP, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property MostraEnderecoHTTPHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.MostraEnderecoHTTP).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.MostraEnderecoHTTP)
                If Value = False Then
                    SetColumnValue(Columns.MostraEnderecoHTTP, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.MostraEnderecoHTTP, False)
                End If
            End Set
        End Property

        <XmlAttribute("MostraLicencaNosRelatorios")> _
        Public Property MostraLicencaNosRelatorios() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.MostraLicencaNosRelatorios)
                ' This is column index 21. Null reads as False.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.MostraLicencaNosRelatorios, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property MostraLicencaNosRelatoriosHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.MostraLicencaNosRelatorios).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.MostraLicencaNosRelatorios)
                If Value = False Then
                    SetColumnValue(Columns.MostraLicencaNosRelatorios, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.MostraLicencaNosRelatorios, False)
                End If
            End Set
        End Property

        <XmlAttribute("ProfessorPodeApagarSumario")> _
        Public Property ProfessorPodeApagarSumario() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.ProfessorPodeApagarSumario)
                ' This is column index 22. Null reads as False.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.ProfessorPodeApagarSumario, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property ProfessorPodeApagarSumarioHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.ProfessorPodeApagarSumario).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.ProfessorPodeApagarSumario)
                If Value = False Then
                    SetColumnValue(Columns.ProfessorPodeApagarSumario, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.ProfessorPodeApagarSumario, False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' A null NumMinutosUmTempo reads as 0. Use NumMinutosUmTempoHasValue to tell an empty
        ''' column from a stored 0.
        ''' </summary>
        <XmlAttribute("NumMinutosUmTempo")> _
        Public Property NumMinutosUmTempo() As Integer
            Get
                Dim varResult As Integer?
                varResult = GetColumnValue(Of Integer?)(Columns.NumMinutosUmTempo)
                ' For example, a stored 45 returns 45, and null returns 0, just as a stored 0
                ' does.
                Return If(varResult Is Nothing, 0, CType(varResult, Integer))
            End Get
            Set
                ' This class passes any Integer through, including 0 and negative values, and the
                ' column is non-null afterwards.
                SetColumnValue(Columns.NumMinutosUmTempo, Value)
            End Set
        End Property

        ''' <summary>
        ''' True writes 0 only when the column is null. False clears it to null.
        ''' </summary>
        <XmlIgnore()> _
        Public Property NumMinutosUmTempoHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Integer?)(Columns.NumMinutosUmTempo).HasValue, True, False)
            End Get
            Set
                Dim varResult As Integer? = GetColumnValue(Of Integer?)(Columns.NumMinutosUmTempo)
                If Value = False Then
                    SetColumnValue(Columns.NumMinutosUmTempo, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.NumMinutosUmTempo, CInt(0))
                End If
            End Set
        End Property

        ''' <summary>
        ''' TipoMXPortaria235 is the last schema column, at index 49, although its properties sit
        ''' here between NumMinutosUmTempo and SumariosPorHoraInicioFim.
        ''' </summary>
        <XmlAttribute("TipoMXPortaria235")> _
        Public Property TipoMXPortaria235() As Integer
            Get
                Dim varResult As Integer?
                varResult = GetColumnValue(Of Integer?)(Columns.TipoMXPortaria235)
                ' This follows the same pattern as the other nullable Int32 getters: null reads as
                ' 0.
                Return If(varResult Is Nothing, 0, CType(varResult, Integer))
            End Get
            Set
                ' Any Integer makes the column non-null. Only TipoMXPortaria235HasValue = False
                ' clears it.
                SetColumnValue(Columns.TipoMXPortaria235, Value)
            End Set
        End Property

        ''' <summary>
        ''' True writes 0 only when the column is null. False clears it to null.
        ''' </summary>
        <XmlIgnore()> _
        Public Property TipoMXPortaria235HasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Integer?)(Columns.TipoMXPortaria235).HasValue, True, False)
            End Get
            Set
                Dim varResult As Integer? = GetColumnValue(Of Integer?)(Columns.TipoMXPortaria235)
                If Value = False Then
                    SetColumnValue(Columns.TipoMXPortaria235, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.TipoMXPortaria235, CInt(0))
                End If
            End Set
        End Property

        <XmlAttribute("SumariosPorHoraInicioFim")> _
        Public Property SumariosPorHoraInicioFim() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.SumariosPorHoraInicioFim)
                ' This is column index 24. The schema order resumes here after the out-of-place
                ' TipoMXPortaria235 properties.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.SumariosPorHoraInicioFim, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property SumariosPorHoraInicioFimHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.SumariosPorHoraInicioFim).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.SumariosPorHoraInicioFim)
                If Value = False Then
                    SetColumnValue(Columns.SumariosPorHoraInicioFim, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.SumariosPorHoraInicioFim, False)
                End If
            End Set
        End Property

        <XmlAttribute("OrdemPautasAlfabetica")> _
        Public Property OrdemPautasAlfabetica() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.OrdemPautasAlfabetica)
                ' This is column index 25. Null reads as False.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.OrdemPautasAlfabetica, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property OrdemPautasAlfabeticaHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.OrdemPautasAlfabetica).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.OrdemPautasAlfabetica)
                If Value = False Then
                    SetColumnValue(Columns.OrdemPautasAlfabetica, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.OrdemPautasAlfabetica, False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' A null NumeroMaximoDiasParaFazerSumario reads as 0, the same as a stored 0.
        ''' NumeroMaximoDiasParaFazerSumarioHasValue is the only way to tell them apart.
        ''' </summary>
        <XmlAttribute("NumeroMaximoDiasParaFazerSumario")> _
        Public Property NumeroMaximoDiasParaFazerSumario() As Integer
            Get
                Dim varResult As Integer?
                varResult = GetColumnValue(Of Integer?)(Columns.NumeroMaximoDiasParaFazerSumario)
                Return If(varResult Is Nothing, 0, CType(varResult, Integer))
            End Get
            Set
                ' For example, assigning 0 stores 0. NumeroMaximoDiasParaFazerSumarioHasValue then
                ' reads True, even though the getter shows the same 0 it showed for null.
                SetColumnValue(Columns.NumeroMaximoDiasParaFazerSumario, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property NumeroMaximoDiasParaFazerSumarioHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Integer?)(Columns.NumeroMaximoDiasParaFazerSumario).HasValue, True, False)
            End Get
            Set
                Dim varResult As Integer? = GetColumnValue(Of Integer?)(Columns.NumeroMaximoDiasParaFazerSumario)
                If Value = False Then
                    SetColumnValue(Columns.NumeroMaximoDiasParaFazerSumario, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.NumeroMaximoDiasParaFazerSumario, CInt(0))
                End If
            End Set
        End Property

        <XmlAttribute("FaltasRecupParaLimiteFaltas")> _
        Public Property FaltasRecupParaLimiteFaltas() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.FaltasRecupParaLimiteFaltas)
                ' This is column index 27. Null reads as False.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.FaltasRecupParaLimiteFaltas, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property FaltasRecupParaLimiteFaltasHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.FaltasRecupParaLimiteFaltas).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.FaltasRecupParaLimiteFaltas)
                If Value = False Then
                    SetColumnValue(Columns.FaltasRecupParaLimiteFaltas, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.FaltasRecupParaLimiteFaltas, False)
                End If
            End Set
        End Property

        <XmlAttribute("UsarGamaIPs")> _
        Public Property UsarGamaIPs() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.UsarGamaIPs)
                ' This is column index 28. The three properties that follow belong to columns 48,
                ' 47 and 46, not to 29.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.UsarGamaIPs, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property UsarGamaIPsHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.UsarGamaIPs).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.UsarGamaIPs)
                If Value = False Then
                    SetColumnValue(Columns.UsarGamaIPs, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.UsarGamaIPs, False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' UsaObjetivosDeAvaliacao is column index 48, one of the four columns appended after index
        ''' 45, although its properties follow UsarGamaIPs here.
        ''' </summary>
        <XmlAttribute("UsaObjetivosDeAvaliacao")> _
        Public Property UsaObjetivosDeAvaliacao() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.UsaObjetivosDeAvaliacao)
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.UsaObjetivosDeAvaliacao, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property UsaObjetivosDeAvaliacaoHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.UsaObjetivosDeAvaliacao).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.UsaObjetivosDeAvaliacao)
                If Value = False Then
                    SetColumnValue(Columns.UsaObjetivosDeAvaliacao, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.UsaObjetivosDeAvaliacao, False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' NotificacaoLimiteFaltas is column index 47 in the schema.
        ''' </summary>
        <XmlAttribute("NotificacaoLimiteFaltas")> _
        Public Property NotificacaoLimiteFaltas() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.NotificacaoLimiteFaltas)
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.NotificacaoLimiteFaltas, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property NotificacaoLimiteFaltasHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.NotificacaoLimiteFaltas).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.NotificacaoLimiteFaltas)
                If Value = False Then
                    SetColumnValue(Columns.NotificacaoLimiteFaltas, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.NotificacaoLimiteFaltas, False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' AnoCurricular123 is column index 46 in the schema. It comes before
        ''' NotificacaoLimiteFaltas at 47, although this property comes after it here.
        ''' </summary>
        <XmlAttribute("AnoCurricular123")> _
        Public Property AnoCurricular123() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.AnoCurricular123)
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.AnoCurricular123, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property AnoCurricular123HasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.AnoCurricular123).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.AnoCurricular123)
                If Value = False Then
                    SetColumnValue(Columns.AnoCurricular123, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.AnoCurricular123, False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' SumariosPeloHorario returns to the schema order at index 29, after the three
        ''' out-of-order columns above.
        ''' </summary>
        <XmlAttribute("SumariosPeloHorario")> _
        Public Property SumariosPeloHorario() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.SumariosPeloHorario)
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.SumariosPeloHorario, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property SumariosPeloHorarioHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.SumariosPeloHorario).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.SumariosPeloHorario)
                If Value = False Then
                    SetColumnValue(Columns.SumariosPeloHorario, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.SumariosPeloHorario, False)
                End If
            End Set
        End Property

        <XmlAttribute("ProfessorPodeApagarFaltas")> _
        Public Property ProfessorPodeApagarFaltas() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.ProfessorPodeApagarFaltas)
                ' This is column index 30. Null reads as False.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.ProfessorPodeApagarFaltas, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property ProfessorPodeApagarFaltasHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.ProfessorPodeApagarFaltas).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.ProfessorPodeApagarFaltas)
                If Value = False Then
                    SetColumnValue(Columns.ProfessorPodeApagarFaltas, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.ProfessorPodeApagarFaltas, False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' This is a string property with no substitution, so it reads Nothing when the column is
        ''' null.
        ''' </summary>
        <XmlAttribute("PortaSMTP")> _
        Public Property PortaSMTP() As String
            Get
                ' Whatever text the column holds is returned unchanged. For example, "25" comes
                ' back as the string "25", not as a number.
                Return GetColumnValue(Of String)(Columns.PortaSMTP)
            End Get
            Set
                SetColumnValue(Columns.PortaSMTP, Value)
            End Set
        End Property

        <XmlAttribute("SMTPEnableSSL")> _
        Public Property SMTPEnableSSL() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.SMTPEnableSSL)
                ' SMTPEnableSSL and SMTPUseDefaultCredentials both read null as False. A row whose
                ' SMTP flags were never set therefore looks the same as one with both switched
                ' off.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.SMTPEnableSSL, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property SMTPEnableSSLHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.SMTPEnableSSL).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.SMTPEnableSSL)
                If Value = False Then
                    SetColumnValue(Columns.SMTPEnableSSL, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.SMTPEnableSSL, False)
                End If
            End Set
        End Property

        <XmlAttribute("SMTPUseDefaultCredentials")> _
        Public Property SMTPUseDefaultCredentials() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.SMTPUseDefaultCredentials)
                ' This is column index 33. Null reads as False.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.SMTPUseDefaultCredentials, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property SMTPUseDefaultCredentialsHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.SMTPUseDefaultCredentials).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.SMTPUseDefaultCredentials)
                If Value = False Then
                    SetColumnValue(Columns.SMTPUseDefaultCredentials, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.SMTPUseDefaultCredentials, False)
                End If
            End Set
        End Property

        <XmlAttribute("MostraConfigSMTP")> _
        Public Property MostraConfigSMTP() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.MostraConfigSMTP)
                ' This is column index 34. Null reads as False.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.MostraConfigSMTP, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property MostraConfigSMTPHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.MostraConfigSMTP).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.MostraConfigSMTP)
                If Value = False Then
                    SetColumnValue(Columns.MostraConfigSMTP, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.MostraConfigSMTP, False)
                End If
            End Set
        End Property

        <XmlAttribute("UsaProgramaSIGE2")> _
        Public Property UsaProgramaSIGE2() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.UsaProgramaSIGE2)
                ' UsaProgramaSIGE2 and UsaProgramaSIGE3 are separate columns, and this class lets
                ' both be True at once.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.UsaProgramaSIGE2, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property UsaProgramaSIGE2HasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.UsaProgramaSIGE2).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.UsaProgramaSIGE2)
                If Value = False Then
                    SetColumnValue(Columns.UsaProgramaSIGE2, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.UsaProgramaSIGE2, False)
                End If
            End Set
        End Property

        <XmlAttribute("UsaProgramaSIGE3")> _
        Public Property UsaProgramaSIGE3() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.UsaProgramaSIGE3)
                ' This is column index 36. Null reads as False.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.UsaProgramaSIGE3, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property UsaProgramaSIGE3HasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.UsaProgramaSIGE3).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.UsaProgramaSIGE3)
                If Value = False Then
                    SetColumnValue(Columns.UsaProgramaSIGE3, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.UsaProgramaSIGE3, False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' This is a string of up to 255 characters that reads Nothing when null. It is independent
        ''' of the UsaProgramaSIGE3 flag.
        ''' </summary>
        <XmlAttribute("WebServiceSIGE3")> _
        Public Property WebServiceSIGE3() As String
            Get
                Return GetColumnValue(Of String)(Columns.WebServiceSIGE3)
            End Get
            Set
                SetColumnValue(Columns.WebServiceSIGE3, Value)
            End Set
        End Property

        <XmlAttribute("DCPodeMexerSumarios")> _
        Public Property DCPodeMexerSumarios() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.DCPodeMexerSumarios)
                ' This is column index 38. Null reads as False.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.DCPodeMexerSumarios, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property DCPodeMexerSumariosHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.DCPodeMexerSumarios).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.DCPodeMexerSumarios)
                If Value = False Then
                    SetColumnValue(Columns.DCPodeMexerSumarios, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.DCPodeMexerSumarios, False)
                End If
            End Set
        End Property

        <XmlAttribute("DTPodeMarcarFaltas")> _
        Public Property DTPodeMarcarFaltas() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.DTPodeMarcarFaltas)
                ' This is column index 39. Null reads as False.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.DTPodeMarcarFaltas, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property DTPodeMarcarFaltasHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.DTPodeMarcarFaltas).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.DTPodeMarcarFaltas)
                If Value = False Then
                    SetColumnValue(Columns.DTPodeMarcarFaltas, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.DTPodeMarcarFaltas, False)
                End If
            End Set
        End Property

        ''' <summary>
        ''' A null NumeroMaximoMinutosParaFazerSumario reads as 0, the same as a stored 0. Check
        ''' NumeroMaximoMinutosParaFazerSumarioHasValue when the difference matters.
        ''' </summary>
        <XmlAttribute("NumeroMaximoMinutosParaFazerSumario")> _
        Public Property NumeroMaximoMinutosParaFazerSumario() As Integer
            Get
                Dim varResult As Integer?
                varResult = GetColumnValue(Of Integer?)(Columns.NumeroMaximoMinutosParaFazerSumario)
                Return If(varResult Is Nothing, 0, CType(varResult, Integer))
            End Get
            Set
                SetColumnValue(Columns.NumeroMaximoMinutosParaFazerSumario, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property NumeroMaximoMinutosParaFazerSumarioHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Integer?)(Columns.NumeroMaximoMinutosParaFazerSumario).HasValue, True, False)
            End Get
            Set
                Dim varResult As Integer? = GetColumnValue(Of Integer?)(Columns.NumeroMaximoMinutosParaFazerSumario)
                If Value = False Then
                    SetColumnValue(Columns.NumeroMaximoMinutosParaFazerSumario, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    ' CInt(0) is the value restored when the column was null. Through the getter
                    ' it looks the same as the null it replaces, but HasValue now reads True.
                    SetColumnValue(Columns.NumeroMaximoMinutosParaFazerSumario, CInt(0))
                End If
            End Set
        End Property

        <XmlAttribute("DCMexeHabilitacoes")> _
        Public Property DCMexeHabilitacoes() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.DCMexeHabilitacoes)
                ' This is column index 41. Null reads as False.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.DCMexeHabilitacoes, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property DCMexeHabilitacoesHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.DCMexeHabilitacoes).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.DCMexeHabilitacoes)
                If Value = False Then
                    SetColumnValue(Columns.DCMexeHabilitacoes, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.DCMexeHabilitacoes, False)
                End If
            End Set
        End Property

        <XmlAttribute("LimitarSumariosAosTemposModulos")> _
        Public Property LimitarSumariosAosTemposModulos() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.LimitarSumariosAosTemposModulos)
                ' This is column index 42. Null reads as False.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.LimitarSumariosAosTemposModulos, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property LimitarSumariosAosTemposModulosHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.LimitarSumariosAosTemposModulos).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.LimitarSumariosAosTemposModulos)
                If Value = False Then
                    SetColumnValue(Columns.LimitarSumariosAosTemposModulos, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.LimitarSumariosAosTemposModulos, False)
                End If
            End Set
        End Property

        <XmlAttribute("ConfigurarTipoSumario")> _
        Public Property ConfigurarTipoSumario() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.ConfigurarTipoSumario)
                ' This is column index 43. Null reads as False.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.ConfigurarTipoSumario, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property ConfigurarTipoSumarioHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.ConfigurarTipoSumario).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.ConfigurarTipoSumario)
                If Value = False Then
                    SetColumnValue(Columns.ConfigurarTipoSumario, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.ConfigurarTipoSumario, False)
                End If
            End Set
        End Property

        <XmlAttribute("DTPodeApagarFaltas")> _
        Public Property DTPodeApagarFaltas() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.DTPodeApagarFaltas)
                ' This is column index 44. Null reads as False.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.DTPodeApagarFaltas, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property DTPodeApagarFaltasHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.DTPodeApagarFaltas).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.DTPodeApagarFaltas)
                If Value = False Then
                    SetColumnValue(Columns.DTPodeApagarFaltas, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.DTPodeApagarFaltas, False)
                End If
            End Set
        End Property

        <XmlAttribute("ProfessorPodeMudarModuloSumario")> _
        Public Property ProfessorPodeMudarModuloSumario() As Boolean
            Get
                Dim varResult As Boolean?
                varResult = GetColumnValue(Of Boolean?)(Columns.ProfessorPodeMudarModuloSumario)
                ' This is the last property in this region. Its column is index 45 in the schema.
                Return If(varResult Is Nothing, False, CType(varResult, Boolean))
            End Get
            Set
                SetColumnValue(Columns.ProfessorPodeMudarModuloSumario, Value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property ProfessorPodeMudarModuloSumarioHasValue() As Boolean
            Get
                Return If(GetColumnValue(Of Boolean?)(Columns.ProfessorPodeMudarModuloSumario).HasValue, True, False)
            End Get
            Set
                Dim varResult As Boolean? = GetColumnValue(Of Boolean?)(Columns.ProfessorPodeMudarModuloSumario)
                If Value = False Then
                    SetColumnValue(Columns.ProfessorPodeMudarModuloSumario, Nothing)
                ElseIf Value = True And varResult Is Nothing Then
                    SetColumnValue(Columns.ProfessorPodeMudarModuloSumario, False)
                End If
            End Set
        End Property

#End Region

#Region "ObjectDataSource support"

        ''' <summary>
        ''' This is the ObjectDataSource insert method, with one parameter per column except the
        ''' auto-increment key. An ObjectDataSource matches its parameters to these by name, so
        ''' parameter names cannot change without changing the bindings that use them.
        ''' </summary>
        Public Shared Sub Insert(ByVal varFk_Escola As Integer, ByVal varNumeroNaPautaProcesso As Boolean, ByVal varTotalFaltasPorAnoLectivo As Boolean, ByVal varServidorGestRec As String, ByVal varSmtp As String, ByVal varLoginSMTP As String, ByVal varPasswSMTP As String, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String, ByVal varUsaProgramaWinga As Boolean, ByVal varUsaProgramaGestRec As Boolean, ByVal varUsaProgramaGestRecP As Boolean, ByVal varMarcacaoSumariosDiaria As Boolean, ByVal varSumariosObrigatoriosFaltas As Boolean, ByVal varOrdemNaturalModulos As Boolean, ByVal varOrdemTurmaPeloNumeroMatricula As Boolean, ByVal varEnderecoHTTP As String, ByVal varMostraEnderecoHTTP As Boolean, ByVal varMostraLicencaNosRelatorios As Boolean, ByVal varProfessorPodeApagarSumario As Boolean, ByVal varNumMinutosUmTempo As Integer, ByVal varSumariosPorHoraInicioFim As Boolean, ByVal varOrdemPautasAlfabetica As Boolean, ByVal varNumeroMaximoDiasParaFazerSumario As Integer, ByVal varFaltasRecupParaLimiteFaltas As Boolean, ByVal varUsarGamaIPs As Boolean, ByVal varSumariosPeloHorario As Boolean, ByVal varProfessorPodeApagarFaltas As Boolean, ByVal varPortaSMTP As String, ByVal varSMTPEnableSSL As Boolean, ByVal varSMTPUseDefaultCredentials As Boolean, ByVal varMostraConfigSMTP As Boolean, ByVal varUsaProgramaSIGE2 As Boolean, ByVal varUsaProgramaSIGE3 As Boolean, ByVal varWebServiceSIGE3 As String, ByVal varDCPodeMexerSumarios As Boolean, ByVal varDTPodeMarcarFaltas As Boolean, ByVal varNumeroMaximoMinutosParaFazerSumario As Integer, ByVal varDCMexeHabilitacoes As Boolean, ByVal varLimitarSumariosAosTemposModulos As Boolean, ByVal varConfigurarTipoSumario As Boolean, ByVal varDTPodeApagarFaltas As Boolean, ByVal varProfessorPodeMudarModuloSumario As Boolean)
            ' The parameterless constructor applies defaults and marks the record new, so the Save
            ' at the end inserts a row. Pk_Configuracao is left unset because the database assigns
            ' it. Fk_Escola goes through the plain setter, so a value of 0 is assigned as 0, not
            ' as null. None of the Boolean or Integer parameters can carry null, so this method
            ' cannot request null for those columns.
            Dim item As Configuracao = New Configuracao()
            ' Assignments follow the schema's Add order, from FK_Escola at index 1 through
            ' ProfessorPodeMudarModuloSumario at index 45.
            item.Fk_Escola = varFk_Escola
            item.NumeroNaPautaProcesso = varNumeroNaPautaProcesso
            item.TotalFaltasPorAnoLectivo = varTotalFaltasPorAnoLectivo
            ' The nine String parameters are the only ones that can carry Nothing. Passing Nothing
            ' reaches SetColumnValue the same way the HasValue setters clear a column.
            item.ServidorGestRec = varServidorGestRec
            item.Smtp = varSmtp
            item.LoginSMTP = varLoginSMTP
            item.PasswSMTP = varPasswSMTP
            ' A DateTime parameter cannot be null. A Visual Basic caller that passes Nothing here
            ' sends DateTime's default value, 1 January 0001, not the 1 January 1900 value the
            ' CreatedOn getter shows for null.
            item.CreatedOn = varCreatedOn
            item.CreatedBy = varCreatedBy
            ' ModifiedOn also takes the caller's value. This method does not read the clock for
            ' it.
            item.ModifiedOn = varModifiedOn
            item.ModifiedBy = varModifiedBy
            item.UsaProgramaWinga = varUsaProgramaWinga
            item.UsaProgramaGestRec = varUsaProgramaGestRec
            item.UsaProgramaGestRecP = varUsaProgramaGestRecP
            item.MarcacaoSumariosDiaria = varMarcacaoSumariosDiaria
            item.SumariosObrigatoriosFaltas = varSumariosObrigatoriosFaltas
            item.OrdemNaturalModulos = varOrdemNaturalModulos
            item.OrdemTurmaPeloNumeroMatricula = varOrdemTurmaPeloNumeroMatricula
            item.EnderecoHTTP = varEnderecoHTTP
            item.MostraEnderecoHTTP = varMostraEnderecoHTTP
            item.MostraLicencaNosRelatorios = varMostraLicencaNosRelatorios
            item.ProfessorPodeApagarSumario = varProfessorPodeApagarSumario
            ' For example, varNumMinutosUmTempo = 0 stores 0. The new row then has a non-null
            ' NumMinutosUmTempo, even though its getter would show 0 for null as well.
            item.NumMinutosUmTempo = varNumMinutosUmTempo
            item.SumariosPorHoraInicioFim = varSumariosPorHoraInicioFim
            item.OrdemPautasAlfabetica = varOrdemPautasAlfabetica
            item.NumeroMaximoDiasParaFazerSumario = varNumeroMaximoDiasParaFazerSumario
            item.FaltasRecupParaLimiteFaltas = varFaltasRecupParaLimiteFaltas
            item.UsarGamaIPs = varUsarGamaIPs
            item.SumariosPeloHorario = varSumariosPeloHorario
            item.ProfessorPodeApagarFaltas = varProfessorPodeApagarFaltas
            ' The port goes in as text to match the AnsiString column, so an Integer port must
            ' become a String before this call.
            item.PortaSMTP = varPortaSMTP
            item.SMTPEnableSSL = varSMTPEnableSSL
            item.SMTPUseDefaultCredentials = varSMTPUseDefaultCredentials
            item.MostraConfigSMTP = varMostraConfigSMTP
            item.UsaProgramaSIGE2 = varUsaProgramaSIGE2
            item.UsaProgramaSIGE3 = varUsaProgramaSIGE3
            item.WebServiceSIGE3 = varWebServiceSIGE3
            item.DCPodeMexerSumarios = varDCPodeMexerSumarios
            item.DTPodeMarcarFaltas = varDTPodeMarcarFaltas
            item.NumeroMaximoMinutosParaFazerSumario = varNumeroMaximoMinutosParaFazerSumario
            item.DCMexeHabilitacoes = varDCMexeHabilitacoes
            item.LimitarSumariosAosTemposModulos = varLimitarSumariosAosTemposModulos
            item.ConfigurarTipoSumario = varConfigurarTipoSumario
            item.DTPodeApagarFaltas = varDTPodeApagarFaltas
            ' This is the last column assigned. Save runs only after every parameter has been
            ' copied onto the item.
            item.ProfessorPodeMudarModuloSumario = varProfessorPodeMudarModuloSumario
            ' HttpContext.Current is Nothing outside an ASP.NET request, for example in a
            ' background thread or a test. In that case the name comes from the thread's current
            ' principal instead. Either way, the identity is read at the moment of the call and
            ' handed to Save as the acting user's name.
            If System.Web.HttpContext.Current IsNot Nothing Then
                item.Save(System.Web.HttpContext.Current.User.Identity.Name)
            Else
                item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
            End If
        End Sub

        ''' <summary>
        ''' This is the ObjectDataSource update method. It takes the key first, then the same column
        ''' parameters in the same order as Insert. An ObjectDataSource picks its method by
        ''' parameter names, so renaming a parameter breaks any page bound to it.
        ''' </summary>
        Public Shared Sub Update(ByVal varPk_Configuracao As Integer, ByVal varFk_Escola As Integer, ByVal varNumeroNaPautaProcesso As Boolean, ByVal varTotalFaltasPorAnoLectivo As Boolean, ByVal varServidorGestRec As String, ByVal varSmtp As String, ByVal varLoginSMTP As String, ByVal varPasswSMTP As String, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String, ByVal varUsaProgramaWinga As Boolean, ByVal varUsaProgramaGestRec As Boolean, ByVal varUsaProgramaGestRecP As Boolean, ByVal varMarcacaoSumariosDiaria As Boolean, ByVal varSumariosObrigatoriosFaltas As Boolean, ByVal varOrdemNaturalModulos As Boolean, ByVal varOrdemTurmaPeloNumeroMatricula As Boolean, ByVal varEnderecoHTTP As String, ByVal varMostraEnderecoHTTP As Boolean, ByVal varMostraLicencaNosRelatorios As Boolean, ByVal varProfessorPodeApagarSumario As Boolean, ByVal varNumMinutosUmTempo As Integer, ByVal varSumariosPorHoraInicioFim As Boolean, ByVal varOrdemPautasAlfabetica As Boolean, ByVal varNumeroMaximoDiasParaFazerSumario As Integer, ByVal varFaltasRecupParaLimiteFaltas As Boolean, ByVal varUsarGamaIPs As Boolean, ByVal varSumariosPeloHorario As Boolean, ByVal varProfessorPodeApagarFaltas As Boolean, ByVal varPortaSMTP As String, ByVal varSMTPEnableSSL As Boolean, ByVal varSMTPUseDefaultCredentials As Boolean, ByVal varMostraConfigSMTP As Boolean, ByVal varUsaProgramaSIGE2 As Boolean, ByVal varUsaProgramaSIGE3 As Boolean, ByVal varWebServiceSIGE3 As String, ByVal varDCPodeMexerSumarios As Boolean, ByVal varDTPodeMarcarFaltas As Boolean, ByVal varNumeroMaximoMinutosParaFazerSumario As Integer, ByVal varDCMexeHabilitacoes As Boolean, ByVal varLimitarSumariosAosTemposModulos As Boolean, ByVal varConfigurarTipoSumario As Boolean, ByVal varDTPodeApagarFaltas As Boolean, ByVal varProfessorPodeMudarModuloSumario As Boolean)
            ' The parameterless constructor runs SetDefaults and MarkNew here as well. IsNew is
            ' cleared only after all the assignments, just before Save.
            Dim item As Configuracao = New Configuracao()
            ' Pk_Configuracao is the only value that identifies which row is updated. It is the
            ' one column assigned here that Insert never assigns.
            item.Pk_Configuracao = varPk_Configuracao
            item.Fk_Escola = varFk_Escola
            item.NumeroNaPautaProcesso = varNumeroNaPautaProcesso
            item.TotalFaltasPorAnoLectivo = varTotalFaltasPorAnoLectivo
            item.ServidorGestRec = varServidorGestRec
            item.Smtp = varSmtp
            item.LoginSMTP = varLoginSMTP
            item.PasswSMTP = varPasswSMTP
            ' CreatedOn and CreatedBy are assigned from parameters here exactly as in Insert, so
            ' whatever the caller sends replaces the values the object holds.
            item.CreatedOn = varCreatedOn
            item.CreatedBy = varCreatedBy
            item.ModifiedOn = varModifiedOn
            item.ModifiedBy = varModifiedBy
            item.UsaProgramaWinga = varUsaProgramaWinga
            item.UsaProgramaGestRec = varUsaProgramaGestRec
            item.UsaProgramaGestRecP = varUsaProgramaGestRecP
            item.MarcacaoSumariosDiaria = varMarcacaoSumariosDiaria
            item.SumariosObrigatoriosFaltas = varSumariosObrigatoriosFaltas
            item.OrdemNaturalModulos = varOrdemNaturalModulos
            item.OrdemTurmaPeloNumeroMatricula = varOrdemTurmaPeloNumeroMatricula
            item.EnderecoHTTP = varEnderecoHTTP
            item.MostraEnderecoHTTP = varMostraEnderecoHTTP
            item.MostraLicencaNosRelatorios = varMostraLicencaNosRelatorios
            item.ProfessorPodeApagarSumario = varProfessorPodeApagarSumario
            ' Every Integer parameter, this one included, is stored as given. A stored 0 cannot
            ' afterwards be told apart from null through the getter.
            item.NumMinutosUmTempo = varNumMinutosUmTempo
            item.SumariosPorHoraInicioFim = varSumariosPorHoraInicioFim
            item.OrdemPautasAlfabetica = varOrdemPautasAlfabetica
            item.NumeroMaximoDiasParaFazerSumario = varNumeroMaximoDiasParaFazerSumario
            item.FaltasRecupParaLimiteFaltas = varFaltasRecupParaLimiteFaltas
            item.UsarGamaIPs = varUsarGamaIPs
            item.SumariosPeloHorario = varSumariosPeloHorario
            item.ProfessorPodeApagarFaltas = varProfessorPodeApagarFaltas
            item.PortaSMTP = varPortaSMTP
            item.SMTPEnableSSL = varSMTPEnableSSL
            item.SMTPUseDefaultCredentials = varSMTPUseDefaultCredentials
            item.MostraConfigSMTP = varMostraConfigSMTP
            item.UsaProgramaSIGE2 = varUsaProgramaSIGE2
            item.UsaProgramaSIGE3 = varUsaProgramaSIGE3
            item.WebServiceSIGE3 = varWebServiceSIGE3
            item.DCPodeMexerSumarios = varDCPodeMexerSumarios
            item.DTPodeMarcarFaltas = varDTPodeMarcarFaltas
            item.NumeroMaximoMinutosParaFazerSumario = varNumeroMaximoMinutosParaFazerSumario
            item.DCMexeHabilitacoes = varDCMexeHabilitacoes
            item.LimitarSumariosAosTemposModulos = varLimitarSumariosAosTemposModulos
            item.ConfigurarTipoSumario = varConfigurarTipoSumario
            item.DTPodeApagarFaltas = varDTPodeApagarFaltas
            ' This last assignment, ProfessorPodeMudarModuloSumario at index 45, matches the end
            ' of the list in Insert.
            item.ProfessorPodeMudarModuloSumario = varProfessorPodeMudarModuloSumario
            ' The item came from New Configuracao(), which marks it as new. Clearing IsNew makes
            ' Save treat it as an existing row, keyed by Pk_Configuracao, instead of inserting a
            ' second row. The stored row is never read here. The object holds only the values
            ' passed in, including CreatedOn and CreatedBy, so callers must supply the current
            ' stored value for every column they do not mean to change. Every Boolean and Integer
            ' parameter is non-nullable, so this method cannot set any of those columns back to
            ' null.
            item.IsNew = False
            ' This is the same identity rule as Insert: use the web request's user when there is a
            ' request, and the thread principal otherwise.
            If System.Web.HttpContext.Current IsNot Nothing Then
                item.Save(System.Web.HttpContext.Current.User.Identity.Name)
            Else
                item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
            End If
        End Sub

#End Region


#Region " Typed Columns "

        ''' <summary>
        ''' The typed column properties below fetch Schema.Columns by position, not by name.
        ''' Position n is the nth Columns.Add call in GetTableSchema, counting from zero. For
        ''' example, PK_Configuracao is 0, FK_Escola is 1, SMTP is 5 and
        ''' ProfessorPodeMudarModuloSumario is 45. If a column is inserted, removed or moved in
        ''' GetTableSchema, every later index shifts. These properties then hand back a different
        ''' column with no error, so the index list and the Add order must change together.
        ''' </summary>
        Public Shared ReadOnly Property Pk_ConfiguracaoColumn() As TableSchema.TableColumn
            Get
                ' Index 0 is PK_Configuracao, the first Add in GetTableSchema. Reading Schema here
                ' builds the description first if that has not yet happened.
                Return Schema.Columns(0)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
            Get
                ' Index 1 is FK_Escola, a nullable Int32 column with IsForeignKey False.
                Return Schema.Columns(1)
            End Get
        End Property

        Public Shared ReadOnly Property NumeroNaPautaProcessoColumn() As TableSchema.TableColumn
            Get
                ' Index 2 is NumeroNaPautaProcesso, the first nullable Boolean column.
                Return Schema.Columns(2)
            End Get
        End Property

        Public Shared ReadOnly Property TotalFaltasPorAnoLectivoColumn() As TableSchema.TableColumn
            Get
                ' Index 3 is TotalFaltasPorAnoLectivo, a nullable Boolean column.
                Return Schema.Columns(3)
            End Get
        End Property

        Public Shared ReadOnly Property ServidorGestRecColumn() As TableSchema.TableColumn
            Get
                ' Index 4 is ServidorGestRec, an AnsiString column of length 50.
                Return Schema.Columns(4)
            End Get
        End Property

        Public Shared ReadOnly Property SmtpColumn() As TableSchema.TableColumn
            Get
                ' Index 5 is the column stored as "SMTP". The column object carries that spelling,
                ' not "Smtp".
                Return Schema.Columns(5)
            End Get
        End Property

        Public Shared ReadOnly Property LoginSMTPColumn() As TableSchema.TableColumn
            Get
                ' Index 6 is LoginSMTP, an AnsiString column of length 50.
                Return Schema.Columns(6)
            End Get
        End Property

        Public Shared ReadOnly Property PasswSMTPColumn() As TableSchema.TableColumn
            Get
                ' Index 7 is PasswSMTP, an AnsiString column of length 50.
                Return Schema.Columns(7)
            End Get
        End Property

        Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
            Get
                ' Index 8 is CreatedOn, whose column object carries the DefaultSetting
                ' "(getdate())".
                Return Schema.Columns(8)
            End Get
        End Property

        Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
            Get
                ' Index 9 is CreatedBy, an AnsiString column of length 50.
                Return Schema.Columns(9)
            End Get
        End Property

        Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
            Get
                ' Index 10 is ModifiedOn, which carries the same DefaultSetting as CreatedOn.
                Return Schema.Columns(10)
            End Get
        End Property

        Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
            Get
                ' Index 11 is ModifiedBy, an AnsiString column of length 50.
                Return Schema.Columns(11)
            End Get
        End Property

        Public Shared ReadOnly Property UsaProgramaWingaColumn() As TableSchema.TableColumn
            Get
                ' Index 12 is UsaProgramaWinga, the start of a run of seven Boolean columns.
                Return Schema.Columns(12)
            End Get
        End Property

        Public Shared ReadOnly Property UsaProgramaGestRecColumn() As TableSchema.TableColumn
            Get
                ' Index 13 is UsaProgramaGestRec.
                Return Schema.Columns(13)
            End Get
        End Property

        Public Shared ReadOnly Property UsaProgramaGestRecPColumn() As TableSchema.TableColumn
            Get
                ' Index 14 is UsaProgramaGestRecP. Its name differs from index 13 only by the
                ' trailing P.
                Return Schema.Columns(14)
            End Get
        End Property

        Public Shared ReadOnly Property MarcacaoSumariosDiariaColumn() As TableSchema.TableColumn
            Get
                ' Index 15 is MarcacaoSumariosDiaria.
                Return Schema.Columns(15)
            End Get
        End Property

        Public Shared ReadOnly Property SumariosObrigatoriosFaltasColumn() As TableSchema.TableColumn
            Get
                ' Index 16 is SumariosObrigatoriosFaltas.
                Return Schema.Columns(16)
            End Get
        End Property

        Public Shared ReadOnly Property OrdemNaturalModulosColumn() As TableSchema.TableColumn
            Get
                ' Index 17 is OrdemNaturalModulos.
                Return Schema.Columns(17)
            End Get
        End Property

        Public Shared ReadOnly Property OrdemTurmaPeloNumeroMatriculaColumn() As TableSchema.TableColumn
            Get
                ' Index 18 is OrdemTurmaPeloNumeroMatricula, the end of the Boolean run.
                Return Schema.Columns(18)
            End Get
        End Property

        Public Shared ReadOnly Property EnderecoHTTPColumn() As TableSchema.TableColumn
            Get
                ' Index 19 is EnderecoHTTP, an AnsiString column of length 255.
                Return Schema.Columns(19)
            End Get
        End Property

        Public Shared ReadOnly Property MostraEnderecoHTTPColumn() As TableSchema.TableColumn
            Get
                ' Index 20 is MostraEnderecoHTTP, a nullable Boolean column.
                Return Schema.Columns(20)
            End Get
        End Property

        Public Shared ReadOnly Property MostraLicencaNosRelatoriosColumn() As TableSchema.TableColumn
            Get
                ' Index 21 is MostraLicencaNosRelatorios.
                Return Schema.Columns(21)
            End Get
        End Property

        Public Shared ReadOnly Property ProfessorPodeApagarSumarioColumn() As TableSchema.TableColumn
            Get
                ' Index 22 is ProfessorPodeApagarSumario.
                Return Schema.Columns(22)
            End Get
        End Property

        Public Shared ReadOnly Property NumMinutosUmTempoColumn() As TableSchema.TableColumn
            Get
                ' Index 23 is NumMinutosUmTempo, a nullable Int32 column.
                Return Schema.Columns(23)
            End Get
        End Property

        ''' <summary>
        ''' This entry is out of sequence. TipoMXPortaria235 was added last in GetTableSchema, so
        ''' its index is 49, although this property sits between indexes 23 and 24.
        ''' </summary>
        Public Shared ReadOnly Property TipoMXPortaria235Column() As TableSchema.TableColumn
            Get
                Return Schema.Columns(49)
            End Get
        End Property

        Public Shared ReadOnly Property SumariosPorHoraInicioFimColumn() As TableSchema.TableColumn
            Get
                ' Numbering resumes at 24 after the out-of-sequence entry above.
                Return Schema.Columns(24)
            End Get
        End Property

        Public Shared ReadOnly Property OrdemPautasAlfabeticaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(25)
            End Get
        End Property

        Public Shared ReadOnly Property NumeroMaximoDiasParaFazerSumarioColumn() As TableSchema.TableColumn
            Get
                ' Index 26 is NumeroMaximoDiasParaFazerSumario, a nullable Int32 column.
                Return Schema.Columns(26)
            End Get
        End Property

        Public Shared ReadOnly Property FaltasRecupParaLimiteFaltasColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(27)
            End Get
        End Property

        Public Shared ReadOnly Property UsarGamaIPsColumn() As TableSchema.TableColumn
            Get
                ' Index 28 is UsarGamaIPs, the last column before the three out-of-order entries
                ' that follow.
                Return Schema.Columns(28)
            End Get
        End Property

        ''' <summary>
        ''' Index 48 is UsaObjetivosDeAvaliacao, the third of the four columns appended after index
        ''' 45.
        ''' </summary>
        Public Shared ReadOnly Property UsaObjetivosDeAvaliacaoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(48)
            End Get
        End Property

        ''' <summary>
        ''' Index 47 is NotificacaoLimiteFaltas, the second of the four appended columns.
        ''' </summary>
        Public Shared ReadOnly Property NotificacaoLimiteFaltasColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(47)
            End Get
        End Property

        ''' <summary>
        ''' Index 46 is AnoCurricular123, the first column added after
        ''' ProfessorPodeMudarModuloSumario.
        ''' </summary>
        Public Shared ReadOnly Property AnoCurricular123Column() As TableSchema.TableColumn
            Get
                Return Schema.Columns(46)
            End Get
        End Property

        Public Shared ReadOnly Property SumariosPeloHorarioColumn() As TableSchema.TableColumn
            Get
                ' Numbering returns to sequence at 29 after the three appended columns listed
                ' above.
                Return Schema.Columns(29)
            End Get
        End Property

        Public Shared ReadOnly Property ProfessorPodeApagarFaltasColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(30)
            End Get
        End Property

        Public Shared ReadOnly Property PortaSMTPColumn() As TableSchema.TableColumn
            Get
                ' Index 31 is PortaSMTP, an AnsiString column of length 50, not a numeric column.
                Return Schema.Columns(31)
            End Get
        End Property

        Public Shared ReadOnly Property SMTPEnableSSLColumn() As TableSchema.TableColumn
            Get
                ' Index 32 is SMTPEnableSSL, a nullable Boolean column.
                Return Schema.Columns(32)
            End Get
        End Property

        Public Shared ReadOnly Property SMTPUseDefaultCredentialsColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(33)
            End Get
        End Property

        Public Shared ReadOnly Property MostraConfigSMTPColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(34)
            End Get
        End Property

        Public Shared ReadOnly Property UsaProgramaSIGE2Column() As TableSchema.TableColumn
            Get
                ' Index 35 is UsaProgramaSIGE2. UsaProgramaSIGE3 follows at 36.
                Return Schema.Columns(35)
            End Get
        End Property

        Public Shared ReadOnly Property UsaProgramaSIGE3Column() As TableSchema.TableColumn
            Get
                Return Schema.Columns(36)
            End Get
        End Property

        Public Shared ReadOnly Property WebServiceSIGE3Column() As TableSchema.TableColumn
            Get
                ' Index 37 is WebServiceSIGE3, the second AnsiString column of length 255.
                Return Schema.Columns(37)
            End Get
        End Property

        Public Shared ReadOnly Property DCPodeMexerSumariosColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(38)
            End Get
        End Property

        Public Shared ReadOnly Property DTPodeMarcarFaltasColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(39)
            End Get
        End Property

        Public Shared ReadOnly Property NumeroMaximoMinutosParaFazerSumarioColumn() As TableSchema.TableColumn
            Get
                ' Index 40 is NumeroMaximoMinutosParaFazerSumario, a nullable Int32 column.
                Return Schema.Columns(40)
            End Get
        End Property

        Public Shared ReadOnly Property DCMexeHabilitacoesColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(41)
            End Get
        End Property

        Public Shared ReadOnly Property LimitarSumariosAosTemposModulosColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(42)
            End Get
        End Property

        Public Shared ReadOnly Property ConfigurarTipoSumarioColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(43)
            End Get
        End Property

        Public Shared ReadOnly Property DTPodeApagarFaltasColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(44)
            End Get
        End Property

        Public Shared ReadOnly Property ProfessorPodeMudarModuloSumarioColumn() As TableSchema.TableColumn
            Get
                ' Index 45 is the highest index in this list that follows the Add order with no
                ' gap. The remaining indexes, 46 to 49, appear earlier in the list.
                Return Schema.Columns(45)
            End Get
        End Property

#End Region

#Region "Columns Struct"
        ''' <summary>
        ''' These are the column name strings that every property accessor passes to GetColumnValue
        ''' and SetColumnValue. Each value must equal, exactly, the ColumnName set for the same
        ''' column in GetTableSchema. The member name and the stored name differ in three places:
        ''' Pk_Configuracao holds "PK_Configuracao", Fk_Escola holds "FK_Escola" and Smtp holds
        ''' "SMTP". The members are Public Shared fields, not constants, so an assignment to one
        ''' anywhere in the process changes the lookup for every instance.
        ''' </summary>
        Public Structure Columns
            ''' <summary>
            ''' Visual Basic requires a Structure to declare at least one instance member. Every
            ''' other member of Columns is Shared, so this field must stay even though nothing reads
            ''' it.
            ''' </summary>
            Dim x As Integer
            ''' <summary>
            ''' The stored name uses upper-case "PK", and Pk_ConfiguracaoColumn reads the same
            ''' column at index 0.
            ''' </summary>
            Public Shared Pk_Configuracao As String = "PK_Configuracao"
            ''' <summary>
            ''' This holds FK_Escola with upper-case FK. The Fk_Escola getter, its setter and
            ''' Fk_EscolaHasValue all look the column up through this field.
            ''' </summary>
            Public Shared Fk_Escola As String = "FK_Escola"
            Public Shared NumeroNaPautaProcesso As String = "NumeroNaPautaProcesso"
            Public Shared TotalFaltasPorAnoLectivo As String = "TotalFaltasPorAnoLectivo"
            Public Shared ServidorGestRec As String = "ServidorGestRec"
            ''' <summary>
            ''' The stored name is upper-case "SMTP", matching the schema. A lookup with "Smtp"
            ''' would not match it by this string.
            ''' </summary>
            Public Shared Smtp As String = "SMTP"
            ''' <summary>
            ''' This one is mixed case, unlike Smtp above, which holds the all upper-case "SMTP".
            ''' </summary>
            Public Shared LoginSMTP As String = "LoginSMTP"
            Public Shared PasswSMTP As String = "PasswSMTP"
            ''' <summary>
            ''' CreatedOn and ModifiedOn are the names of the only two DateTime columns.
            ''' </summary>
            Public Shared CreatedOn As String = "CreatedOn"
            Public Shared CreatedBy As String = "CreatedBy"
            Public Shared ModifiedOn As String = "ModifiedOn"
            Public Shared ModifiedBy As String = "ModifiedBy"
            Public Shared UsaProgramaWinga As String = "UsaProgramaWinga"
            Public Shared UsaProgramaGestRec As String = "UsaProgramaGestRec"
            Public Shared UsaProgramaGestRecP As String = "UsaProgramaGestRecP"
            Public Shared MarcacaoSumariosDiaria As String = "MarcacaoSumariosDiaria"
            Public Shared SumariosObrigatoriosFaltas As String = "SumariosObrigatoriosFaltas"
            Public Shared OrdemNaturalModulos As String = "OrdemNaturalModulos"
            Public Shared OrdemTurmaPeloNumeroMatricula As String = "OrdemTurmaPeloNumeroMatricula"
            Public Shared EnderecoHTTP As String = "EnderecoHTTP"
            Public Shared MostraEnderecoHTTP As String = "MostraEnderecoHTTP"
            Public Shared MostraLicencaNosRelatorios As String = "MostraLicencaNosRelatorios"
            Public Shared ProfessorPodeApagarSumario As String = "ProfessorPodeApagarSumario"
            ''' <summary>
            ''' NumMinutosUmTempo is followed here by TipoMXPortaria235. That is the field order of
            ''' the properties region, not the schema's Add order.
            ''' </summary>
            Public Shared NumMinutosUmTempo As String = "NumMinutosUmTempo"
            ''' <summary>
            ''' The schema index for this name is 49. Field order in this structure has no effect on
            ''' Schema.Columns positions, which come only from the Add calls.
            ''' </summary>
            Public Shared TipoMXPortaria235 As String = "TipoMXPortaria235"
            Public Shared SumariosPorHoraInicioFim As String = "SumariosPorHoraInicioFim"
            Public Shared OrdemPautasAlfabetica As String = "OrdemPautasAlfabetica"
            Public Shared NumeroMaximoDiasParaFazerSumario As String = "NumeroMaximoDiasParaFazerSumario"
            Public Shared FaltasRecupParaLimiteFaltas As String = "FaltasRecupParaLimiteFaltas"
            Public Shared UsarGamaIPs As String = "UsarGamaIPs"
            ''' <summary>
            ''' UsaObjetivosDeAvaliacao, NotificacaoLimiteFaltas and AnoCurricular123 appear here in
            ''' the reverse of their schema indexes, 48, 47 and 46.
            ''' </summary>
            Public Shared UsaObjetivosDeAvaliacao As String = "UsaObjetivosDeAvaliacao"
            Public Shared NotificacaoLimiteFaltas As String = "NotificacaoLimiteFaltas"
            Public Shared AnoCurricular123 As String = "AnoCurricular123"
            Public Shared SumariosPeloHorario As String = "SumariosPeloHorario"
            Public Shared ProfessorPodeApagarFaltas As String = "ProfessorPodeApagarFaltas"
            ''' <summary>
            ''' PortaSMTP names a string column, which is read and written as text.
            ''' </summary>
            Public Shared PortaSMTP As String = "PortaSMTP"
            Public Shared SMTPEnableSSL As String = "SMTPEnableSSL"
            Public Shared SMTPUseDefaultCredentials As String = "SMTPUseDefaultCredentials"
            Public Shared MostraConfigSMTP As String = "MostraConfigSMTP"
            Public Shared UsaProgramaSIGE2 As String = "UsaProgramaSIGE2"
            Public Shared UsaProgramaSIGE3 As String = "UsaProgramaSIGE3"
            Public Shared WebServiceSIGE3 As String = "WebServiceSIGE3"
            Public Shared DCPodeMexerSumarios As String = "DCPodeMexerSumarios"
            Public Shared DTPodeMarcarFaltas As String = "DTPodeMarcarFaltas"
            Public Shared NumeroMaximoMinutosParaFazerSumario As String = "NumeroMaximoMinutosParaFazerSumario"
            Public Shared DCMexeHabilitacoes As String = "DCMexeHabilitacoes"
            Public Shared LimitarSumariosAosTemposModulos As String = "LimitarSumariosAosTemposModulos"
            Public Shared ConfigurarTipoSumario As String = "ConfigurarTipoSumario"
            Public Shared DTPodeApagarFaltas As String = "DTPodeApagarFaltas"
            ''' <summary>
            ''' This is the last field in the structure. Like every field here, its value matches
            ''' the ColumnName given in GetTableSchema character for character.
            ''' </summary>
            Public Shared ProfessorPodeMudarModuloSumario As String = "ProfessorPodeMudarModuloSumario"
        End Structure

#End Region

    End Class
End Namespace
