Imports System.Xml.Serialization
Imports SubSonic

Namespace DAL

    ''' <summary>
    ''' This is an ActiveRecord class which wraps the P_ProfessorSumarioLog table.
    ''' </summary>
    <Serializable()> _
    Public Class ProfessorSumarioLog
        Inherits ActiveRecord(Of ProfessorSumarioLog)

#Region ".ctors and Default Settings"

        ''' <summary>
        ''' Creates an unsaved record. It builds the schema, applies defaults, then marks the record
        ''' new so Save inserts it. The schema step comes first because the later steps work on its
        ''' columns.
        ''' </summary>
        Public Sub New()
            ' SetSQLProps is Shared, so the table description it produces belongs to the class,
            ' and records made by this constructor and the other three all read the same
            ' BaseSchema.
            SetSQLProps()
            ' The defaults go in before MarkNew, so they are already part of the record's values
            ' when Save later inserts it.
            InitSetDefaults()
            ' Insert keeps this new flag as it is. Update builds its record with this same
            ' constructor and then clears the flag through IsNew = False.
            MarkNew()
        End Sub

        ''' <summary>
        ''' With True the record takes the database defaults through ForceDefaults. With False no
        ''' default step runs at all, unlike the parameterless constructor, which always calls
        ''' SetDefaults. In both cases the record is marked new.
        ''' </summary>
        Public Sub New(ByVal useDatabaseDefaults As Boolean)
            SetSQLProps()
            If useDatabaseDefaults Then
                ForceDefaults()
            End If
            MarkNew()
        End Sub

        ''' <summary>
        ''' This is a private wrapper around the base SetDefaults. Three of the four constructors
        ''' call it; the Boolean constructor is the one that does not.
        ''' </summary>
        Private Sub InitSetDefaults()
            SetDefaults()
        End Sub

        ''' <summary>
        ''' Loads the row whose primary key equals keyID. Defaults are applied before the load.
        ''' Unlike the constructors above, this one does not call MarkNew.
        ''' </summary>
        Public Sub New(ByVal keyID As Object)
            ' Like the other constructors, this one starts with the schema step, because LoadByKey
            ' needs the table description to map the row onto columns.
            SetSQLProps()
            InitSetDefaults()
            ' keyID is declared Object, but the key column is declared Int32 in GetTableSchema. An
            ' Integer, such as one read from Pk_ProfessorSumarioLog, therefore matches the column
            ' type.
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads by matching a single column instead of the key. Pass a value from the Columns
        ''' structure as columnName so the name matches the schema.
        ''' </summary>
        Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
            ' This one also builds the schema and applies defaults before loading, in the same
            ' order as the keyID constructor.
            SetSQLProps()
            InitSetDefaults()
            ' Pass Columns.Fk_Sumario, whose value is FK_Sumario, rather than typing the property
            ' name. The two spellings differ in the case of the prefix.
            LoadByParam(columnName, columnValue)
        End Sub

        ''' <summary>
        ''' Every constructor calls this first, so the shared table schema exists before defaults
        ''' are applied or a row is loaded.
        ''' </summary>
        Protected Shared Sub SetSQLProps()
            ' GetTableSchema is Private, so this Protected Shared sub is the route by which this
            ' class, and any class derived from it, reaches the schema build.
            GetTableSchema()
        End Sub

#End Region

#Region "Schema and Query Accessor"
        ''' <summary>
        ''' Builds the schema on first access if no constructor has run yet. This is what lets
        ''' shared members such as CreateQuery and the column accessors work without an instance.
        ''' </summary>
        Public Shared ReadOnly Property Schema() As TableSchema.Table
            Get
                ' BaseSchema stays Nothing until GetTableSchema has run once, either through a
                ' constructor or through this property.
                If BaseSchema Is Nothing Then
                    ' This is the same SetSQLProps the constructors use. The build and its
                    ' provider registration happen once, whichever path reaches them first.
                    SetSQLProps()
                End If
                ' The column accessors at the end of the class index into the Columns collection
                ' of the table returned here.
                Return BaseSchema
            End Get
        End Property

        ''' <summary>
        ''' Describes every column of P_ProfessorSumarioLog for SubSonic: name, DbType, length,
        ''' nullability and key flags. The order of the Columns.Add calls fixes the indexes used by
        ''' the accessors in the Columns Struct region.
        ''' </summary>
        Private Shared Sub GetTableSchema()
            ' The build runs only while the schema is not yet initialized. Later calls return
            ' without creating a new table description or registering it again.
            If Not IsSchemaInitialized Then
                'Schema declaration
                Dim schemaTable As New TableSchema.Table("P_ProfessorSumarioLog", TableType.Table, DataService.GetInstance("SubSonicProvider"))
                ' A fresh, empty collection is assigned before any column is added. The 31
                ' Columns.Add calls that follow are what fill it.
                schemaTable.Columns = New TableSchema.TableColumnCollection()
                ' This places the table in the dbo schema, so the description refers to
                ' dbo.P_ProfessorSumarioLog and not to a table of the same name in another schema.
                schemaTable.SchemaName = "dbo"
                'columns

                Dim colvarPkProfessorSumarioLog As New TableSchema.TableColumn(schemaTable)
                ' Position 0 in Schema.Columns. Every column added after this one takes the next
                ' index, up to ModifiedBy at 30.
                colvarPkProfessorSumarioLog.ColumnName = "PK_ProfessorSumarioLog"
                ' Int32 matches the Integer type of the Pk_ProfessorSumarioLog property and of the
                ' Update parameter that selects the row.
                colvarPkProfessorSumarioLog.DataType = DbType.Int32
                ' MaxLength 0 is set on the numeric and date columns. Only the AnsiString columns
                ' in this schema get a positive length.
                colvarPkProfessorSumarioLog.MaxLength = 0
                ' The database assigns this value on insert, which is why Insert takes no key
                ' argument.
                colvarPkProfessorSumarioLog.AutoIncrement = True
                colvarPkProfessorSumarioLog.IsNullable = False
                ' This is the only key column. LoadByKey in the keyID constructor and the row
                ' matching in Update both go through it.
                colvarPkProfessorSumarioLog.IsPrimaryKey = True
                colvarPkProfessorSumarioLog.IsForeignKey = False
                ' IsReadOnly is False here as on the other 30 columns, so this flag excludes no
                ' column of the schema from writes.
                colvarPkProfessorSumarioLog.IsReadOnly = False
                schemaTable.Columns.Add(colvarPkProfessorSumarioLog)

                ' FK_Sumario takes index 1 and is the first nullable Integer column, read through
                ' Fk_Sumario and Fk_SumarioHasValue. It has no partner ending in Inicial.
                Dim colvarFkSumario As New TableSchema.TableColumn(schemaTable)
                colvarFkSumario.ColumnName = "FK_Sumario"
                ' This is one of 17 Int32 columns in the schema, counting the key. The others are
                ' 4 DateTime columns and 10 AnsiString columns, 31 in all.
                colvarFkSumario.DataType = DbType.Int32
                colvarFkSumario.MaxLength = 0
                colvarFkSumario.AutoIncrement = False
                ' This and every later column is declared nullable. That is why their Integer and
                ' DateTime properties have HasValue companions that map NULL to 0 or to 1 January
                ' 1900.
                colvarFkSumario.IsNullable = True
                colvarFkSumario.IsPrimaryKey = False
                ' The FK_ columns are declared with IsForeignKey False, so this schema records no
                ' relation to other tables. Here they are plain Int32 values.
                colvarFkSumario.IsForeignKey = False
                colvarFkSumario.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkSumario)

                ' FK_ProfessorInicial takes index 2. The column with the same name minus the
                ' Inicial suffix, FK_Professor, sits 11 places later at index 13.
                Dim colvarFkProfessorInicial As New TableSchema.TableColumn(schemaTable)
                colvarFkProfessorInicial.ColumnName = "FK_ProfessorInicial"
                colvarFkProfessorInicial.DataType = DbType.Int32
                colvarFkProfessorInicial.MaxLength = 0
                colvarFkProfessorInicial.AutoIncrement = False
                colvarFkProfessorInicial.IsNullable = True
                colvarFkProfessorInicial.IsPrimaryKey = False
                colvarFkProfessorInicial.IsForeignKey = False
                colvarFkProfessorInicial.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkProfessorInicial)

                ' DataSumarioInicial takes index 3, and its partner DataSumario takes index 14. It
                ' is the first of the four DateTime columns.
                Dim colvarDataSumarioInicial As New TableSchema.TableColumn(schemaTable)
                colvarDataSumarioInicial.ColumnName = "DataSumarioInicial"
                ' The four DateTime columns are DataSumarioInicial, DataSumario, CreatedOn and
                ' ModifiedOn. Their properties are the ones that map NULL to a fixed date instead
                ' of to 0.
                colvarDataSumarioInicial.DataType = DbType.DateTime
                colvarDataSumarioInicial.MaxLength = 0
                colvarDataSumarioInicial.AutoIncrement = False
                colvarDataSumarioInicial.IsNullable = True
                colvarDataSumarioInicial.IsPrimaryKey = False
                colvarDataSumarioInicial.IsForeignKey = False
                colvarDataSumarioInicial.IsReadOnly = False
                schemaTable.Columns.Add(colvarDataSumarioInicial)

                ' FK_TempoLectivoInicial takes index 4 and pairs with FK_TempoLectivo at index 15,
                ' the same offset of 11.
                Dim colvarFkTempoLectivoInicial As New TableSchema.TableColumn(schemaTable)
                colvarFkTempoLectivoInicial.ColumnName = "FK_TempoLectivoInicial"
                colvarFkTempoLectivoInicial.DataType = DbType.Int32
                colvarFkTempoLectivoInicial.MaxLength = 0
                colvarFkTempoLectivoInicial.AutoIncrement = False
                colvarFkTempoLectivoInicial.IsNullable = True
                colvarFkTempoLectivoInicial.IsPrimaryKey = False
                colvarFkTempoLectivoInicial.IsForeignKey = False
                colvarFkTempoLectivoInicial.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkTempoLectivoInicial)

                ' FK_TurmaInicial takes index 5 and pairs with FK_Turma at index 16.
                Dim colvarFkTurmaInicial As New TableSchema.TableColumn(schemaTable)
                colvarFkTurmaInicial.ColumnName = "FK_TurmaInicial"
                colvarFkTurmaInicial.DataType = DbType.Int32
                colvarFkTurmaInicial.MaxLength = 0
                colvarFkTurmaInicial.AutoIncrement = False
                colvarFkTurmaInicial.IsNullable = True
                colvarFkTurmaInicial.IsPrimaryKey = False
                colvarFkTurmaInicial.IsForeignKey = False
                colvarFkTurmaInicial.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkTurmaInicial)

                ' FK_OfertaTurnoInicial takes index 6 and pairs with FK_OfertaTurno at index 17.
                Dim colvarFkOfertaTurnoInicial As New TableSchema.TableColumn(schemaTable)
                colvarFkOfertaTurnoInicial.ColumnName = "FK_OfertaTurnoInicial"
                colvarFkOfertaTurnoInicial.DataType = DbType.Int32
                colvarFkOfertaTurnoInicial.MaxLength = 0
                colvarFkOfertaTurnoInicial.AutoIncrement = False
                colvarFkOfertaTurnoInicial.IsNullable = True
                colvarFkOfertaTurnoInicial.IsPrimaryKey = False
                colvarFkOfertaTurnoInicial.IsForeignKey = False
                colvarFkOfertaTurnoInicial.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkOfertaTurnoInicial)

                ' FK_DisciplinaInicial takes index 7 and pairs with FK_Disciplina at index 18.
                Dim colvarFkDisciplinaInicial As New TableSchema.TableColumn(schemaTable)
                colvarFkDisciplinaInicial.ColumnName = "FK_DisciplinaInicial"
                colvarFkDisciplinaInicial.DataType = DbType.Int32
                colvarFkDisciplinaInicial.MaxLength = 0
                colvarFkDisciplinaInicial.AutoIncrement = False
                colvarFkDisciplinaInicial.IsNullable = True
                colvarFkDisciplinaInicial.IsPrimaryKey = False
                colvarFkDisciplinaInicial.IsForeignKey = False
                colvarFkDisciplinaInicial.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkDisciplinaInicial)

                ' NumeroSumarioInicial takes index 8 and pairs with NumeroSumario at index 19.
                ' Although it carries no FK_ prefix, it is read and written the same way as the
                ' FK_ integers, with NULL read as 0.
                Dim colvarNumeroSumarioInicial As New TableSchema.TableColumn(schemaTable)
                colvarNumeroSumarioInicial.ColumnName = "NumeroSumarioInicial"
                colvarNumeroSumarioInicial.DataType = DbType.Int32
                colvarNumeroSumarioInicial.MaxLength = 0
                colvarNumeroSumarioInicial.AutoIncrement = False
                colvarNumeroSumarioInicial.IsNullable = True
                colvarNumeroSumarioInicial.IsPrimaryKey = False
                colvarNumeroSumarioInicial.IsForeignKey = False
                colvarNumeroSumarioInicial.IsReadOnly = False
                schemaTable.Columns.Add(colvarNumeroSumarioInicial)

                ' DescricaoInicial takes index 9 and pairs with Descricao at index 20. Both are
                ' declared the same way: AnsiString with Integer.MaxValue as length.
                Dim colvarDescricaoInicial As New TableSchema.TableColumn(schemaTable)
                colvarDescricaoInicial.ColumnName = "DescricaoInicial"
                ' AnsiString is a non-Unicode parameter type, so the text travels in the database
                ' code page.
                colvarDescricaoInicial.DataType = DbType.AnsiString
                ' Integer.MaxValue marks an unbounded text column, unlike the 50- and
                ' 255-character text columns below.
                colvarDescricaoInicial.MaxLength = Integer.MaxValue
                colvarDescricaoInicial.AutoIncrement = False
                colvarDescricaoInicial.IsNullable = True
                colvarDescricaoInicial.IsPrimaryKey = False
                colvarDescricaoInicial.IsForeignKey = False
                colvarDescricaoInicial.IsReadOnly = False
                schemaTable.Columns.Add(colvarDescricaoInicial)

                ' FK_DistribuicaoModuloInicial takes index 10 and pairs with FK_DistribuicaoModulo
                ' at index 21.
                Dim colvarFkDistribuicaoModuloInicial As New TableSchema.TableColumn(schemaTable)
                colvarFkDistribuicaoModuloInicial.ColumnName = "FK_DistribuicaoModuloInicial"
                colvarFkDistribuicaoModuloInicial.DataType = DbType.Int32
                colvarFkDistribuicaoModuloInicial.MaxLength = 0
                colvarFkDistribuicaoModuloInicial.AutoIncrement = False
                colvarFkDistribuicaoModuloInicial.IsNullable = True
                colvarFkDistribuicaoModuloInicial.IsPrimaryKey = False
                colvarFkDistribuicaoModuloInicial.IsForeignKey = False
                colvarFkDistribuicaoModuloInicial.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkDistribuicaoModuloInicial)

                ' HoraInicioInicial takes index 11 and pairs with HoraInicio at index 22. It is
                ' the first of the four time columns held as text.
                Dim colvarHoraInicioInicial As New TableSchema.TableColumn(schemaTable)
                colvarHoraInicioInicial.ColumnName = "HoraInicioInicial"
                colvarHoraInicioInicial.DataType = DbType.AnsiString
                ' Start and end times are kept as text of up to 50 characters, not as DateTime.
                ' This class does no time parsing or range checking on them.
                colvarHoraInicioInicial.MaxLength = 50
                colvarHoraInicioInicial.AutoIncrement = False
                colvarHoraInicioInicial.IsNullable = True
                colvarHoraInicioInicial.IsPrimaryKey = False
                colvarHoraInicioInicial.IsForeignKey = False
                colvarHoraInicioInicial.IsReadOnly = False
                schemaTable.Columns.Add(colvarHoraInicioInicial)

                ' HoraFimInicial takes index 12. It is the last column whose name ends in Inicial,
                ' and it pairs with HoraFim at index 23.
                Dim colvarHoraFimInicial As New TableSchema.TableColumn(schemaTable)
                colvarHoraFimInicial.ColumnName = "HoraFimInicial"
                colvarHoraFimInicial.DataType = DbType.AnsiString
                colvarHoraFimInicial.MaxLength = 50
                colvarHoraFimInicial.AutoIncrement = False
                colvarHoraFimInicial.IsNullable = True
                colvarHoraFimInicial.IsPrimaryKey = False
                colvarHoraFimInicial.IsForeignKey = False
                colvarHoraFimInicial.IsReadOnly = False
                schemaTable.Columns.Add(colvarHoraFimInicial)

                ' FK_Professor opens the second run of 11 columns, which repeats the Inicial run
                ' name for name without the suffix.
                Dim colvarFkProfessor As New TableSchema.TableColumn(schemaTable)
                colvarFkProfessor.ColumnName = "FK_Professor"
                colvarFkProfessor.DataType = DbType.Int32
                colvarFkProfessor.MaxLength = 0
                colvarFkProfessor.AutoIncrement = False
                colvarFkProfessor.IsNullable = True
                colvarFkProfessor.IsPrimaryKey = False
                colvarFkProfessor.IsForeignKey = False
                colvarFkProfessor.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkProfessor)

                ' DataSumario takes index 14, the partner of DataSumarioInicial at index 3.
                Dim colvarDataSumario As New TableSchema.TableColumn(schemaTable)
                colvarDataSumario.ColumnName = "DataSumario"
                colvarDataSumario.DataType = DbType.DateTime
                colvarDataSumario.MaxLength = 0
                colvarDataSumario.AutoIncrement = False
                colvarDataSumario.IsNullable = True
                colvarDataSumario.IsPrimaryKey = False
                colvarDataSumario.IsForeignKey = False
                colvarDataSumario.IsReadOnly = False
                schemaTable.Columns.Add(colvarDataSumario)

                ' FK_TempoLectivo takes index 15, the partner of FK_TempoLectivoInicial at index
                ' 4.
                Dim colvarFkTempoLectivo As New TableSchema.TableColumn(schemaTable)
                colvarFkTempoLectivo.ColumnName = "FK_TempoLectivo"
                colvarFkTempoLectivo.DataType = DbType.Int32
                colvarFkTempoLectivo.MaxLength = 0
                colvarFkTempoLectivo.AutoIncrement = False
                colvarFkTempoLectivo.IsNullable = True
                colvarFkTempoLectivo.IsPrimaryKey = False
                colvarFkTempoLectivo.IsForeignKey = False
                colvarFkTempoLectivo.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkTempoLectivo)

                ' FK_Turma takes index 16, the partner of FK_TurmaInicial at index 5.
                Dim colvarFkTurma As New TableSchema.TableColumn(schemaTable)
                colvarFkTurma.ColumnName = "FK_Turma"
                colvarFkTurma.DataType = DbType.Int32
                colvarFkTurma.MaxLength = 0
                colvarFkTurma.AutoIncrement = False
                colvarFkTurma.IsNullable = True
                colvarFkTurma.IsPrimaryKey = False
                colvarFkTurma.IsForeignKey = False
                colvarFkTurma.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkTurma)

                ' FK_OfertaTurno takes index 17, the partner of FK_OfertaTurnoInicial at index 6.
                Dim colvarFkOfertaTurno As New TableSchema.TableColumn(schemaTable)
                colvarFkOfertaTurno.ColumnName = "FK_OfertaTurno"
                colvarFkOfertaTurno.DataType = DbType.Int32
                colvarFkOfertaTurno.MaxLength = 0
                colvarFkOfertaTurno.AutoIncrement = False
                colvarFkOfertaTurno.IsNullable = True
                colvarFkOfertaTurno.IsPrimaryKey = False
                colvarFkOfertaTurno.IsForeignKey = False
                colvarFkOfertaTurno.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkOfertaTurno)

                ' FK_Disciplina takes index 18, the partner of FK_DisciplinaInicial at index 7.
                Dim colvarFkDisciplina As New TableSchema.TableColumn(schemaTable)
                colvarFkDisciplina.ColumnName = "FK_Disciplina"
                colvarFkDisciplina.DataType = DbType.Int32
                colvarFkDisciplina.MaxLength = 0
                colvarFkDisciplina.AutoIncrement = False
                colvarFkDisciplina.IsNullable = True
                colvarFkDisciplina.IsPrimaryKey = False
                colvarFkDisciplina.IsForeignKey = False
                colvarFkDisciplina.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkDisciplina)

                ' NumeroSumario takes index 19, the partner of NumeroSumarioInicial at index 8.
                Dim colvarNumeroSumario As New TableSchema.TableColumn(schemaTable)
                colvarNumeroSumario.ColumnName = "NumeroSumario"
                colvarNumeroSumario.DataType = DbType.Int32
                colvarNumeroSumario.MaxLength = 0
                colvarNumeroSumario.AutoIncrement = False
                colvarNumeroSumario.IsNullable = True
                colvarNumeroSumario.IsPrimaryKey = False
                colvarNumeroSumario.IsForeignKey = False
                colvarNumeroSumario.IsReadOnly = False
                schemaTable.Columns.Add(colvarNumeroSumario)

                ' Descricao takes index 20, the partner of DescricaoInicial at index 9.
                Dim colvarDescricao As New TableSchema.TableColumn(schemaTable)
                colvarDescricao.ColumnName = "Descricao"
                colvarDescricao.DataType = DbType.AnsiString
                ' This uses the same unbounded length as DescricaoInicial, so neither description
                ' column has a length limit in this schema.
                colvarDescricao.MaxLength = Integer.MaxValue
                colvarDescricao.AutoIncrement = False
                colvarDescricao.IsNullable = True
                colvarDescricao.IsPrimaryKey = False
                colvarDescricao.IsForeignKey = False
                colvarDescricao.IsReadOnly = False
                schemaTable.Columns.Add(colvarDescricao)

                ' FK_DistribuicaoModulo takes index 21, the partner of
                ' FK_DistribuicaoModuloInicial at index 10.
                Dim colvarFkDistribuicaoModulo As New TableSchema.TableColumn(schemaTable)
                colvarFkDistribuicaoModulo.ColumnName = "FK_DistribuicaoModulo"
                colvarFkDistribuicaoModulo.DataType = DbType.Int32
                colvarFkDistribuicaoModulo.MaxLength = 0
                colvarFkDistribuicaoModulo.AutoIncrement = False
                colvarFkDistribuicaoModulo.IsNullable = True
                colvarFkDistribuicaoModulo.IsPrimaryKey = False
                colvarFkDistribuicaoModulo.IsForeignKey = False
                colvarFkDistribuicaoModulo.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkDistribuicaoModulo)

                ' HoraInicio takes index 22, the partner of HoraInicioInicial at index 11.
                Dim colvarHoraInicio As New TableSchema.TableColumn(schemaTable)
                colvarHoraInicio.ColumnName = "HoraInicio"
                colvarHoraInicio.DataType = DbType.AnsiString
                ' The limit is 50 characters, as on HoraInicioInicial. All four time text columns
                ' share this length.
                colvarHoraInicio.MaxLength = 50
                colvarHoraInicio.AutoIncrement = False
                colvarHoraInicio.IsNullable = True
                colvarHoraInicio.IsPrimaryKey = False
                colvarHoraInicio.IsForeignKey = False
                colvarHoraInicio.IsReadOnly = False
                schemaTable.Columns.Add(colvarHoraInicio)

                ' HoraFim takes index 23, the partner of HoraFimInicial at index 12, and it closes
                ' the second run of 11.
                Dim colvarHoraFim As New TableSchema.TableColumn(schemaTable)
                colvarHoraFim.ColumnName = "HoraFim"
                colvarHoraFim.DataType = DbType.AnsiString
                colvarHoraFim.MaxLength = 50
                colvarHoraFim.AutoIncrement = False
                colvarHoraFim.IsNullable = True
                colvarHoraFim.IsPrimaryKey = False
                colvarHoraFim.IsForeignKey = False
                colvarHoraFim.IsReadOnly = False
                schemaTable.Columns.Add(colvarHoraFim)

                ' FK_Utilizador takes index 24 and is the last Int32 column. From here on, only
                ' text and date columns follow.
                Dim colvarFkUtilizador As New TableSchema.TableColumn(schemaTable)
                colvarFkUtilizador.ColumnName = "FK_Utilizador"
                colvarFkUtilizador.DataType = DbType.Int32
                colvarFkUtilizador.MaxLength = 0
                colvarFkUtilizador.AutoIncrement = False
                colvarFkUtilizador.IsNullable = True
                colvarFkUtilizador.IsPrimaryKey = False
                colvarFkUtilizador.IsForeignKey = False
                colvarFkUtilizador.IsReadOnly = False
                schemaTable.Columns.Add(colvarFkUtilizador)

                ' TipoUtilizador takes index 25. Its 255-character limit is the largest of the
                ' bounded text columns.
                Dim colvarTipoUtilizador As New TableSchema.TableColumn(schemaTable)
                colvarTipoUtilizador.ColumnName = "TipoUtilizador"
                colvarTipoUtilizador.DataType = DbType.AnsiString
                ' TipoUtilizador is free text of up to 255 characters. No list of allowed values
                ' is enforced here.
                colvarTipoUtilizador.MaxLength = 255
                colvarTipoUtilizador.AutoIncrement = False
                colvarTipoUtilizador.IsNullable = True
                colvarTipoUtilizador.IsPrimaryKey = False
                colvarTipoUtilizador.IsForeignKey = False
                colvarTipoUtilizador.IsReadOnly = False
                schemaTable.Columns.Add(colvarTipoUtilizador)

                ' EnderecoIP takes index 26. Like the other text columns it is nullable, and
                ' through its String property NULL surfaces as Nothing.
                Dim colvarEnderecoIP As New TableSchema.TableColumn(schemaTable)
                colvarEnderecoIP.ColumnName = "EnderecoIP"
                colvarEnderecoIP.DataType = DbType.AnsiString
                ' 50 characters covers the longest textual IP address: an IPv6 address with an
                ' embedded IPv4 part is at most 45 characters.
                colvarEnderecoIP.MaxLength = 50
                colvarEnderecoIP.AutoIncrement = False
                colvarEnderecoIP.IsNullable = True
                colvarEnderecoIP.IsPrimaryKey = False
                colvarEnderecoIP.IsForeignKey = False
                colvarEnderecoIP.IsReadOnly = False
                schemaTable.Columns.Add(colvarEnderecoIP)

                ' CreatedOn takes index 27. It starts the last four columns, which alternate
                ' between a date and a 50-character name: CreatedOn, CreatedBy, ModifiedOn,
                ' ModifiedBy.
                Dim colvarCreatedOn As New TableSchema.TableColumn(schemaTable)
                colvarCreatedOn.ColumnName = "CreatedOn"
                colvarCreatedOn.DataType = DbType.DateTime
                colvarCreatedOn.MaxLength = 0
                colvarCreatedOn.AutoIncrement = False
                colvarCreatedOn.IsNullable = True
                colvarCreatedOn.IsPrimaryKey = False
                colvarCreatedOn.IsForeignKey = False
                colvarCreatedOn.IsReadOnly = False
                schemaTable.Columns.Add(colvarCreatedOn)

                ' CreatedBy takes index 28. Insert and Update fill it from their varCreatedBy
                ' argument, which is separate from the user name they hand to Save.
                Dim colvarCreatedBy As New TableSchema.TableColumn(schemaTable)
                colvarCreatedBy.ColumnName = "CreatedBy"
                colvarCreatedBy.DataType = DbType.AnsiString
                colvarCreatedBy.MaxLength = 50
                colvarCreatedBy.AutoIncrement = False
                colvarCreatedBy.IsNullable = True
                colvarCreatedBy.IsPrimaryKey = False
                colvarCreatedBy.IsForeignKey = False
                colvarCreatedBy.IsReadOnly = False
                schemaTable.Columns.Add(colvarCreatedBy)

                ' ModifiedOn takes index 29. Its property maps NULL to 1 January 1900, the same as
                ' CreatedOn.
                Dim colvarModifiedOn As New TableSchema.TableColumn(schemaTable)
                colvarModifiedOn.ColumnName = "ModifiedOn"
                colvarModifiedOn.DataType = DbType.DateTime
                colvarModifiedOn.MaxLength = 0
                colvarModifiedOn.AutoIncrement = False
                colvarModifiedOn.IsNullable = True
                colvarModifiedOn.IsPrimaryKey = False
                colvarModifiedOn.IsForeignKey = False
                colvarModifiedOn.IsReadOnly = False
                schemaTable.Columns.Add(colvarModifiedOn)

                ' ModifiedBy takes index 30 and is the last column. A column added after it would
                ' take index 31 and would need its own accessor, property and Columns field.
                Dim colvarModifiedBy As New TableSchema.TableColumn(schemaTable)
                colvarModifiedBy.ColumnName = "ModifiedBy"
                colvarModifiedBy.DataType = DbType.AnsiString
                colvarModifiedBy.MaxLength = 50
                colvarModifiedBy.AutoIncrement = False
                colvarModifiedBy.IsNullable = True
                colvarModifiedBy.IsPrimaryKey = False
                colvarModifiedBy.IsForeignKey = False
                colvarModifiedBy.IsReadOnly = False
                ' This is the thirty-first Add, so Schema.Columns holds indexes 0 to 30 once the
                ' block finishes.
                schemaTable.Columns.Add(colvarModifiedBy)

                ' Once BaseSchema is set, the Schema property no longer triggers a rebuild.
                ' Registering the table under its own name is what lets queries built elsewhere
                ' find this table through the provider.
                BaseSchema = schemaTable
                'add this schema to the provider
                'so we can query it later
                DataService.Providers("SubSonicProvider").AddSchema("P_ProfessorSumarioLog", schemaTable)
            End If
        End Sub

        ''' <summary>
        ''' Goes through Schema rather than BaseSchema, so a query can be created before any record
        ''' has been constructed.
        ''' </summary>
        Public Shared Function CreateQuery() As Query
            ' Each call returns a new Query bound to this table's schema. Callers then add their
            ' own conditions to it.
            Return New Query(Schema)
        End Function
#End Region

#Region "Props"

        ''' <summary>
        ''' This column is not nullable, so it is read straight as Integer with no NULL mapping.
        ''' </summary>
        <XmlAttribute("Pk_ProfessorSumarioLog")> _
        Public Property Pk_ProfessorSumarioLog() As Integer
            Get
                ' Columns.Pk_ProfessorSumarioLog holds PK_ProfessorSumarioLog, the name under
                ' which GetTableSchema registered this column, and that is how the value is looked
                ' up.
                Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorSumarioLog)
            End Get
            Set(ByVal value As Integer)
                ' Update sets the key through this setter to choose the row that Save then
                ' overwrites.
                SetColumnValue(Columns.Pk_ProfessorSumarioLog, value)
            End Set
        End Property

        ''' <summary>
        ''' The XML attribute is named with the property spelling, Fk_Sumario, not the column
        ''' spelling, FK_Sumario. Serialized output and the database therefore differ in the case of
        ''' the prefix.
        ''' </summary>
        <XmlAttribute("Fk_Sumario")> _
        Public Property Fk_Sumario() As Integer
            Get
                ' A NULL column reads back as 0, so through this property a stored 0 and a NULL
                ' look the same; use Fk_SumarioHasValue to tell them apart. The setter always
                ' stores the given integer, so assigning 0 writes 0, not NULL. Every nullable
                ' Integer property below follows this pattern.
                Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario)
                ' For example, a row with FK_Sumario = 42 returns 42 here, while a row with
                ' FK_Sumario NULL skips to the Else branch and returns 0.
                If result.HasValue Then
                    Return result.Value
                Else
                    Return 0
                End If
            End Get
            Set(ByVal value As Integer)
                ' If Fk_SumarioHasValue was set to False earlier, assigning a number here replaces
                ' that NULL with the number.
                SetColumnValue(Columns.Fk_Sumario, value)
            End Set
        End Property
        ''' <summary>
        ''' XmlIgnore keeps this flag out of serialized output. In XML a NULL Fk_Sumario therefore
        ''' appears as 0, and a reader cannot tell it from a stored 0. The same holds for every
        ''' HasValue flag in this class.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_SumarioHasValue() As Boolean
            Get
                ' The column is read again on each call rather than cached, so the result follows
                ' the latest SetColumnValue on this record.
                If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                ' Setting False writes NULL. Setting True fills in 0 only when the column is NULL
                ' and leaves an existing value unchanged, so True never overwrites data.
                Dim tempVal As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario)
                ' False is tested first, so setting False clears the column even when a number is
                ' present in it.
                If value = False Then
                    SetColumnValue(Columns.Fk_Sumario, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    ' For example, on a NULL column, setting True stores 0, after which Fk_Sumario
                    ' reads 0 and the flag reads True. On a column holding 7, setting True leaves
                    ' the 7 in place.
                    SetColumnValue(Columns.Fk_Sumario, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same getter and setter pattern as Fk_Sumario: NULL reads as 0, and writing a number
        ''' always stores that number.
        ''' </summary>
        <XmlAttribute("Fk_ProfessorInicial")> _
        Public Property Fk_ProfessorInicial() As Integer
            Get
                ' The value is read as Nullable(Of Integer), so the NULL state survives until the
                ' If below turns it into 0.
                Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorInicial)
                If result.HasValue Then
                    Return result.Value
                Else
                    Return 0
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_ProfessorInicial, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property Fk_ProfessorInicialHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorInicial).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                ' tempVal is read before the If so the True branch can see whether the column is
                ' NULL at the moment of the call.
                Dim tempVal As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorInicial)
                If value = False Then
                    ' Passing Nothing to SetColumnValue is how NULL is written. The String setters
                    ' send Nothing the same way when given Nothing.
                    SetColumnValue(Columns.Fk_ProfessorInicial, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    SetColumnValue(Columns.Fk_ProfessorInicial, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' The XML attribute carries the DateTime value, and for a NULL column that is 1 January
        ''' 1900, since DataSumarioInicialHasValue is left out of the XML.
        ''' </summary>
        <XmlAttribute("DataSumarioInicial")> _
        Public Property DataSumarioInicial() As DateTime
            Get
                ' A NULL date reads back as 1 January 1900. Test DataSumarioInicialHasValue rather
                ' than comparing with that date, since a stored 1900-01-01 reads the same. The
                ' other DateTime properties use the same placeholder.
                Dim result As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumarioInicial)
                If result.HasValue Then
                    Return result.Value
                Else
                    ' The placeholder is built with the year, month and day constructor, so it has
                    ' midnight as its time and DateTimeKind.Unspecified.
                    Return New DateTime(1900, 1, 1)
                End If
            End Get
            Set(ByVal value As DateTime)
                ' A DateTime parameter cannot carry NULL. Passing Nothing from Visual Basic yields
                ' DateTime.MinValue, which this setter passes on as that date rather than as NULL.
                SetColumnValue(Columns.DataSumarioInicial, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property DataSumarioInicialHasValue() As Boolean
            Get
                ' This reads the column as Nullable(Of DateTime), the same type the getter uses,
                ' so the two agree on what counts as NULL.
                If GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumarioInicial).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                ' As with the Integer flags, the current value is read first to decide whether
                ' True has anything to fill in.
                Dim tempVal As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumarioInicial)
                If value = False Then
                    ' Setting False removes the date; the getter then falls back to 1 January
                    ' 1900.
                    SetColumnValue(Columns.DataSumarioInicial, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    ' Setting the flag to True on a NULL date stores 1 January 1900 as the value.
                    ' An existing date is kept.
                    SetColumnValue(Columns.DataSumarioInicial, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as Fk_Sumario, for the column at index 4.
        ''' </summary>
        <XmlAttribute("Fk_TempoLectivoInicial")> _
        Public Property Fk_TempoLectivoInicial() As Integer
            Get
                Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivoInicial)
                If result.HasValue Then
                    Return result.Value
                Else
                    Return 0
                End If
            End Get
            Set(ByVal value As Integer)
                ' The setter takes any Integer, including negatives. This class does no range
                ' check on the FK_ values.
                SetColumnValue(Columns.Fk_TempoLectivoInicial, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property Fk_TempoLectivoInicialHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivoInicial).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim tempVal As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivoInicial)
                If value = False Then
                    SetColumnValue(Columns.Fk_TempoLectivoInicial, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    SetColumnValue(Columns.Fk_TempoLectivoInicial, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as Fk_Sumario, for FK_TurmaInicial at index 5.
        ''' </summary>
        <XmlAttribute("Fk_TurmaInicial")> _
        Public Property Fk_TurmaInicial() As Integer
            Get
                Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TurmaInicial)
                If result.HasValue Then
                    Return result.Value
                Else
                    Return 0
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_TurmaInicial, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property Fk_TurmaInicialHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TurmaInicial).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                ' For example, with FK_TurmaInicial holding 3, setting the flag to True leaves 3,
                ' and setting it to False makes it NULL, so Fk_TurmaInicial then reads 0.
                Dim tempVal As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TurmaInicial)
                If value = False Then
                    SetColumnValue(Columns.Fk_TurmaInicial, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    SetColumnValue(Columns.Fk_TurmaInicial, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as Fk_Sumario, for FK_OfertaTurnoInicial at index 6.
        ''' </summary>
        <XmlAttribute("Fk_OfertaTurnoInicial")> _
        Public Property Fk_OfertaTurnoInicial() As Integer
            Get
                Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoInicial)
                If result.HasValue Then
                    Return result.Value
                Else
                    Return 0
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_OfertaTurnoInicial, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property Fk_OfertaTurnoInicialHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoInicial).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim tempVal As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoInicial)
                If value = False Then
                    SetColumnValue(Columns.Fk_OfertaTurnoInicial, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    SetColumnValue(Columns.Fk_OfertaTurnoInicial, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as Fk_Sumario, for FK_DisciplinaInicial at index 7.
        ''' </summary>
        <XmlAttribute("Fk_DisciplinaInicial")> _
        Public Property Fk_DisciplinaInicial() As Integer
            Get
                Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaInicial)
                If result.HasValue Then
                    Return result.Value
                Else
                    Return 0
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_DisciplinaInicial, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property Fk_DisciplinaInicialHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaInicial).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim tempVal As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaInicial)
                If value = False Then
                    SetColumnValue(Columns.Fk_DisciplinaInicial, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    SetColumnValue(Columns.Fk_DisciplinaInicial, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' NumeroSumarioInicial follows the Integer pattern even without an FK_ prefix, so a NULL
        ''' number reads as 0.
        ''' </summary>
        <XmlAttribute("NumeroSumarioInicial")> _
        Public Property NumeroSumarioInicial() As Integer
            Get
                Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumarioInicial)
                If result.HasValue Then
                    Return result.Value
                Else
                    Return 0
                End If
            End Get
            Set(ByVal value As Integer)
                ' A stored 0 and a NULL read the same through the getter above;
                ' NumeroSumarioInicialHasValue tells them apart.
                SetColumnValue(Columns.NumeroSumarioInicial, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property NumeroSumarioInicialHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumarioInicial).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim tempVal As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumarioInicial)
                If value = False Then
                    SetColumnValue(Columns.NumeroSumarioInicial, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    SetColumnValue(Columns.NumeroSumarioInicial, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' DescricaoInicial is serialized as an XML attribute, so the whole description text,
        ''' however long, goes into one attribute value.
        ''' </summary>
        <XmlAttribute("DescricaoInicial")> _
        Public Property DescricaoInicial() As String
            Get
                ' String columns have no HasValue companion. A NULL column comes back as Nothing,
                ' so callers must handle Nothing as well as empty text. The same applies to every
                ' String property here.
                Return GetColumnValue(Of String)(Columns.DescricaoInicial)
            End Get
            Set(ByVal value As String)
                ' Strings pass through unchanged. Nothing reaches SetColumnValue exactly as in the
                ' HasValue False setters, and an empty string is passed as an empty string.
                SetColumnValue(Columns.DescricaoInicial, value)
            End Set
        End Property

        ''' <summary>
        ''' Same Integer pattern as Fk_Sumario, for FK_DistribuicaoModuloInicial at index 10.
        ''' </summary>
        <XmlAttribute("Fk_DistribuicaoModuloInicial")> _
        Public Property Fk_DistribuicaoModuloInicial() As Integer
            Get
                Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DistribuicaoModuloInicial)
                If result.HasValue Then
                    Return result.Value
                Else
                    Return 0
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_DistribuicaoModuloInicial, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property Fk_DistribuicaoModuloInicialHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DistribuicaoModuloInicial).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim tempVal As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DistribuicaoModuloInicial)
                If value = False Then
                    SetColumnValue(Columns.Fk_DistribuicaoModuloInicial, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    SetColumnValue(Columns.Fk_DistribuicaoModuloInicial, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' HoraInicioInicial is returned as the stored text, with no parsing into a time value.
        ''' </summary>
        <XmlAttribute("HoraInicioInicial")> _
        Public Property HoraInicioInicial() As String
            Get
                Return GetColumnValue(Of String)(Columns.HoraInicioInicial)
            End Get
            Set(ByVal value As String)
                ' The text is stored as given. Its only limit in this schema is the 50-character
                ' length declared on the column.
                SetColumnValue(Columns.HoraInicioInicial, value)
            End Set
        End Property

        ''' <summary>
        ''' Same as HoraInicioInicial, for the end-time text at index 12.
        ''' </summary>
        <XmlAttribute("HoraFimInicial")> _
        Public Property HoraFimInicial() As String
            Get
                Return GetColumnValue(Of String)(Columns.HoraFimInicial)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.HoraFimInicial, value)
            End Set
        End Property

        ''' <summary>
        ''' Fk_Professor is the partner of Fk_ProfessorInicial and follows the same NULL-to-0
        ''' pattern.
        ''' </summary>
        <XmlAttribute("Fk_Professor")> _
        Public Property Fk_Professor() As Integer
            Get
                Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
                If result.HasValue Then
                    Return result.Value
                Else
                    Return 0
                End If
            End Get
            Set(ByVal value As Integer)
                ' Writing here does not touch Fk_ProfessorInicial. The two columns are
                ' independent, and no code in this class copies one into the other.
                SetColumnValue(Columns.Fk_Professor, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property Fk_ProfessorHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim tempVal As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
                If value = False Then
                    SetColumnValue(Columns.Fk_Professor, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    SetColumnValue(Columns.Fk_Professor, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' DataSumario follows the same 1 January 1900 rule as DataSumarioInicial.
        ''' </summary>
        <XmlAttribute("DataSumario")> _
        Public Property DataSumario() As DateTime
            Get
                Dim result As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
                If result.HasValue Then
                    Return result.Value
                Else
                    Return New DateTime(1900, 1, 1)
                End If
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.DataSumario, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property DataSumarioHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                ' tempVal holds the current date or NULL, so setting True on a record that already
                ' has a DataSumario keeps that date.
                Dim tempVal As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
                If value = False Then
                    SetColumnValue(Columns.DataSumario, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    SetColumnValue(Columns.DataSumario, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same Integer pattern as Fk_Sumario, for FK_TempoLectivo at index 15.
        ''' </summary>
        <XmlAttribute("Fk_TempoLectivo")> _
        Public Property Fk_TempoLectivo() As Integer
            Get
                Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivo)
                If result.HasValue Then
                    Return result.Value
                Else
                    Return 0
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_TempoLectivo, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property Fk_TempoLectivoHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivo).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim tempVal As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivo)
                If value = False Then
                    SetColumnValue(Columns.Fk_TempoLectivo, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    SetColumnValue(Columns.Fk_TempoLectivo, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same Integer pattern as Fk_Sumario, for FK_Turma at index 16.
        ''' </summary>
        <XmlAttribute("Fk_Turma")> _
        Public Property Fk_Turma() As Integer
            Get
                Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
                If result.HasValue Then
                    Return result.Value
                Else
                    Return 0
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_Turma, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property Fk_TurmaHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim tempVal As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
                If value = False Then
                    SetColumnValue(Columns.Fk_Turma, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    SetColumnValue(Columns.Fk_Turma, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same Integer pattern as Fk_Sumario, for FK_OfertaTurno at index 17.
        ''' </summary>
        <XmlAttribute("Fk_OfertaTurno")> _
        Public Property Fk_OfertaTurno() As Integer
            Get
                Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno)
                If result.HasValue Then
                    Return result.Value
                Else
                    Return 0
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_OfertaTurno, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property Fk_OfertaTurnoHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim tempVal As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno)
                If value = False Then
                    SetColumnValue(Columns.Fk_OfertaTurno, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    SetColumnValue(Columns.Fk_OfertaTurno, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same Integer pattern as Fk_Sumario, for FK_Disciplina at index 18.
        ''' </summary>
        <XmlAttribute("Fk_Disciplina")> _
        Public Property Fk_Disciplina() As Integer
            Get
                Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
                If result.HasValue Then
                    Return result.Value
                Else
                    Return 0
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_Disciplina, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property Fk_DisciplinaHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim tempVal As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
                If value = False Then
                    SetColumnValue(Columns.Fk_Disciplina, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    SetColumnValue(Columns.Fk_Disciplina, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same Integer pattern as NumeroSumarioInicial, for NumeroSumario at index 19.
        ''' </summary>
        <XmlAttribute("NumeroSumario")> _
        Public Property NumeroSumario() As Integer
            Get
                Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario)
                If result.HasValue Then
                    Return result.Value
                Else
                    Return 0
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.NumeroSumario, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property NumeroSumarioHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim tempVal As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario)
                If value = False Then
                    SetColumnValue(Columns.NumeroSumario, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    SetColumnValue(Columns.NumeroSumario, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Descricao follows the String rule: NULL comes back as Nothing, with no HasValue flag.
        ''' </summary>
        <XmlAttribute("Descricao")> _
        Public Property Descricao() As String
            Get
                Return GetColumnValue(Of String)(Columns.Descricao)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Descricao, value)
            End Set
        End Property

        ''' <summary>
        ''' Same Integer pattern as Fk_Sumario, for FK_DistribuicaoModulo at index 21.
        ''' </summary>
        <XmlAttribute("Fk_DistribuicaoModulo")> _
        Public Property Fk_DistribuicaoModulo() As Integer
            Get
                Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DistribuicaoModulo)
                If result.HasValue Then
                    Return result.Value
                Else
                    Return 0
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_DistribuicaoModulo, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property Fk_DistribuicaoModuloHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DistribuicaoModulo).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim tempVal As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DistribuicaoModulo)
                If value = False Then
                    SetColumnValue(Columns.Fk_DistribuicaoModulo, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    SetColumnValue(Columns.Fk_DistribuicaoModulo, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same as HoraInicioInicial, for HoraInicio at index 22.
        ''' </summary>
        <XmlAttribute("HoraInicio")> _
        Public Property HoraInicio() As String
            Get
                Return GetColumnValue(Of String)(Columns.HoraInicio)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.HoraInicio, value)
            End Set
        End Property

        ''' <summary>
        ''' Same as HoraFimInicial, for HoraFim at index 23.
        ''' </summary>
        <XmlAttribute("HoraFim")> _
        Public Property HoraFim() As String
            Get
                Return GetColumnValue(Of String)(Columns.HoraFim)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.HoraFim, value)
            End Set
        End Property

        ''' <summary>
        ''' Same Integer pattern as Fk_Sumario, for FK_Utilizador at index 24, the last Integer
        ''' property.
        ''' </summary>
        <XmlAttribute("Fk_Utilizador")> _
        Public Property Fk_Utilizador() As Integer
            Get
                Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador)
                If result.HasValue Then
                    Return result.Value
                Else
                    Return 0
                End If
            End Get
            Set(ByVal value As Integer)
                ' This column is written only from the caller's value. Nothing in this class fills
                ' it from the name handed to Save.
                SetColumnValue(Columns.Fk_Utilizador, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property Fk_UtilizadorHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim tempVal As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador)
                If value = False Then
                    SetColumnValue(Columns.Fk_Utilizador, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    SetColumnValue(Columns.Fk_Utilizador, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' TipoUtilizador returns the stored text or Nothing. Callers comparing it should handle
        ''' Nothing before calling string methods on it.
        ''' </summary>
        <XmlAttribute("TipoUtilizador")> _
        Public Property TipoUtilizador() As String
            Get
                Return GetColumnValue(Of String)(Columns.TipoUtilizador)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.TipoUtilizador, value)
            End Set
        End Property

        ''' <summary>
        ''' EnderecoIP is stored and returned as text, with no parsing or format check in this
        ''' class.
        ''' </summary>
        <XmlAttribute("EnderecoIP")> _
        Public Property EnderecoIP() As String
            Get
                Return GetColumnValue(Of String)(Columns.EnderecoIP)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.EnderecoIP, value)
            End Set
        End Property

        <XmlAttribute("CreatedOn")> _
        Public Property CreatedOn() As DateTime
            Get
                Dim result As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
                If result.HasValue Then
                    Return result.Value
                Else
                    ' An unset CreatedOn reads as 1 January 1900, so ordering log entries by this
                    ' property puts entries without a timestamp first.
                    Return New DateTime(1900, 1, 1)
                End If
            End Get
            Set(ByVal value As DateTime)
                ' Like the other DateTime setters, this passes on whatever date it is given,
                ' including 1 January 1900.
                SetColumnValue(Columns.CreatedOn, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property CreatedOnHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                ' CreatedOnHasValue False is the way to leave this column NULL on a record saved
                ' through Save directly.
                Dim tempVal As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
                If value = False Then
                    SetColumnValue(Columns.CreatedOn, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        ''' <summary>
        ''' CreatedBy is a plain String property. Its value is whatever the caller assigns, up to
        ''' the 50 characters declared in the schema.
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
        ''' ModifiedOn follows the same NULL rule as CreatedOn, reading as 1 January 1900 when
        ''' unset.
        ''' </summary>
        <XmlAttribute("ModifiedOn")> _
        Public Property ModifiedOn() As DateTime
            Get
                Dim result As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
                If result.HasValue Then
                    Return result.Value
                Else
                    Return New DateTime(1900, 1, 1)
                End If
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.ModifiedOn, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property ModifiedOnHasValue() As Boolean
            Get
                If GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn).HasValue Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                ' The same read-then-decide step as the other date flags: True fills 1 January
                ' 1900 only into a NULL ModifiedOn.
                Dim tempVal As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
                If value = False Then
                    SetColumnValue(Columns.ModifiedOn, Nothing)
                ElseIf value = True And Not tempVal.HasValue Then
                    SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        ''' <summary>
        ''' ModifiedBy is the last property and maps to index 30, the last column in the schema.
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

#End Region

#Region "Structs"
        ''' <summary>
        ''' Holds the database column names as shared strings, so the properties and callers refer
        ''' to columns through these fields rather than literal text.
        ''' </summary>
        Public Structure Columns

            ''' <summary>
            ''' A Visual Basic Structure must declare at least one instance member, and every other
            ''' member here is Shared. This field is there to satisfy that rule.
            ''' </summary>
            Dim x As Integer
            ''' <summary>
            ''' The field names use Pk_ and Fk_ casing, while the values use the database spelling
            ''' PK_ and FK_. Each value must stay equal to the ColumnName set in GetTableSchema,
            ''' because the properties read and write columns by these strings.
            ''' </summary>
            Public Shared Pk_ProfessorSumarioLog As String = "PK_ProfessorSumarioLog"
            ''' <summary>
            ''' This must read FK_Sumario, the ColumnName registered at index 1.
            ''' </summary>
            Public Shared Fk_Sumario As String = "FK_Sumario"
            ''' <summary>
            ''' This must read FK_ProfessorInicial, the ColumnName registered at index 2.
            ''' </summary>
            Public Shared Fk_ProfessorInicial As String = "FK_ProfessorInicial"
            ''' <summary>
            ''' DataSumarioInicial has no prefix, so the field name and its value are spelled the
            ''' same.
            ''' </summary>
            Public Shared DataSumarioInicial As String = "DataSumarioInicial"
            Public Shared Fk_TempoLectivoInicial As String = "FK_TempoLectivoInicial"
            Public Shared Fk_TurmaInicial As String = "FK_TurmaInicial"
            Public Shared Fk_OfertaTurnoInicial As String = "FK_OfertaTurnoInicial"
            Public Shared Fk_DisciplinaInicial As String = "FK_DisciplinaInicial"
            ''' <summary>
            ''' NumeroSumarioInicial is also spelled the same in field and value, unlike the FK_
            ''' fields around it.
            ''' </summary>
            Public Shared NumeroSumarioInicial As String = "NumeroSumarioInicial"
            Public Shared DescricaoInicial As String = "DescricaoInicial"
            Public Shared Fk_DistribuicaoModuloInicial As String = "FK_DistribuicaoModuloInicial"
            Public Shared HoraInicioInicial As String = "HoraInicioInicial"
            Public Shared HoraFimInicial As String = "HoraFimInicial"
            ''' <summary>
            ''' This must read FK_Professor, matching index 13.
            ''' </summary>
            Public Shared Fk_Professor As String = "FK_Professor"
            Public Shared DataSumario As String = "DataSumario"
            Public Shared Fk_TempoLectivo As String = "FK_TempoLectivo"
            Public Shared Fk_Turma As String = "FK_Turma"
            Public Shared Fk_OfertaTurno As String = "FK_OfertaTurno"
            Public Shared Fk_Disciplina As String = "FK_Disciplina"
            ''' <summary>
            ''' NumeroSumario matches index 19 and is spelled the same in field and value.
            ''' </summary>
            Public Shared NumeroSumario As String = "NumeroSumario"
            Public Shared Descricao As String = "Descricao"
            Public Shared Fk_DistribuicaoModulo As String = "FK_DistribuicaoModulo"
            Public Shared HoraInicio As String = "HoraInicio"
            Public Shared HoraFim As String = "HoraFim"
            ''' <summary>
            ''' This must read FK_Utilizador, matching index 24, the last FK_ column.
            ''' </summary>
            Public Shared Fk_Utilizador As String = "FK_Utilizador"
            Public Shared TipoUtilizador As String = "TipoUtilizador"
            Public Shared EnderecoIP As String = "EnderecoIP"
            ''' <summary>
            ''' The last four fields, CreatedOn to ModifiedBy, match indexes 27 to 30 and need no
            ''' prefix adjustment.
            ''' </summary>
            Public Shared CreatedOn As String = "CreatedOn"
            Public Shared CreatedBy As String = "CreatedBy"
            Public Shared ModifiedOn As String = "ModifiedOn"
            ''' <summary>
            ''' ModifiedBy is the last field and matches the last column at index 30.
            ''' </summary>
            Public Shared ModifiedBy As String = "ModifiedBy"

        End Structure

#End Region

#Region "Shared Query Methods"

        ''' <summary>
        ''' Adds one log row from the given values and saves it at once. The primary key is not a
        ''' parameter because the column is AutoIncrement and the database assigns it.
        ''' </summary>
        Public Shared Sub Insert(ByVal varFk_Sumario As Integer, ByVal varFk_ProfessorInicial As Integer, ByVal varDataSumarioInicial As DateTime, ByVal varFk_TempoLectivoInicial As Integer, ByVal varFk_TurmaInicial As Integer, ByVal varFk_OfertaTurnoInicial As Integer, ByVal varFk_DisciplinaInicial As Integer, ByVal varNumeroSumarioInicial As Integer, ByVal varDescricaoInicial As String, ByVal varFk_DistribuicaoModuloInicial As Integer, ByVal varHoraInicioInicial As String, ByVal varHoraFimInicial As String, ByVal varFk_Professor As Integer, ByVal varDataSumario As DateTime, ByVal varFk_TempoLectivo As Integer, ByVal varFk_Turma As Integer, ByVal varFk_OfertaTurno As Integer, ByVal varFk_Disciplina As Integer, ByVal varNumeroSumario As Integer, ByVal varDescricao As String, ByVal varFk_DistribuicaoModulo As Integer, ByVal varHoraInicio As String, ByVal varHoraFim As String, ByVal varFk_Utilizador As Integer, ByVal varTipoUtilizador As String, ByVal varEnderecoIP As String, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String)
            ' Each nullable Integer and DateTime column is assigned through a non-nullable
            ' property. Every row inserted here therefore stores a value in those columns, never
            ' NULL, and 0 goes in as 0.
            Dim item As New ProfessorSumarioLog()

            ' The parameterless constructor has already applied defaults. These assignments
            ' overwrite them column by column, since Insert sets every column except the key.
            item.Fk_Sumario = varFk_Sumario

            item.Fk_ProfessorInicial = varFk_ProfessorInicial

            ' varDataSumarioInicial is a DateTime, so a caller with no date must still pass one. 1
            ' January 1900 matches what the getter reports for NULL, but it is stored as a real
            ' date.
            item.DataSumarioInicial = varDataSumarioInicial

            item.Fk_TempoLectivoInicial = varFk_TempoLectivoInicial

            item.Fk_TurmaInicial = varFk_TurmaInicial

            item.Fk_OfertaTurnoInicial = varFk_OfertaTurnoInicial

            item.Fk_DisciplinaInicial = varFk_DisciplinaInicial

            item.NumeroSumarioInicial = varNumeroSumarioInicial

            ' A Nothing varDescricaoInicial reaches SetColumnValue unchanged. The String arguments
            ' are the only ones through which Insert can leave a column without a value.
            item.DescricaoInicial = varDescricaoInicial

            item.Fk_DistribuicaoModuloInicial = varFk_DistribuicaoModuloInicial

            ' The time texts are copied as given, so the caller decides their format.
            item.HoraInicioInicial = varHoraInicioInicial

            item.HoraFimInicial = varHoraFimInicial

            ' This and the arguments after it fill the second run of columns, indexes 13 to 23,
            ' which Insert sets independently of the Inicial values above.
            item.Fk_Professor = varFk_Professor

            ' As with varDataSumarioInicial, a date must be supplied, and whatever is passed is
            ' what gets stored.
            item.DataSumario = varDataSumario

            item.Fk_TempoLectivo = varFk_TempoLectivo

            item.Fk_Turma = varFk_Turma

            item.Fk_OfertaTurno = varFk_OfertaTurno

            item.Fk_Disciplina = varFk_Disciplina

            item.NumeroSumario = varNumeroSumario

            ' Descricao, like DescricaoInicial, accepts text of any length, because both columns
            ' are declared with Integer.MaxValue.
            item.Descricao = varDescricao

            item.Fk_DistribuicaoModulo = varFk_DistribuicaoModulo

            item.HoraInicio = varHoraInicio

            item.HoraFim = varHoraFim

            ' varFk_Utilizador is stored as given. The user name chosen for Save below is a
            ' separate value and does not feed this column.
            item.Fk_Utilizador = varFk_Utilizador

            item.TipoUtilizador = varTipoUtilizador

            item.EnderecoIP = varEnderecoIP

            ' CreatedOn and ModifiedOn come from the caller; this method does not stamp the
            ' current time itself.
            item.CreatedOn = varCreatedOn

            ' CreatedBy gets the caller's text here. The name passed to Save a few lines down
            ' comes from the request or thread identity instead.
            item.CreatedBy = varCreatedBy

            ' ModifiedOn comes from the caller as well, so a new row's ModifiedOn is whatever the
            ' caller passes, not necessarily equal to CreatedOn.
            item.ModifiedOn = varModifiedOn

            item.ModifiedBy = varModifiedBy

            ' The name handed to Save comes from the current web request's user when an
            ' HttpContext exists. Otherwise, such as outside ASP.NET, it comes from the thread's
            ' principal.
            If System.Web.HttpContext.Current IsNot Nothing Then
                ' Save receives the identity name of the current request's user. The record itself
                ' was filled entirely from the arguments above.
                item.Save(System.Web.HttpContext.Current.User.Identity.Name)
            Else
                ' Thread.CurrentPrincipal is read on the calling thread, so a call from a
                ' background thread passes that thread's principal name.
                item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
            End If
        End Sub

        ''' <summary>
        ''' Rewrites one existing log row in full, chosen by varPk_ProfessorSumarioLog.
        ''' </summary>
        Public Shared Sub Update(ByVal varPk_ProfessorSumarioLog As Integer, ByVal varFk_Sumario As Integer, ByVal varFk_ProfessorInicial As Integer, ByVal varDataSumarioInicial As DateTime, ByVal varFk_TempoLectivoInicial As Integer, ByVal varFk_TurmaInicial As Integer, ByVal varFk_OfertaTurnoInicial As Integer, ByVal varFk_DisciplinaInicial As Integer, ByVal varNumeroSumarioInicial As Integer, ByVal varDescricaoInicial As String, ByVal varFk_DistribuicaoModuloInicial As Integer, ByVal varHoraInicioInicial As String, ByVal varHoraFimInicial As String, ByVal varFk_Professor As Integer, ByVal varDataSumario As DateTime, ByVal varFk_TempoLectivo As Integer, ByVal varFk_Turma As Integer, ByVal varFk_OfertaTurno As Integer, ByVal varFk_Disciplina As Integer, ByVal varNumeroSumario As Integer, ByVal varDescricao As String, ByVal varFk_DistribuicaoModulo As Integer, ByVal varHoraInicio As String, ByVal varHoraFim As String, ByVal varFk_Utilizador As Integer, ByVal varTipoUtilizador As String, ByVal varEnderecoIP As String, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String)
            ' Nothing is loaded from the database first, so every column is overwritten from the
            ' arguments. A caller that wants to keep a stored value must pass it back in. The
            ' nullable columns go through Integer and DateTime parameters, so this method cannot
            ' write NULL to them: a missing number arrives as 0, and a missing date as whatever
            ' date the caller passes.
            Dim item As New ProfessorSumarioLog()

            ' The key picks the row that gets overwritten. It is the only argument that is not
            ' stored as data.
            item.Pk_ProfessorSumarioLog = varPk_ProfessorSumarioLog

            ' For example, to change only NumeroSumario on row 15, a caller first loads row 15 and
            ' then calls Update with 15, every stored value and the new number. Passing 0 for an
            ' FK_ value it did not know would overwrite the stored one.
            item.Fk_Sumario = varFk_Sumario

            item.Fk_ProfessorInicial = varFk_ProfessorInicial

            ' A NULL DataSumarioInicial read back as 1 January 1900 and passed in here is stored
            ' as that date, so a round trip through the properties turns NULL into 1900-01-01.
            item.DataSumarioInicial = varDataSumarioInicial

            item.Fk_TempoLectivoInicial = varFk_TempoLectivoInicial

            item.Fk_TurmaInicial = varFk_TurmaInicial

            item.Fk_OfertaTurnoInicial = varFk_OfertaTurnoInicial

            item.Fk_DisciplinaInicial = varFk_DisciplinaInicial

            item.NumeroSumarioInicial = varNumeroSumarioInicial

            ' String arguments keep NULL on a round trip. A Nothing read from DescricaoInicial and
            ' passed back here is written back the same way.
            item.DescricaoInicial = varDescricaoInicial

            item.Fk_DistribuicaoModuloInicial = varFk_DistribuicaoModuloInicial

            item.HoraInicioInicial = varHoraInicioInicial

            item.HoraFimInicial = varHoraFimInicial

            ' Fk_Professor is set from its own argument, so changing it leaves the Inicial columns
            ' as the caller passes them.
            item.Fk_Professor = varFk_Professor

            item.DataSumario = varDataSumario

            item.Fk_TempoLectivo = varFk_TempoLectivo

            item.Fk_Turma = varFk_Turma

            item.Fk_OfertaTurno = varFk_OfertaTurno

            item.Fk_Disciplina = varFk_Disciplina

            item.NumeroSumario = varNumeroSumario

            ' As in Insert, the description text goes in as given, with no length cut.
            item.Descricao = varDescricao

            item.Fk_DistribuicaoModulo = varFk_DistribuicaoModulo

            item.HoraInicio = varHoraInicio

            item.HoraFim = varHoraFim

            item.Fk_Utilizador = varFk_Utilizador

            item.TipoUtilizador = varTipoUtilizador

            ' EnderecoIP is overwritten from the argument, so an Update call rewrites the address
            ' column too.
            item.EnderecoIP = varEnderecoIP

            ' CreatedOn is rewritten from the argument like every other column, so the caller must
            ' pass the stored creation date to keep it.
            item.CreatedOn = varCreatedOn

            item.CreatedBy = varCreatedBy

            ' ModifiedOn takes the caller's date; this method does not set it to the current time.
            item.ModifiedOn = varModifiedOn

            item.ModifiedBy = varModifiedBy

            ' The parameterless constructor marked this record new. Clearing IsNew makes Save
            ' write to the existing row identified by Pk_ProfessorSumarioLog instead of inserting
            ' a fresh row. Without this line an update call would add another log entry with a new
            ' key.
            item.IsNew = False

            ' Same choice of user name as in Insert.
            If System.Web.HttpContext.Current IsNot Nothing Then
                ' The user-name choice here runs after IsNew is cleared, so Save treats the call
                ' as an update of the row named by the key.
                item.Save(System.Web.HttpContext.Current.User.Identity.Name)
            Else
                ' Same Thread.CurrentPrincipal fallback as Insert, used when there is no
                ' HttpContext.
                item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
            End If
        End Sub

#End Region

#Region "Columns Struct"
        ''' <summary>
        ''' This returns the key column's TableSchema.TableColumn, for callers that work with column
        ''' objects rather than the name strings in Columns.
        ''' </summary>
        Public Shared ReadOnly Property Pk_ProfessorSumarioLogColumn() As TableSchema.TableColumn
            Get
                ' Columns are fetched by position, so each index in this region must match the
                ' order of the Columns.Add calls in GetTableSchema. Index 0 is
                ' PK_ProfessorSumarioLog because it is added first, and index 30 is ModifiedBy
                ' because it is added last. Adding a column anywhere but the end would shift every
                ' accessor after it onto the wrong column.
                Return Schema.Columns(0)
            End Get
        End Property

        ''' <summary>
        ''' This returns the FK_Sumario column object, while Columns.Fk_Sumario gives only its name.
        ''' Use whichever form the calling query API expects.
        ''' </summary>
        Public Shared ReadOnly Property Fk_SumarioColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(1)
            End Get
        End Property

        ''' <summary>
        ''' Index 2 is FK_ProfessorInicial, the first column ending in Inicial.
        ''' </summary>
        Public Shared ReadOnly Property Fk_ProfessorInicialColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(2)
            End Get
        End Property

        ''' <summary>
        ''' Index 3 is DataSumarioInicial, the first DateTime column.
        ''' </summary>
        Public Shared ReadOnly Property DataSumarioInicialColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(3)
            End Get
        End Property

        ''' <summary>
        ''' Index 4 is FK_TempoLectivoInicial.
        ''' </summary>
        Public Shared ReadOnly Property Fk_TempoLectivoInicialColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(4)
            End Get
        End Property

        ''' <summary>
        ''' Index 5 is FK_TurmaInicial.
        ''' </summary>
        Public Shared ReadOnly Property Fk_TurmaInicialColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(5)
            End Get
        End Property

        ''' <summary>
        ''' Index 6 is FK_OfertaTurnoInicial.
        ''' </summary>
        Public Shared ReadOnly Property Fk_OfertaTurnoInicialColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(6)
            End Get
        End Property

        ''' <summary>
        ''' Index 7 is FK_DisciplinaInicial.
        ''' </summary>
        Public Shared ReadOnly Property Fk_DisciplinaInicialColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(7)
            End Get
        End Property

        ''' <summary>
        ''' Index 8 is NumeroSumarioInicial.
        ''' </summary>
        Public Shared ReadOnly Property NumeroSumarioInicialColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(8)
            End Get
        End Property

        ''' <summary>
        ''' Index 9 is DescricaoInicial, the first unbounded text column.
        ''' </summary>
        Public Shared ReadOnly Property DescricaoInicialColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(9)
            End Get
        End Property

        ''' <summary>
        ''' Index 10 is FK_DistribuicaoModuloInicial.
        ''' </summary>
        Public Shared ReadOnly Property Fk_DistribuicaoModuloInicialColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(10)
            End Get
        End Property

        ''' <summary>
        ''' Index 11 is HoraInicioInicial, the first of the 50-character time text columns.
        ''' </summary>
        Public Shared ReadOnly Property HoraInicioInicialColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(11)
            End Get
        End Property

        ''' <summary>
        ''' Index 12 is HoraFimInicial, the last column ending in Inicial.
        ''' </summary>
        Public Shared ReadOnly Property HoraFimInicialColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(12)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
            Get
                ' Index 13 is FK_Professor: 1 key column, plus FK_Sumario, plus the 11 columns
                ' ending in Inicial (indexes 2 to 12), gives 13 columns before it.
                Return Schema.Columns(13)
            End Get
        End Property

        ''' <summary>
        ''' Index 14 is DataSumario. It pairs with DataSumarioInicialColumn at 3, the same 11-place
        ''' offset as FK_Professor from FK_ProfessorInicial.
        ''' </summary>
        Public Shared ReadOnly Property DataSumarioColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(14)
            End Get
        End Property

        ''' <summary>
        ''' Index 15 is FK_TempoLectivo, 11 places after FK_TempoLectivoInicial at 4.
        ''' </summary>
        Public Shared ReadOnly Property Fk_TempoLectivoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(15)
            End Get
        End Property

        ''' <summary>
        ''' Index 16 is FK_Turma, 11 places after FK_TurmaInicial at 5.
        ''' </summary>
        Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(16)
            End Get
        End Property

        ''' <summary>
        ''' Index 17 is FK_OfertaTurno, 11 places after FK_OfertaTurnoInicial at 6.
        ''' </summary>
        Public Shared ReadOnly Property Fk_OfertaTurnoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(17)
            End Get
        End Property

        ''' <summary>
        ''' Index 18 is FK_Disciplina, 11 places after FK_DisciplinaInicial at 7.
        ''' </summary>
        Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(18)
            End Get
        End Property

        ''' <summary>
        ''' Index 19 is NumeroSumario, 11 places after NumeroSumarioInicial at 8.
        ''' </summary>
        Public Shared ReadOnly Property NumeroSumarioColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(19)
            End Get
        End Property

        ''' <summary>
        ''' Index 20 is Descricao, 11 places after DescricaoInicial at 9.
        ''' </summary>
        Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(20)
            End Get
        End Property

        ''' <summary>
        ''' Index 21 is FK_DistribuicaoModulo, 11 places after FK_DistribuicaoModuloInicial at 10.
        ''' </summary>
        Public Shared ReadOnly Property Fk_DistribuicaoModuloColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(21)
            End Get
        End Property

        ''' <summary>
        ''' Index 22 is HoraInicio, 11 places after HoraInicioInicial at 11.
        ''' </summary>
        Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(22)
            End Get
        End Property

        ''' <summary>
        ''' Index 23 is HoraFim, 11 places after HoraFimInicial at 12, and it closes the paired run.
        ''' </summary>
        Public Shared ReadOnly Property HoraFimColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(23)
            End Get
        End Property

        ''' <summary>
        ''' Index 24 is FK_Utilizador: the 11 columns from FK_Professor to HoraFim fill indexes 13
        ''' to 23, mirroring the 11 columns ending in Inicial.
        ''' </summary>
        Public Shared ReadOnly Property Fk_UtilizadorColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(24)
            End Get
        End Property

        ''' <summary>
        ''' Index 25 is TipoUtilizador, the column added right after FK_Utilizador.
        ''' </summary>
        Public Shared ReadOnly Property TipoUtilizadorColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(25)
            End Get
        End Property

        ''' <summary>
        ''' Index 26 is EnderecoIP.
        ''' </summary>
        Public Shared ReadOnly Property EnderecoIPColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(26)
            End Get
        End Property

        ''' <summary>
        ''' Index 27 is CreatedOn, the first of the four closing columns.
        ''' </summary>
        Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(27)
            End Get
        End Property

        ''' <summary>
        ''' Index 28 is CreatedBy.
        ''' </summary>
        Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(28)
            End Get
        End Property

        ''' <summary>
        ''' Index 29 is ModifiedOn, the last DateTime column.
        ''' </summary>
        Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(29)
            End Get
        End Property

        ''' <summary>
        ''' Index 30 is ModifiedBy, the highest valid index. Schema.Columns(31) would be past the
        ''' end of the 31-column collection.
        ''' </summary>
        Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(30)
            End Get
        End Property

#End Region

    End Class

End Namespace
