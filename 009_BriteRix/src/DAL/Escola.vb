' Maps one row of the D_Escola table to a SubSonic ActiveRecord object. A lazily built,
' provider-registered schema describes 38 columns, typed properties read and write those columns
' through the names in the Columns structure, and shared Insert and Update helpers save a whole
' row from a flat argument list. Every constructor calls SetSQLProps first, then either marks the
' record new or loads it by key or by a column match. Nullable integer, date and boolean columns
' appear as non-nullable values, each paired with a HasValue property that reports or sets the
' database null. The typed Column properties fetch schema columns by position, so the order in
' which GetTableSchema adds columns is part of the contract.
Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL

    ''' <summary>
    ''' This is an ActiveRecord class which wraps the D_Escola table.
    ''' </summary>
    <Serializable()> _
    Public Class Escola
        Inherits ActiveRecord(Of Escola)
#Region "Default Settings"
        ''' <summary>
        ''' Shared defaulting step for the parameterless, key and column-value constructors; it only
        ''' forwards to the ActiveRecord base SetDefaults, and the Boolean constructor skips it.
        ''' </summary>
        Private Sub InitSetDefaults()
            SetDefaults()
        End Sub

#End Region

#Region "Constructors"
        ''' <summary>
        ''' Creates an unsaved record. SetSQLProps runs first so the table schema exists before
        ''' defaults are applied, and MarkNew comes last so that a later Save inserts a row instead
        ''' of updating one; Insert relies on this constructor for exactly that.
        ''' </summary>
        Public Sub New()
            SetSQLProps()
            InitSetDefaults()
            MarkNew()
        End Sub
        ''' <summary>
        ''' Alternative new-record constructor that never calls InitSetDefaults. When
        ''' useDatabaseDefaults is True, ForceDefaults runs instead; when False, no defaulting step
        ''' runs at all. MarkNew is still called in both cases, so Save will insert.
        ''' </summary>
        Public Sub New(ByVal useDatabaseDefaults As Boolean)
            SetSQLProps()
            If useDatabaseDefaults Then
                ForceDefaults()
            End If
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads an existing row whose PK_Escola matches keyID. Schema setup and defaults come
        ''' first because LoadByKey works against the registered table; no MarkNew call is made, so
        ''' the record's new or existing state is left to the load.
        ''' </summary>
        Public Sub New(ByVal keyID As Object)
            SetSQLProps()
            InitSetDefaults()
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads by an arbitrary column instead of the key, for example New
        ''' Escola(Escola.Columns.CodigoEscola, 1234) filters on the CodigoEscola column. Take names
        ''' from the Columns structure so the spelling matches the schema, such as FK_DRE rather
        ''' than Fk_Dre.
        ''' </summary>
        Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
            SetSQLProps()
            InitSetDefaults()
            LoadByParam(columnName, columnValue)
        End Sub

#End Region

#Region "Schema and Query Accessor"
        ''' <summary>
        ''' Every constructor and the Schema getter come through here; it only delegates to
        ''' GetTableSchema, which skips all work once the schema is initialized, so calling it on
        ''' each construction stays inexpensive.
        ''' </summary>
        Protected Shared Sub SetSQLProps()
            GetTableSchema()
        End Sub

        ''' <summary>
        ''' Lazily exposes the shared table definition. CreateQuery and every typed Column property
        ''' read through this getter, so they work even if no Escola has been constructed yet in the
        ''' process.
        ''' </summary>
        Public Shared ReadOnly Property Schema() As TableSchema.Table
            Get
                ' BaseSchema is only assigned at the end of GetTableSchema, so Nothing here means
                ' the definition has not been built yet.
                If BaseSchema Is Nothing Then
                    SetSQLProps()
                End If
                Return BaseSchema
            End Get
        End Property

        ''' <summary>
        ''' Builds the D_Escola definition only while IsSchemaInitialized is false: 38 columns are
        ''' added in a fixed order, and the result is stored in BaseSchema and registered with the
        ''' provider. The Add order is a contract because the typed Column properties read by
        ''' position; for example, index 10 resolves to Email because Email is the eleventh column
        ''' added.
        ''' </summary>
        Private Shared Sub GetTableSchema()
            If Not IsSchemaInitialized Then
                'Schema declaration
                Dim schemaTable As New TableSchema.Table("D_Escola", TableType.Table, DataService.GetInstance("SubSonicProvider"))
                ' The column collection starts empty. Each block below creates a column bound to
                ' schemaTable, fills in its metadata and appends it, so the block order fixes each
                ' column's index.
                schemaTable.Columns = New TableSchema.TableColumnCollection()
                schemaTable.SchemaName = "dbo"
                'columns

                Dim colvarPk_Escola As New TableSchema.TableColumn(schemaTable)
                colvarPk_Escola.ColumnName = "PK_Escola"
                colvarPk_Escola.DataType = DbType.Int32
                colvarPk_Escola.MaxLength = 0
                colvarPk_Escola.AutoIncrement = True
                colvarPk_Escola.IsNullable = False
                colvarPk_Escola.IsPrimaryKey = True
                colvarPk_Escola.IsForeignKey = False
                colvarPk_Escola.IsReadOnly = False
                schemaTable.Columns.Add(colvarPk_Escola)

                ' Although named as foreign keys, FK_EscolaMISI and every other FK_ column are
                ' declared with IsForeignKey False, so this schema defines no relation to other
                ' tables. MaxLength is left at 0 for every Int32, DateTime and Boolean column.
                Dim colvarFk_EscolaMISI As New TableSchema.TableColumn(schemaTable)
                colvarFk_EscolaMISI.ColumnName = "FK_EscolaMISI"
                colvarFk_EscolaMISI.DataType = DbType.Int32
                colvarFk_EscolaMISI.MaxLength = 0
                colvarFk_EscolaMISI.AutoIncrement = False
                colvarFk_EscolaMISI.IsNullable = True
                colvarFk_EscolaMISI.IsPrimaryKey = False
                colvarFk_EscolaMISI.IsForeignKey = False
                colvarFk_EscolaMISI.IsReadOnly = False
                schemaTable.Columns.Add(colvarFk_EscolaMISI)

                ' CodCliente is an ANSI string capped at 50 characters. That is the most common
                ' text length in this table, shared by the phone, fax and email columns,
                ' PortariaEscola, NIB, NumAlvara, NISS, NumCGA, CreatedBy and ModifiedBy.
                Dim colvarCodCliente As New TableSchema.TableColumn(schemaTable)
                colvarCodCliente.ColumnName = "CodCliente"
                colvarCodCliente.DataType = DbType.AnsiString
                colvarCodCliente.MaxLength = 50
                colvarCodCliente.AutoIncrement = False
                colvarCodCliente.IsNullable = True
                colvarCodCliente.IsPrimaryKey = False
                colvarCodCliente.IsForeignKey = False
                colvarCodCliente.IsReadOnly = False
                schemaTable.Columns.Add(colvarCodCliente)

                ' The database spelling is FK_DRE, while the property and Columns field are
                ' Fk_Dre. Every read and write goes through Columns.Fk_Dre, whose value must keep
                ' matching this ColumnName.
                Dim colvarFk_Dre As New TableSchema.TableColumn(schemaTable)
                colvarFk_Dre.ColumnName = "FK_DRE"
                colvarFk_Dre.DataType = DbType.Int32
                colvarFk_Dre.MaxLength = 0
                colvarFk_Dre.AutoIncrement = False
                colvarFk_Dre.IsNullable = True
                colvarFk_Dre.IsPrimaryKey = False
                colvarFk_Dre.IsForeignKey = False
                colvarFk_Dre.IsReadOnly = False
                schemaTable.Columns.Add(colvarFk_Dre)

                ' FK_CAE follows the same pattern as FK_DRE: upper-case in the database,
                ' mixed-case Fk_Cae in code, and a nullable Int32.
                Dim colvarFk_Cae As New TableSchema.TableColumn(schemaTable)
                colvarFk_Cae.ColumnName = "FK_CAE"
                colvarFk_Cae.DataType = DbType.Int32
                colvarFk_Cae.MaxLength = 0
                colvarFk_Cae.AutoIncrement = False
                colvarFk_Cae.IsNullable = True
                colvarFk_Cae.IsPrimaryKey = False
                colvarFk_Cae.IsForeignKey = False
                colvarFk_Cae.IsReadOnly = False
                schemaTable.Columns.Add(colvarFk_Cae)

                ' Morada takes up to 255 characters, the largest text length here, shared with
                ' ObsPortaria, NomeOrgaoGestao, NomeServicosAdm and NomeImpressao.
                Dim colvarMorada As New TableSchema.TableColumn(schemaTable)
                colvarMorada.ColumnName = "Morada"
                colvarMorada.DataType = DbType.AnsiString
                colvarMorada.MaxLength = 255
                colvarMorada.AutoIncrement = False
                colvarMorada.IsNullable = True
                colvarMorada.IsPrimaryKey = False
                colvarMorada.IsForeignKey = False
                colvarMorada.IsReadOnly = False
                schemaTable.Columns.Add(colvarMorada)

                ' Nullable Int32 like the other FK_ columns. Its property turns a database null
                ' into 0, so Fk_CodigoPostalHasValue is needed to tell the two apart.
                Dim colvarFk_CodigoPostal As New TableSchema.TableColumn(schemaTable)
                colvarFk_CodigoPostal.ColumnName = "FK_CodigoPostal"
                colvarFk_CodigoPostal.DataType = DbType.Int32
                colvarFk_CodigoPostal.MaxLength = 0
                colvarFk_CodigoPostal.AutoIncrement = False
                colvarFk_CodigoPostal.IsNullable = True
                colvarFk_CodigoPostal.IsPrimaryKey = False
                colvarFk_CodigoPostal.IsForeignKey = False
                colvarFk_CodigoPostal.IsReadOnly = False
                schemaTable.Columns.Add(colvarFk_CodigoPostal)

                ' Telefone, Telemovel, Fax and Email are four consecutive nullable 50-character
                ' ANSI strings at indexes 7 to 10; the schema constrains only their length, not
                ' their format.
                Dim colvarTelefone As New TableSchema.TableColumn(schemaTable)
                colvarTelefone.ColumnName = "Telefone"
                colvarTelefone.DataType = DbType.AnsiString
                colvarTelefone.MaxLength = 50
                colvarTelefone.AutoIncrement = False
                colvarTelefone.IsNullable = True
                colvarTelefone.IsPrimaryKey = False
                colvarTelefone.IsForeignKey = False
                colvarTelefone.IsReadOnly = False
                schemaTable.Columns.Add(colvarTelefone)

                Dim colvarTelemovel As New TableSchema.TableColumn(schemaTable)
                colvarTelemovel.ColumnName = "Telemovel"
                colvarTelemovel.DataType = DbType.AnsiString
                colvarTelemovel.MaxLength = 50
                colvarTelemovel.AutoIncrement = False
                colvarTelemovel.IsNullable = True
                colvarTelemovel.IsPrimaryKey = False
                colvarTelemovel.IsForeignKey = False
                colvarTelemovel.IsReadOnly = False
                schemaTable.Columns.Add(colvarTelemovel)

                Dim colvarFax As New TableSchema.TableColumn(schemaTable)
                colvarFax.ColumnName = "Fax"
                colvarFax.DataType = DbType.AnsiString
                colvarFax.MaxLength = 50
                colvarFax.AutoIncrement = False
                colvarFax.IsNullable = True
                colvarFax.IsPrimaryKey = False
                colvarFax.IsForeignKey = False
                colvarFax.IsReadOnly = False
                schemaTable.Columns.Add(colvarFax)

                Dim colvarEmail As New TableSchema.TableColumn(schemaTable)
                colvarEmail.ColumnName = "Email"
                colvarEmail.DataType = DbType.AnsiString
                colvarEmail.MaxLength = 50
                colvarEmail.AutoIncrement = False
                colvarEmail.IsNullable = True
                colvarEmail.IsPrimaryKey = False
                colvarEmail.IsForeignKey = False
                colvarEmail.IsReadOnly = False
                schemaTable.Columns.Add(colvarEmail)

                ' PortariaEscola, DataPortaria and ObsPortaria are three consecutive columns: a
                ' 50-character string, a nullable DateTime and a 255-character string.
                Dim colvarPortariaEscola As New TableSchema.TableColumn(schemaTable)
                colvarPortariaEscola.ColumnName = "PortariaEscola"
                colvarPortariaEscola.DataType = DbType.AnsiString
                colvarPortariaEscola.MaxLength = 50
                colvarPortariaEscola.AutoIncrement = False
                colvarPortariaEscola.IsNullable = True
                colvarPortariaEscola.IsPrimaryKey = False
                colvarPortariaEscola.IsForeignKey = False
                colvarPortariaEscola.IsReadOnly = False
                schemaTable.Columns.Add(colvarPortariaEscola)

                ' DataPortaria is the first DateTime column, and its property substitutes 1
                ' January 1900 when the database holds null.
                Dim colvarDataPortaria As New TableSchema.TableColumn(schemaTable)
                colvarDataPortaria.ColumnName = "DataPortaria"
                colvarDataPortaria.DataType = DbType.DateTime
                colvarDataPortaria.MaxLength = 0
                colvarDataPortaria.AutoIncrement = False
                colvarDataPortaria.IsNullable = True
                colvarDataPortaria.IsPrimaryKey = False
                colvarDataPortaria.IsForeignKey = False
                colvarDataPortaria.IsReadOnly = False
                schemaTable.Columns.Add(colvarDataPortaria)

                Dim colvarObsPortaria As New TableSchema.TableColumn(schemaTable)
                colvarObsPortaria.ColumnName = "ObsPortaria"
                colvarObsPortaria.DataType = DbType.AnsiString
                colvarObsPortaria.MaxLength = 255
                colvarObsPortaria.AutoIncrement = False
                colvarObsPortaria.IsNullable = True
                colvarObsPortaria.IsPrimaryKey = False
                colvarObsPortaria.IsForeignKey = False
                colvarObsPortaria.IsReadOnly = False
                schemaTable.Columns.Add(colvarObsPortaria)

                ' FK_Distrito, FK_Concelho and FK_Freguesia are three independent nullable Int32
                ' columns at indexes 14 to 16; nothing in the schema ties their values to each
                ' other.
                Dim colvarFk_Distrito As New TableSchema.TableColumn(schemaTable)
                colvarFk_Distrito.ColumnName = "FK_Distrito"
                colvarFk_Distrito.DataType = DbType.Int32
                colvarFk_Distrito.MaxLength = 0
                colvarFk_Distrito.AutoIncrement = False
                colvarFk_Distrito.IsNullable = True
                colvarFk_Distrito.IsPrimaryKey = False
                colvarFk_Distrito.IsForeignKey = False
                colvarFk_Distrito.IsReadOnly = False
                schemaTable.Columns.Add(colvarFk_Distrito)

                Dim colvarFk_Concelho As New TableSchema.TableColumn(schemaTable)
                colvarFk_Concelho.ColumnName = "FK_Concelho"
                colvarFk_Concelho.DataType = DbType.Int32
                colvarFk_Concelho.MaxLength = 0
                colvarFk_Concelho.AutoIncrement = False
                colvarFk_Concelho.IsNullable = True
                colvarFk_Concelho.IsPrimaryKey = False
                colvarFk_Concelho.IsForeignKey = False
                colvarFk_Concelho.IsReadOnly = False
                schemaTable.Columns.Add(colvarFk_Concelho)

                Dim colvarFk_Freguesia As New TableSchema.TableColumn(schemaTable)
                colvarFk_Freguesia.ColumnName = "FK_Freguesia"
                colvarFk_Freguesia.DataType = DbType.Int32
                colvarFk_Freguesia.MaxLength = 0
                colvarFk_Freguesia.AutoIncrement = False
                colvarFk_Freguesia.IsNullable = True
                colvarFk_Freguesia.IsPrimaryKey = False
                colvarFk_Freguesia.IsForeignKey = False
                colvarFk_Freguesia.IsReadOnly = False
                schemaTable.Columns.Add(colvarFk_Freguesia)

                ' FK_OrgaoGestao is followed by NomeOrgaoGestao and SexoOrgaoGestao at indexes 17
                ' to 19. The same three-column shape repeats for ServicosAdm at indexes 20 to 22.
                Dim colvarFk_OrgaoGestao As New TableSchema.TableColumn(schemaTable)
                colvarFk_OrgaoGestao.ColumnName = "FK_OrgaoGestao"
                colvarFk_OrgaoGestao.DataType = DbType.Int32
                colvarFk_OrgaoGestao.MaxLength = 0
                colvarFk_OrgaoGestao.AutoIncrement = False
                colvarFk_OrgaoGestao.IsNullable = True
                colvarFk_OrgaoGestao.IsPrimaryKey = False
                colvarFk_OrgaoGestao.IsForeignKey = False
                colvarFk_OrgaoGestao.IsReadOnly = False
                schemaTable.Columns.Add(colvarFk_OrgaoGestao)

                Dim colvarNomeOrgaoGestao As New TableSchema.TableColumn(schemaTable)
                colvarNomeOrgaoGestao.ColumnName = "NomeOrgaoGestao"
                colvarNomeOrgaoGestao.DataType = DbType.AnsiString
                colvarNomeOrgaoGestao.MaxLength = 255
                colvarNomeOrgaoGestao.AutoIncrement = False
                colvarNomeOrgaoGestao.IsNullable = True
                colvarNomeOrgaoGestao.IsPrimaryKey = False
                colvarNomeOrgaoGestao.IsForeignKey = False
                colvarNomeOrgaoGestao.IsReadOnly = False
                schemaTable.Columns.Add(colvarNomeOrgaoGestao)

                ' SexoOrgaoGestao allows only 2 characters, the smallest text length in the table,
                ' matched by SexoServicosAdm.
                Dim colvarSexoOrgaoGestao As New TableSchema.TableColumn(schemaTable)
                colvarSexoOrgaoGestao.ColumnName = "SexoOrgaoGestao"
                colvarSexoOrgaoGestao.DataType = DbType.AnsiString
                colvarSexoOrgaoGestao.MaxLength = 2
                colvarSexoOrgaoGestao.AutoIncrement = False
                colvarSexoOrgaoGestao.IsNullable = True
                colvarSexoOrgaoGestao.IsPrimaryKey = False
                colvarSexoOrgaoGestao.IsForeignKey = False
                colvarSexoOrgaoGestao.IsReadOnly = False
                schemaTable.Columns.Add(colvarSexoOrgaoGestao)

                Dim colvarFk_ServicosAdm As New TableSchema.TableColumn(schemaTable)
                colvarFk_ServicosAdm.ColumnName = "FK_ServicosAdm"
                colvarFk_ServicosAdm.DataType = DbType.Int32
                colvarFk_ServicosAdm.MaxLength = 0
                colvarFk_ServicosAdm.AutoIncrement = False
                colvarFk_ServicosAdm.IsNullable = True
                colvarFk_ServicosAdm.IsPrimaryKey = False
                colvarFk_ServicosAdm.IsForeignKey = False
                colvarFk_ServicosAdm.IsReadOnly = False
                schemaTable.Columns.Add(colvarFk_ServicosAdm)

                Dim colvarNomeServicosAdm As New TableSchema.TableColumn(schemaTable)
                colvarNomeServicosAdm.ColumnName = "NomeServicosAdm"
                colvarNomeServicosAdm.DataType = DbType.AnsiString
                colvarNomeServicosAdm.MaxLength = 255
                colvarNomeServicosAdm.AutoIncrement = False
                colvarNomeServicosAdm.IsNullable = True
                colvarNomeServicosAdm.IsPrimaryKey = False
                colvarNomeServicosAdm.IsForeignKey = False
                colvarNomeServicosAdm.IsReadOnly = False
                schemaTable.Columns.Add(colvarNomeServicosAdm)

                Dim colvarSexoServicosAdm As New TableSchema.TableColumn(schemaTable)
                colvarSexoServicosAdm.ColumnName = "SexoServicosAdm"
                colvarSexoServicosAdm.DataType = DbType.AnsiString
                colvarSexoServicosAdm.MaxLength = 2
                colvarSexoServicosAdm.AutoIncrement = False
                colvarSexoServicosAdm.IsNullable = True
                colvarSexoServicosAdm.IsPrimaryKey = False
                colvarSexoServicosAdm.IsForeignKey = False
                colvarSexoServicosAdm.IsReadOnly = False
                schemaTable.Columns.Add(colvarSexoServicosAdm)

                ' NIF is stored as Int32 rather than text, so its largest storable value is
                ' 2,147,483,647 and leading zeros are not kept. NIB, NISS and NumCGA, by contrast,
                ' are 50-character strings.
                Dim colvarNif As New TableSchema.TableColumn(schemaTable)
                colvarNif.ColumnName = "NIF"
                colvarNif.DataType = DbType.Int32
                colvarNif.MaxLength = 0
                colvarNif.AutoIncrement = False
                colvarNif.IsNullable = True
                colvarNif.IsPrimaryKey = False
                colvarNif.IsForeignKey = False
                colvarNif.IsReadOnly = False
                schemaTable.Columns.Add(colvarNif)

                Dim colvarNib As New TableSchema.TableColumn(schemaTable)
                colvarNib.ColumnName = "NIB"
                colvarNib.DataType = DbType.AnsiString
                colvarNib.MaxLength = 50
                colvarNib.AutoIncrement = False
                colvarNib.IsNullable = True
                colvarNib.IsPrimaryKey = False
                colvarNib.IsForeignKey = False
                colvarNib.IsReadOnly = False
                schemaTable.Columns.Add(colvarNib)

                Dim colvarFk_Natureza As New TableSchema.TableColumn(schemaTable)
                colvarFk_Natureza.ColumnName = "FK_Natureza"
                colvarFk_Natureza.DataType = DbType.Int32
                colvarFk_Natureza.MaxLength = 0
                colvarFk_Natureza.AutoIncrement = False
                colvarFk_Natureza.IsNullable = True
                colvarFk_Natureza.IsPrimaryKey = False
                colvarFk_Natureza.IsForeignKey = False
                colvarFk_Natureza.IsReadOnly = False
                schemaTable.Columns.Add(colvarFk_Natureza)

                Dim colvarNumAlvara As New TableSchema.TableColumn(schemaTable)
                colvarNumAlvara.ColumnName = "NumAlvara"
                colvarNumAlvara.DataType = DbType.AnsiString
                colvarNumAlvara.MaxLength = 50
                colvarNumAlvara.AutoIncrement = False
                colvarNumAlvara.IsNullable = True
                colvarNumAlvara.IsPrimaryKey = False
                colvarNumAlvara.IsForeignKey = False
                colvarNumAlvara.IsReadOnly = False
                schemaTable.Columns.Add(colvarNumAlvara)

                ' InicioActividade is a nullable DateTime, read back as 1 January 1900 when null.
                ' DataPortaria, CreatedOn and ModifiedOn use the same placeholder.
                Dim colvarInicioActividade As New TableSchema.TableColumn(schemaTable)
                colvarInicioActividade.ColumnName = "InicioActividade"
                colvarInicioActividade.DataType = DbType.DateTime
                colvarInicioActividade.MaxLength = 0
                colvarInicioActividade.AutoIncrement = False
                colvarInicioActividade.IsNullable = True
                colvarInicioActividade.IsPrimaryKey = False
                colvarInicioActividade.IsForeignKey = False
                colvarInicioActividade.IsReadOnly = False
                schemaTable.Columns.Add(colvarInicioActividade)

                Dim colvarNomeImpressao As New TableSchema.TableColumn(schemaTable)
                colvarNomeImpressao.ColumnName = "NomeImpressao"
                colvarNomeImpressao.DataType = DbType.AnsiString
                colvarNomeImpressao.MaxLength = 255
                colvarNomeImpressao.AutoIncrement = False
                colvarNomeImpressao.IsNullable = True
                colvarNomeImpressao.IsPrimaryKey = False
                colvarNomeImpressao.IsForeignKey = False
                colvarNomeImpressao.IsReadOnly = False
                schemaTable.Columns.Add(colvarNomeImpressao)

                ' CreatedOn and ModifiedOn are nullable DateTime columns, and CreatedBy and
                ' ModifiedBy are nullable 50-character strings. Insert and Update set all four
                ' from their arguments before calling Save.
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

                Dim colvarModifiedBy As New TableSchema.TableColumn(schemaTable)
                colvarModifiedBy.ColumnName = "ModifiedBy"
                colvarModifiedBy.DataType = DbType.AnsiString
                colvarModifiedBy.MaxLength = 50
                colvarModifiedBy.AutoIncrement = False
                colvarModifiedBy.IsNullable = True
                colvarModifiedBy.IsPrimaryKey = False
                colvarModifiedBy.IsForeignKey = False
                colvarModifiedBy.IsReadOnly = False
                schemaTable.Columns.Add(colvarModifiedBy)

                ' EscolaPrivada and ImprimeFreguesiaNosMapas are the only Boolean columns, both
                ' nullable, and their properties read null as False.
                Dim colvarEscolaPrivada As New TableSchema.TableColumn(schemaTable)
                colvarEscolaPrivada.ColumnName = "EscolaPrivada"
                colvarEscolaPrivada.DataType = DbType.Boolean
                colvarEscolaPrivada.MaxLength = 0
                colvarEscolaPrivada.AutoIncrement = False
                colvarEscolaPrivada.IsNullable = True
                colvarEscolaPrivada.IsPrimaryKey = False
                colvarEscolaPrivada.IsForeignKey = False
                colvarEscolaPrivada.IsReadOnly = False
                schemaTable.Columns.Add(colvarEscolaPrivada)

                Dim colvarNiss As New TableSchema.TableColumn(schemaTable)
                colvarNiss.ColumnName = "NISS"
                colvarNiss.DataType = DbType.AnsiString
                colvarNiss.MaxLength = 50
                colvarNiss.AutoIncrement = False
                colvarNiss.IsNullable = True
                colvarNiss.IsPrimaryKey = False
                colvarNiss.IsForeignKey = False
                colvarNiss.IsReadOnly = False
                schemaTable.Columns.Add(colvarNiss)

                Dim colvarNumCGA As New TableSchema.TableColumn(schemaTable)
                colvarNumCGA.ColumnName = "NumCGA"
                colvarNumCGA.DataType = DbType.AnsiString
                colvarNumCGA.MaxLength = 50
                colvarNumCGA.AutoIncrement = False
                colvarNumCGA.IsNullable = True
                colvarNumCGA.IsPrimaryKey = False
                colvarNumCGA.IsForeignKey = False
                colvarNumCGA.IsReadOnly = False
                schemaTable.Columns.Add(colvarNumCGA)

                ' CodigoEscola is a nullable Int32 held separately from the auto-incremented
                ' PK_Escola.
                Dim colvarCodigoEscola As New TableSchema.TableColumn(schemaTable)
                colvarCodigoEscola.ColumnName = "CodigoEscola"
                colvarCodigoEscola.DataType = DbType.Int32
                colvarCodigoEscola.MaxLength = 0
                colvarCodigoEscola.AutoIncrement = False
                colvarCodigoEscola.IsNullable = True
                colvarCodigoEscola.IsPrimaryKey = False
                colvarCodigoEscola.IsForeignKey = False
                colvarCodigoEscola.IsReadOnly = False
                schemaTable.Columns.Add(colvarCodigoEscola)

                ' Added last, so it sits at index 37, the highest position read by the typed
                ' Column properties.
                Dim colvarImprimeFreguesiaNosMapas As New TableSchema.TableColumn(schemaTable)
                colvarImprimeFreguesiaNosMapas.ColumnName = "ImprimeFreguesiaNosMapas"
                colvarImprimeFreguesiaNosMapas.DataType = DbType.Boolean
                colvarImprimeFreguesiaNosMapas.MaxLength = 0
                colvarImprimeFreguesiaNosMapas.AutoIncrement = False
                colvarImprimeFreguesiaNosMapas.IsNullable = True
                colvarImprimeFreguesiaNosMapas.IsPrimaryKey = False
                colvarImprimeFreguesiaNosMapas.IsForeignKey = False
                colvarImprimeFreguesiaNosMapas.IsReadOnly = False
                schemaTable.Columns.Add(colvarImprimeFreguesiaNosMapas)

                ' Stores the finished table in the shared BaseSchema that Schema returns. The
                ' provider registration that follows makes the table known by name to that
                ' provider.
                BaseSchema = schemaTable
                'add this schema to the provider
                'so we can query it later
                DataService.Providers("SubSonicProvider").AddSchema("D_Escola", schemaTable)
            End If
        End Sub

#End Region

#Region "Query Accessor"
        ''' <summary>
        ''' Builds a SubSonic Query over D_Escola. Reading Schema first guarantees that the table
        ''' definition exists even if no Escola has been constructed.
        ''' </summary>
        Public Shared Function CreateQuery() As Query
            Return New Query(Schema)
        End Function
#End Region

#Region "Properties"

        ''' <summary>
        ''' Primary key read as a plain Integer. Assigning it does not by itself make Save update an
        ''' existing row; Update also clears IsNew after setting it.
        ''' </summary>
        <XmlAttribute("Pk_Escola")> _
        Public Property Pk_Escola() As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Escola)
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Pk_Escola, value)
            End Set
        End Property

        ''' <summary>
        ''' A VB Integer property that returns Nothing yields 0, so a null FK_EscolaMISI reads as 0
        ''' and cannot be told apart from a stored 0 here; check Fk_EscolaMISIHasValue for that. The
        ''' setter always writes a non-null number.
        ''' </summary>
        <XmlAttribute("Fk_EscolaMISI")> _
        Public Property [Fk_EscolaMISI]() As Integer
            Get
                Dim varFk_EscolaMISI As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_EscolaMISI)
                If Not varFk_EscolaMISI.HasValue Then
                    Return Nothing
                Else
                    Return varFk_EscolaMISI.Value
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_EscolaMISI, value)
            End Set
        End Property
        ''' <summary>
        ''' XmlIgnore keeps this flag out of serialized XML, so a null FK_EscolaMISI is written as 0
        ''' and comes back as a non-null 0 on deserialization. The getter tests for a non-null
        ''' value, and setting False writes a database null.
        ''' </summary>
        <XmlIgnore()> _
        Public Property [Fk_EscolaMISIHasValue]() As Boolean
            Get
                Return Not (GetColumnValue(Of Integer?)(Columns.Fk_EscolaMISI) Is Nothing)
            End Get
            Set(ByVal value As Boolean)
                Dim varFk_EscolaMISI As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_EscolaMISI)
                If Not value Then
                    SetColumnValue(Columns.Fk_EscolaMISI, Nothing)
                Else
                    ' value is already True in this branch, so only the null test decides the
                    ' result: a stored 42 stays 42, while a null becomes 0, the same number the
                    ' getter already reported.
                    If value And varFk_EscolaMISI Is Nothing Then
                        SetColumnValue(Columns.Fk_EscolaMISI, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Text columns pass straight through with no default and no length check here, so a value
        ''' longer than the schema's 50 characters reaches Save unchanged.
        ''' </summary>
        <XmlAttribute("CodCliente")> _
        Public Property CodCliente() As String
            Get
                Return GetColumnValue(Of String)(Columns.CodCliente)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.CodCliente, value)
            End Set
        End Property

        ''' <summary>
        ''' Reads FK_DRE with the same null-to-0 rule as Fk_EscolaMISI. Assigning Nothing to this
        ''' property stores 0, not null, because the parameter is a non-nullable Integer.
        ''' </summary>
        <XmlAttribute("Fk_Dre")> _
        Public Property [Fk_Dre]() As Integer
            Get
                Dim varFk_DRE As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Dre)
                If Not varFk_DRE.HasValue Then
                    Return Nothing
                Else
                    Return varFk_DRE.Value
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_Dre, value)
            End Set
        End Property
        ''' <summary>
        ''' Setting this to False is the only way in this class to store null in FK_DRE. Setting
        ''' True writes 0 over a null column and changes nothing on a non-null one.
        ''' </summary>
        <XmlIgnore()> _
        Public Property [Fk_DreHasValue]() As Boolean
            Get
                Return Not (GetColumnValue(Of Integer?)(Columns.Fk_Dre) Is Nothing)
            End Get
            Set(ByVal value As Boolean)
                Dim varFk_DRE As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Dre)
                If Not value Then
                    SetColumnValue(Columns.Fk_Dre, Nothing)
                Else
                    If value And varFk_DRE Is Nothing Then
                        SetColumnValue(Columns.Fk_Dre, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Exposes nullable FK_CAE as an Integer; null reads as 0 until Fk_CaeHasValue is
        ''' consulted.
        ''' </summary>
        <XmlAttribute("Fk_Cae")> _
        Public Property [Fk_Cae]() As Integer
            Get
                Dim varFk_CAE As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Cae)
                If Not varFk_CAE.HasValue Then
                    Return Nothing
                Else
                    Return varFk_CAE.Value
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_Cae, value)
            End Set
        End Property
        ''' <summary>
        ''' Controls the nullness of FK_CAE independently of its number: False clears it to null,
        ''' while True fills a null with 0 and otherwise keeps the current value.
        ''' </summary>
        <XmlIgnore()> _
        Public Property [Fk_CaeHasValue]() As Boolean
            Get
                Return Not (GetColumnValue(Of Integer?)(Columns.Fk_Cae) Is Nothing)
            End Get
            Set(ByVal value As Boolean)
                Dim varFk_CAE As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Cae)
                If Not value Then
                    SetColumnValue(Columns.Fk_Cae, Nothing)
                Else
                    If value And varFk_CAE Is Nothing Then
                        SetColumnValue(Columns.Fk_Cae, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Morada passes through as text; the 255-character limit exists only in the schema.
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
        ''' Reads FK_CodigoPostal as an Integer, with null converted to 0 by the Return Nothing
        ''' branch.
        ''' </summary>
        <XmlAttribute("Fk_CodigoPostal")> _
        Public Property [Fk_CodigoPostal]() As Integer
            Get
                Dim varFk_CodigoPostal As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_CodigoPostal)
                If Not varFk_CodigoPostal.HasValue Then
                    Return Nothing
                Else
                    Return varFk_CodigoPostal.Value
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_CodigoPostal, value)
            End Set
        End Property
        ''' <summary>
        ''' Pair this flag with Fk_CodigoPostal whenever a stored 0 must be told apart from null in
        ''' FK_CodigoPostal.
        ''' </summary>
        <XmlIgnore()> _
        Public Property [Fk_CodigoPostalHasValue]() As Boolean
            Get
                Return Not (GetColumnValue(Of Integer?)(Columns.Fk_CodigoPostal) Is Nothing)
            End Get
            Set(ByVal value As Boolean)
                Dim varFk_CodigoPostal As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_CodigoPostal)
                If Not value Then
                    SetColumnValue(Columns.Fk_CodigoPostal, Nothing)
                Else
                    If value And varFk_CodigoPostal Is Nothing Then
                        SetColumnValue(Columns.Fk_CodigoPostal, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Telefone and the Telemovel, Fax and Email properties below map one-to-one to their
        ''' columns, with no conversion of empty or null text.
        ''' </summary>
        <XmlAttribute("Telefone")> _
        Public Property Telefone() As String
            Get
                Return GetColumnValue(Of String)(Columns.Telefone)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Telefone, value)
            End Set
        End Property

        <XmlAttribute("Telemovel")> _
        Public Property Telemovel() As String
            Get
                Return GetColumnValue(Of String)(Columns.Telemovel)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Telemovel, value)
            End Set
        End Property

        <XmlAttribute("Fax")> _
        Public Property Fax() As String
            Get
                Return GetColumnValue(Of String)(Columns.Fax)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Fax, value)
            End Set
        End Property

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
        ''' PortariaEscola is read and written as raw text, and no link to DataPortaria or
        ''' ObsPortaria is enforced.
        ''' </summary>
        <XmlAttribute("PortariaEscola")> _
        Public Property PortariaEscola() As String
            Get
                Return GetColumnValue(Of String)(Columns.PortariaEscola)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.PortariaEscola, value)
            End Set
        End Property

        ''' <summary>
        ''' A null DataPortaria reads as 1 January 1900 rather than DateTime.MinValue, so a stored
        ''' 1900-01-01 looks the same as null unless DataPortariaHasValue is checked.
        ''' </summary>
        <XmlAttribute("DataPortaria")> _
        Public Property DataPortaria() As DateTime
            Get
                Dim varDataPortaria As DateTime? = GetColumnValue(Of DateTime?)(Columns.DataPortaria)
                If Not varDataPortaria.HasValue Then
                    Return New DateTime(1900, 1, 1)
                Else
                    Return varDataPortaria.Value
                End If
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.DataPortaria, value)
            End Set
        End Property
        ''' <summary>
        ''' Setting True on a null date writes 1900-01-01, the placeholder the getter already
        ''' returned, so the visible value stays the same while the column stops being null. Setting
        ''' False writes null.
        ''' </summary>
        <XmlIgnore()> _
        Public Property [DataPortariaHasValue]() As Boolean
            Get
                Return Not (GetColumnValue(Of DateTime?)(Columns.DataPortaria) Is Nothing)
            End Get
            Set(ByVal value As Boolean)
                Dim varDataPortaria As DateTime? = GetColumnValue(Of DateTime?)(Columns.DataPortaria)
                If Not value Then
                    SetColumnValue(Columns.DataPortaria, Nothing)
                Else
                    If value And varDataPortaria Is Nothing Then
                        SetColumnValue(Columns.DataPortaria, New DateTime(1900, 1, 1))
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' ObsPortaria is plain text limited to 255 characters by the schema; the property adds
        ''' nothing on top.
        ''' </summary>
        <XmlAttribute("ObsPortaria")> _
        Public Property ObsPortaria() As String
            Get
                Return GetColumnValue(Of String)(Columns.ObsPortaria)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.ObsPortaria, value)
            End Set
        End Property

        ''' <summary>
        ''' Reads FK_Distrito with the usual null-to-0 rule; FK_Concelho and FK_Freguesia below
        ''' follow the same rule independently.
        ''' </summary>
        <XmlAttribute("Fk_Distrito")> _
        Public Property [Fk_Distrito]() As Integer
            Get
                Dim varFk_Distrito As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Distrito)
                If Not varFk_Distrito.HasValue Then
                    Return Nothing
                Else
                    Return varFk_Distrito.Value
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_Distrito, value)
            End Set
        End Property
        ''' <summary>
        ''' Clearing this flag nulls only FK_Distrito. FK_Concelho and FK_Freguesia keep their
        ''' values, because nothing here cascades between them.
        ''' </summary>
        <XmlIgnore()> _
        Public Property [Fk_DistritoHasValue]() As Boolean
            Get
                Return Not (GetColumnValue(Of Integer?)(Columns.Fk_Distrito) Is Nothing)
            End Get
            Set(ByVal value As Boolean)
                Dim varFk_Distrito As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Distrito)
                If Not value Then
                    SetColumnValue(Columns.Fk_Distrito, Nothing)
                Else
                    If value And varFk_Distrito Is Nothing Then
                        SetColumnValue(Columns.Fk_Distrito, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Exposes FK_Concelho as an Integer, so a 0 may mean either a stored 0 or null.
        ''' </summary>
        <XmlAttribute("Fk_Concelho")> _
        Public Property [Fk_Concelho]() As Integer
            Get
                Dim varFk_Concelho As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Concelho)
                If Not varFk_Concelho.HasValue Then
                    Return Nothing
                Else
                    Return varFk_Concelho.Value
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_Concelho, value)
            End Set
        End Property
        ''' <summary>
        ''' False stores null in FK_Concelho; True fills a null with 0 and leaves any other value as
        ''' it is.
        ''' </summary>
        <XmlIgnore()> _
        Public Property [Fk_ConcelhoHasValue]() As Boolean
            Get
                Return Not (GetColumnValue(Of Integer?)(Columns.Fk_Concelho) Is Nothing)
            End Get
            Set(ByVal value As Boolean)
                Dim varFk_Concelho As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Concelho)
                If Not value Then
                    SetColumnValue(Columns.Fk_Concelho, Nothing)
                Else
                    If value And varFk_Concelho Is Nothing Then
                        SetColumnValue(Columns.Fk_Concelho, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Exposes FK_Freguesia as an Integer; check Fk_FreguesiaHasValue before treating 0 as a
        ''' real value.
        ''' </summary>
        <XmlAttribute("Fk_Freguesia")> _
        Public Property [Fk_Freguesia]() As Integer
            Get
                Dim varFk_Freguesia As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Freguesia)
                If Not varFk_Freguesia.HasValue Then
                    Return Nothing
                Else
                    Return varFk_Freguesia.Value
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_Freguesia, value)
            End Set
        End Property
        ''' <summary>
        ''' Applies the same setter behaviour as the other HasValue flags to FK_Freguesia.
        ''' </summary>
        <XmlIgnore()> _
        Public Property [Fk_FreguesiaHasValue]() As Boolean
            Get
                Return Not (GetColumnValue(Of Integer?)(Columns.Fk_Freguesia) Is Nothing)
            End Get
            Set(ByVal value As Boolean)
                Dim varFk_Freguesia As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Freguesia)
                If Not value Then
                    SetColumnValue(Columns.Fk_Freguesia, Nothing)
                Else
                    If value And varFk_Freguesia Is Nothing Then
                        SetColumnValue(Columns.Fk_Freguesia, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Exposes FK_OrgaoGestao as an Integer, with null reported as 0.
        ''' </summary>
        <XmlAttribute("Fk_OrgaoGestao")> _
        Public Property [Fk_OrgaoGestao]() As Integer
            Get
                Dim varFk_OrgaoGestao As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_OrgaoGestao)
                If Not varFk_OrgaoGestao.HasValue Then
                    Return Nothing
                Else
                    Return varFk_OrgaoGestao.Value
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_OrgaoGestao, value)
            End Set
        End Property
        ''' <summary>
        ''' Null control for FK_OrgaoGestao; NomeOrgaoGestao and SexoOrgaoGestao are not touched
        ''' when it changes.
        ''' </summary>
        <XmlIgnore()> _
        Public Property [Fk_OrgaoGestaoHasValue]() As Boolean
            Get
                Return Not (GetColumnValue(Of Integer?)(Columns.Fk_OrgaoGestao) Is Nothing)
            End Get
            Set(ByVal value As Boolean)
                Dim varFk_OrgaoGestao As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_OrgaoGestao)
                If Not value Then
                    SetColumnValue(Columns.Fk_OrgaoGestao, Nothing)
                Else
                    If value And varFk_OrgaoGestao Is Nothing Then
                        SetColumnValue(Columns.Fk_OrgaoGestao, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' NomeOrgaoGestao is stored independently of FK_OrgaoGestao, and neither property updates
        ''' the other.
        ''' </summary>
        <XmlAttribute("NomeOrgaoGestao")> _
        Public Property NomeOrgaoGestao() As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeOrgaoGestao)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.NomeOrgaoGestao, value)
            End Set
        End Property

        ''' <summary>
        ''' The schema caps SexoOrgaoGestao at 2 characters, but this property passes any string
        ''' through.
        ''' </summary>
        <XmlAttribute("SexoOrgaoGestao")> _
        Public Property SexoOrgaoGestao() As String
            Get
                Return GetColumnValue(Of String)(Columns.SexoOrgaoGestao)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.SexoOrgaoGestao, value)
            End Set
        End Property

        ''' <summary>
        ''' Exposes FK_ServicosAdm as an Integer; a null reads as 0.
        ''' </summary>
        <XmlAttribute("Fk_ServicosAdm")> _
        Public Property [Fk_ServicosAdm]() As Integer
            Get
                Dim varFk_ServicosAdm As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_ServicosAdm)
                If Not varFk_ServicosAdm.HasValue Then
                    Return Nothing
                Else
                    Return varFk_ServicosAdm.Value
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_ServicosAdm, value)
            End Set
        End Property
        ''' <summary>
        ''' False writes null to FK_ServicosAdm; True writes 0 only if the column is currently null.
        ''' </summary>
        <XmlIgnore()> _
        Public Property [Fk_ServicosAdmHasValue]() As Boolean
            Get
                Return Not (GetColumnValue(Of Integer?)(Columns.Fk_ServicosAdm) Is Nothing)
            End Get
            Set(ByVal value As Boolean)
                Dim varFk_ServicosAdm As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_ServicosAdm)
                If Not value Then
                    SetColumnValue(Columns.Fk_ServicosAdm, Nothing)
                Else
                    If value And varFk_ServicosAdm Is Nothing Then
                        SetColumnValue(Columns.Fk_ServicosAdm, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' NomeServicosAdm is text, limited to 255 characters by the schema and independent of
        ''' FK_ServicosAdm.
        ''' </summary>
        <XmlAttribute("NomeServicosAdm")> _
        Public Property NomeServicosAdm() As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeServicosAdm)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.NomeServicosAdm, value)
            End Set
        End Property

        ''' <summary>
        ''' Like SexoOrgaoGestao, SexoServicosAdm is limited to 2 characters only by the schema.
        ''' </summary>
        <XmlAttribute("SexoServicosAdm")> _
        Public Property SexoServicosAdm() As String
            Get
                Return GetColumnValue(Of String)(Columns.SexoServicosAdm)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.SexoServicosAdm, value)
            End Set
        End Property

        ''' <summary>
        ''' Reads the Int32 NIF column, with null returned as 0. Setting Nif = Nothing therefore
        ''' stores 0, and NifHasValue = False is needed to store null.
        ''' </summary>
        <XmlAttribute("Nif")> _
        Public Property [Nif]() As Integer
            Get
                Dim varNif As Integer? = GetColumnValue(Of Integer?)(Columns.Nif)
                If Not varNif.HasValue Then
                    Return Nothing
                Else
                    Return varNif.Value
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Nif, value)
            End Set
        End Property
        ''' <summary>
        ''' Null control for NIF, which is otherwise indistinguishable from 0 when read through Nif.
        ''' </summary>
        <XmlIgnore()> _
        Public Property [NifHasValue]() As Boolean
            Get
                Return Not (GetColumnValue(Of Integer?)(Columns.Nif) Is Nothing)
            End Get
            Set(ByVal value As Boolean)
                Dim varNif As Integer? = GetColumnValue(Of Integer?)(Columns.Nif)
                If Not value Then
                    SetColumnValue(Columns.Nif, Nothing)
                Else
                    If value And varNif Is Nothing Then
                        SetColumnValue(Columns.Nif, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nib is text, not a number, so it keeps exactly the characters assigned, including
        ''' leading zeros, unlike Nif.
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
        ''' Exposes FK_Natureza as an Integer with the same null-to-0 read.
        ''' </summary>
        <XmlAttribute("Fk_Natureza")> _
        Public Property [Fk_Natureza]() As Integer
            Get
                Dim varFk_Natureza As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Natureza)
                If Not varFk_Natureza.HasValue Then
                    Return Nothing
                Else
                    Return varFk_Natureza.Value
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_Natureza, value)
            End Set
        End Property
        ''' <summary>
        ''' False nulls FK_Natureza; True writes 0 only over a null.
        ''' </summary>
        <XmlIgnore()> _
        Public Property [Fk_NaturezaHasValue]() As Boolean
            Get
                Return Not (GetColumnValue(Of Integer?)(Columns.Fk_Natureza) Is Nothing)
            End Get
            Set(ByVal value As Boolean)
                Dim varFk_Natureza As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Natureza)
                If Not value Then
                    SetColumnValue(Columns.Fk_Natureza, Nothing)
                Else
                    If value And varFk_Natureza Is Nothing Then
                        SetColumnValue(Columns.Fk_Natureza, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' NumAlvara passes through as text of up to 50 characters in the schema.
        ''' </summary>
        <XmlAttribute("NumAlvara")> _
        Public Property NumAlvara() As String
            Get
                Return GetColumnValue(Of String)(Columns.NumAlvara)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.NumAlvara, value)
            End Set
        End Property

        ''' <summary>
        ''' A null InicioActividade reads as 1 January 1900, like the other date properties in this
        ''' class.
        ''' </summary>
        <XmlAttribute("InicioActividade")> _
        Public Property InicioActividade() As DateTime
            Get
                Dim varInicioActividade As DateTime? = GetColumnValue(Of DateTime?)(Columns.InicioActividade)
                If Not varInicioActividade.HasValue Then
                    Return New DateTime(1900, 1, 1)
                Else
                    Return varInicioActividade.Value
                End If
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.InicioActividade, value)
            End Set
        End Property
        ''' <summary>
        ''' Setting True on a null InicioActividade stores 1900-01-01; setting False stores null.
        ''' </summary>
        <XmlIgnore()> _
        Public Property [InicioActividadeHasValue]() As Boolean
            Get
                Return Not (GetColumnValue(Of DateTime?)(Columns.InicioActividade) Is Nothing)
            End Get
            Set(ByVal value As Boolean)
                Dim varInicioActividade As DateTime? = GetColumnValue(Of DateTime?)(Columns.InicioActividade)
                If Not value Then
                    SetColumnValue(Columns.InicioActividade, Nothing)
                Else
                    If value And varInicioActividade Is Nothing Then
                        SetColumnValue(Columns.InicioActividade, New DateTime(1900, 1, 1))
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' NomeImpressao passes through as text, limited to 255 characters by the schema.
        ''' </summary>
        <XmlAttribute("NomeImpressao")> _
        Public Property NomeImpressao() As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeImpressao)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.NomeImpressao, value)
            End Set
        End Property

        ''' <summary>
        ''' CreatedOn reads as 1 January 1900 when null, so code looking for an unset value should
        ''' test CreatedOnHasValue rather than compare against DateTime.MinValue.
        ''' </summary>
        <XmlAttribute("CreatedOn")> _
        Public Property CreatedOn() As DateTime
            Get
                Dim varCreatedOn As DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
                If Not varCreatedOn.HasValue Then
                    Return New DateTime(1900, 1, 1)
                Else
                    Return varCreatedOn.Value
                End If
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.CreatedOn, value)
            End Set
        End Property
        ''' <summary>
        ''' Applies the same placeholder rule to CreatedOn: True fills a null with 1900-01-01, and
        ''' False writes null.
        ''' </summary>
        <XmlIgnore()> _
        Public Property [CreatedOnHasValue]() As Boolean
            Get
                Return Not (GetColumnValue(Of DateTime?)(Columns.CreatedOn) Is Nothing)
            End Get
            Set(ByVal value As Boolean)
                Dim varCreatedOn As DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
                If Not value Then
                    SetColumnValue(Columns.CreatedOn, Nothing)
                Else
                    If value And varCreatedOn Is Nothing Then
                        SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' CreatedBy holds whatever text is assigned; Insert and Update take it from their caller.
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
        ''' ModifiedOn uses the 1900-01-01 placeholder for null, like CreatedOn.
        ''' </summary>
        <XmlAttribute("ModifiedOn")> _
        Public Property ModifiedOn() As DateTime
            Get
                Dim varModifiedOn As DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
                If Not varModifiedOn.HasValue Then
                    Return New DateTime(1900, 1, 1)
                Else
                    Return varModifiedOn.Value
                End If
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.ModifiedOn, value)
            End Set
        End Property
        ''' <summary>
        ''' Null control for ModifiedOn, mirroring CreatedOnHasValue.
        ''' </summary>
        <XmlIgnore()> _
        Public Property [ModifiedOnHasValue]() As Boolean
            Get
                Return Not (GetColumnValue(Of DateTime?)(Columns.ModifiedOn) Is Nothing)
            End Get
            Set(ByVal value As Boolean)
                Dim varModifiedOn As DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
                If Not value Then
                    SetColumnValue(Columns.ModifiedOn, Nothing)
                Else
                    If value And varModifiedOn Is Nothing Then
                        SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' ModifiedBy passes through as text of up to 50 characters in the schema.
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
        ''' A null EscolaPrivada reads as False, so False could mean either a stored False or no
        ''' value; EscolaPrivadaHasValue tells which.
        ''' </summary>
        <XmlAttribute("EscolaPrivada")> _
        Public Property [EscolaPrivada]() As Boolean
            Get
                Dim varEscolaPrivada As Boolean? = GetColumnValue(Of Boolean?)(Columns.EscolaPrivada)
                If Not varEscolaPrivada.HasValue Then
                    Return False
                Else
                    Return varEscolaPrivada.Value
                End If
            End Get
            Set(ByVal value As Boolean)
                SetColumnValue(Columns.EscolaPrivada, value)
            End Set
        End Property
        ''' <summary>
        ''' Setting True on a null column stores False, matching what the getter already returned,
        ''' while setting False stores null rather than False.
        ''' </summary>
        <XmlIgnore()> _
        Public Property [EscolaPrivadaHasValue]() As Boolean
            Get
                Return Not (GetColumnValue(Of Boolean?)(Columns.EscolaPrivada) Is Nothing)
            End Get
            Set(ByVal value As Boolean)
                Dim varEscolaPrivada As Boolean? = GetColumnValue(Of Boolean?)(Columns.EscolaPrivada)
                If Not value Then
                    SetColumnValue(Columns.EscolaPrivada, Nothing)
                Else
                    If value And varEscolaPrivada Is Nothing Then
                        SetColumnValue(Columns.EscolaPrivada, False)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Niss is 50-character text in the schema, read and written unchanged.
        ''' </summary>
        <XmlAttribute("Niss")> _
        Public Property Niss() As String
            Get
                Return GetColumnValue(Of String)(Columns.Niss)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Niss, value)
            End Set
        End Property

        ''' <summary>
        ''' NumCGA passes through as text of up to 50 characters.
        ''' </summary>
        <XmlAttribute("NumCGA")> _
        Public Property NumCGA() As String
            Get
                Return GetColumnValue(Of String)(Columns.NumCGA)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.NumCGA, value)
            End Set
        End Property

        ''' <summary>
        ''' A null CodigoEscola reads as 0. This is a separate column from the primary key, which is
        ''' Pk_Escola.
        ''' </summary>
        <XmlAttribute("CodigoEscola")> _
        Public Property [CodigoEscola]() As Integer
            Get
                Dim varCodigoEscola As Integer? = GetColumnValue(Of Integer?)(Columns.CodigoEscola)
                If Not varCodigoEscola.HasValue Then
                    Return Nothing
                Else
                    Return varCodigoEscola.Value
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.CodigoEscola, value)
            End Set
        End Property
        ''' <summary>
        ''' Null control for CodigoEscola: False writes null, and True writes 0 only over a null.
        ''' </summary>
        <XmlIgnore()> _
        Public Property [CodigoEscolaHasValue]() As Boolean
            Get
                Return Not (GetColumnValue(Of Integer?)(Columns.CodigoEscola) Is Nothing)
            End Get
            Set(ByVal value As Boolean)
                Dim varCodigoEscola As Integer? = GetColumnValue(Of Integer?)(Columns.CodigoEscola)
                If Not value Then
                    SetColumnValue(Columns.CodigoEscola, Nothing)
                Else
                    If value And varCodigoEscola Is Nothing Then
                        SetColumnValue(Columns.CodigoEscola, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' A null ImprimeFreguesiaNosMapas reads as False, as with EscolaPrivada.
        ''' </summary>
        <XmlAttribute("ImprimeFreguesiaNosMapas")> _
        Public Property [ImprimeFreguesiaNosMapas]() As Boolean
            Get
                Dim varImprimeFreguesiaNosMapas As Boolean? = GetColumnValue(Of Boolean?)(Columns.ImprimeFreguesiaNosMapas)
                If Not varImprimeFreguesiaNosMapas.HasValue Then
                    Return False
                Else
                    Return varImprimeFreguesiaNosMapas.Value
                End If
            End Get
            Set(ByVal value As Boolean)
                SetColumnValue(Columns.ImprimeFreguesiaNosMapas, value)
            End Set
        End Property
        ''' <summary>
        ''' True fills a null ImprimeFreguesiaNosMapas with False; False writes null.
        ''' </summary>
        <XmlIgnore()> _
        Public Property [ImprimeFreguesiaNosMapasHasValue]() As Boolean
            Get
                Return Not (GetColumnValue(Of Boolean?)(Columns.ImprimeFreguesiaNosMapas) Is Nothing)
            End Get
            Set(ByVal value As Boolean)
                Dim varImprimeFreguesiaNosMapas As Boolean? = GetColumnValue(Of Boolean?)(Columns.ImprimeFreguesiaNosMapas)
                If Not value Then
                    SetColumnValue(Columns.ImprimeFreguesiaNosMapas, Nothing)
                Else
                    If value And varImprimeFreguesiaNosMapas Is Nothing Then
                        SetColumnValue(Columns.ImprimeFreguesiaNosMapas, False)
                    End If
                End If
            End Set
        End Property

#End Region

#Region "ForeignKey Properties"

        ''' <summary>
        ''' Returns a DistribuicaoCurricularCollection ActiveList object related to this Escola
        ''' </summary>
        Public Function DistribuicaoCurricularRecords() As DistribuicaoCurricularCollection
            ' Runs a fresh query on every call, loading the DistribuicaoCurricular rows whose
            ' Fk_Escola column equals this record's Pk_Escola; nothing is cached between calls.
            Return New DistribuicaoCurricularCollection().Where(DistribuicaoCurricular.Columns.Fk_Escola, Pk_Escola).Load()
        End Function

#End Region

#Region "Assigned Data Methods"
        ''' <summary>
        ''' Builds a new record from a flat list of all 37 non-key columns and saves it, leaving
        ''' PK_Escola to the database's auto-increment. Every parameter has a non-nullable type, so
        ''' no column can be left null through this method; a caller with no value supplies 0, False
        ''' or a date, and that value is stored.
        ''' </summary>
        Public Shared Sub Insert(ByVal varFk_EscolaMISI As Integer, ByVal varCodCliente As String, ByVal varFk_Dre As Integer, ByVal varFk_Cae As Integer, ByVal varMorada As String, ByVal varFk_CodigoPostal As Integer, ByVal varTelefone As String, ByVal varTelemovel As String, ByVal varFax As String, ByVal varEmail As String, ByVal varPortariaEscola As String, ByVal varDataPortaria As DateTime, ByVal varObsPortaria As String, ByVal varFk_Distrito As Integer, ByVal varFk_Concelho As Integer, ByVal varFk_Freguesia As Integer, ByVal varFk_OrgaoGestao As Integer, ByVal varNomeOrgaoGestao As String, ByVal varSexoOrgaoGestao As String, ByVal varFk_ServicosAdm As Integer, ByVal varNomeServicosAdm As String, ByVal varSexoServicosAdm As String, ByVal varNif As Integer, ByVal varNib As String, ByVal varFk_Natureza As Integer, ByVal varNumAlvara As String, ByVal varInicioActividade As DateTime, ByVal varNomeImpressao As String, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String, ByVal varEscolaPrivada As Boolean, ByVal varNiss As String, ByVal varNumCGA As String, ByVal varCodigoEscola As Integer, ByVal varImprimeFreguesiaNosMapas As Boolean)
            ' The parameterless constructor marks the record new, so the Save below inserts.
            Dim item As New Escola()

            item.Fk_EscolaMISI = varFk_EscolaMISI

            item.CodCliente = varCodCliente

            item.Fk_Dre = varFk_Dre

            item.Fk_Cae = varFk_Cae

            item.Morada = varMorada

            item.Fk_CodigoPostal = varFk_CodigoPostal

            item.Telefone = varTelefone

            item.Telemovel = varTelemovel

            item.Fax = varFax

            item.Email = varEmail

            item.PortariaEscola = varPortariaEscola

            item.DataPortaria = varDataPortaria

            item.ObsPortaria = varObsPortaria

            item.Fk_Distrito = varFk_Distrito

            item.Fk_Concelho = varFk_Concelho

            item.Fk_Freguesia = varFk_Freguesia

            item.Fk_OrgaoGestao = varFk_OrgaoGestao

            item.NomeOrgaoGestao = varNomeOrgaoGestao

            item.SexoOrgaoGestao = varSexoOrgaoGestao

            item.Fk_ServicosAdm = varFk_ServicosAdm

            item.NomeServicosAdm = varNomeServicosAdm

            item.SexoServicosAdm = varSexoServicosAdm

            item.Nif = varNif

            item.Nib = varNib

            item.Fk_Natureza = varFk_Natureza

            item.NumAlvara = varNumAlvara

            item.InicioActividade = varInicioActividade

            item.NomeImpressao = varNomeImpressao

            item.CreatedOn = varCreatedOn

            item.CreatedBy = varCreatedBy

            item.ModifiedOn = varModifiedOn

            item.ModifiedBy = varModifiedBy

            item.EscolaPrivada = varEscolaPrivada

            item.Niss = varNiss

            item.NumCGA = varNumCGA

            item.CodigoEscola = varCodigoEscola

            item.ImprimeFreguesiaNosMapas = varImprimeFreguesiaNosMapas

            ' Uses the web request's user name when running under ASP.NET and the thread
            ' principal's name otherwise, passing it to Save as the acting user.
            If System.Web.HttpContext.Current IsNot Nothing Then
                item.Save(System.Web.HttpContext.Current.User.Identity.Name)
            Else
                item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
            End If
        End Sub

        ''' <summary>
        ''' Writes all 37 supplied values to the row identified by varPk_Escola without loading it
        ''' first. A caller that wants to change a single field must therefore pass the current
        ''' values of all the others.
        ''' </summary>
        Public Shared Sub Update(ByVal varPk_Escola As Integer, ByVal varFk_EscolaMISI As Integer, ByVal varCodCliente As String, ByVal varFk_Dre As Integer, ByVal varFk_Cae As Integer, ByVal varMorada As String, ByVal varFk_CodigoPostal As Integer, ByVal varTelefone As String, ByVal varTelemovel As String, ByVal varFax As String, ByVal varEmail As String, ByVal varPortariaEscola As String, ByVal varDataPortaria As DateTime, ByVal varObsPortaria As String, ByVal varFk_Distrito As Integer, ByVal varFk_Concelho As Integer, ByVal varFk_Freguesia As Integer, ByVal varFk_OrgaoGestao As Integer, ByVal varNomeOrgaoGestao As String, ByVal varSexoOrgaoGestao As String, ByVal varFk_ServicosAdm As Integer, ByVal varNomeServicosAdm As String, ByVal varSexoServicosAdm As String, ByVal varNif As Integer, ByVal varNib As String, ByVal varFk_Natureza As Integer, ByVal varNumAlvara As String, ByVal varInicioActividade As DateTime, ByVal varNomeImpressao As String, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String, ByVal varEscolaPrivada As Boolean, ByVal varNiss As String, ByVal varNumCGA As String, ByVal varCodigoEscola As Integer, ByVal varImprimeFreguesiaNosMapas As Boolean)
            ' Starts from a new instance, so defaults are applied and the record counts as new
            ' until IsNew is cleared below.
            Dim item As New Escola()

            ' The key must be set so that Save targets the existing row.
            item.Pk_Escola = varPk_Escola

            item.Fk_EscolaMISI = varFk_EscolaMISI

            item.CodCliente = varCodCliente

            item.Fk_Dre = varFk_Dre

            item.Fk_Cae = varFk_Cae

            item.Morada = varMorada

            item.Fk_CodigoPostal = varFk_CodigoPostal

            item.Telefone = varTelefone

            item.Telemovel = varTelemovel

            item.Fax = varFax

            item.Email = varEmail

            item.PortariaEscola = varPortariaEscola

            item.DataPortaria = varDataPortaria

            item.ObsPortaria = varObsPortaria

            item.Fk_Distrito = varFk_Distrito

            item.Fk_Concelho = varFk_Concelho

            item.Fk_Freguesia = varFk_Freguesia

            item.Fk_OrgaoGestao = varFk_OrgaoGestao

            item.NomeOrgaoGestao = varNomeOrgaoGestao

            item.SexoOrgaoGestao = varSexoOrgaoGestao

            item.Fk_ServicosAdm = varFk_ServicosAdm

            item.NomeServicosAdm = varNomeServicosAdm

            item.SexoServicosAdm = varSexoServicosAdm

            item.Nif = varNif

            item.Nib = varNib

            item.Fk_Natureza = varFk_Natureza

            item.NumAlvara = varNumAlvara

            item.InicioActividade = varInicioActividade

            item.NomeImpressao = varNomeImpressao

            item.CreatedOn = varCreatedOn

            item.CreatedBy = varCreatedBy

            item.ModifiedOn = varModifiedOn

            item.ModifiedBy = varModifiedBy

            item.EscolaPrivada = varEscolaPrivada

            item.Niss = varNiss

            item.NumCGA = varNumCGA

            item.CodigoEscola = varCodigoEscola

            item.ImprimeFreguesiaNosMapas = varImprimeFreguesiaNosMapas

            ' Clearing IsNew after all assignments switches Save from insert to update; without it
            ' Save would treat the record as new.
            item.IsNew = False
            ' Resolves the user name the same way as Insert.
            If System.Web.HttpContext.Current IsNot Nothing Then
                item.Save(System.Web.HttpContext.Current.User.Identity.Name)
            Else
                item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
            End If
        End Sub

#End Region

#Region "Typed Columns"

        ''' <summary>
        ''' Each typed Column property returns a schema column by position, not by name, and
        ''' Pk_EscolaColumn relies on PK_Escola being the first column added in GetTableSchema.
        ''' Reordering those Add calls would silently change what every property here returns.
        ''' </summary>
        Public Shared ReadOnly Property Pk_EscolaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(0)
            End Get
        End Property

        ''' <summary>
        ''' Index 1 is FK_EscolaMISI, the second column added.
        ''' </summary>
        Public Shared ReadOnly Property Fk_EscolaMISIColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(1)
            End Get
        End Property

        Public Shared ReadOnly Property CodClienteColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(2)
            End Get
        End Property

        ''' <summary>
        ''' Index 3 is FK_DRE, the fourth column added.
        ''' </summary>
        Public Shared ReadOnly Property Fk_DreColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(3)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_CaeColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(4)
            End Get
        End Property

        Public Shared ReadOnly Property MoradaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(5)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_CodigoPostalColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(6)
            End Get
        End Property

        Public Shared ReadOnly Property TelefoneColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(7)
            End Get
        End Property

        Public Shared ReadOnly Property TelemovelColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(8)
            End Get
        End Property

        Public Shared ReadOnly Property FaxColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(9)
            End Get
        End Property

        ''' <summary>
        ''' Index 10 is Email, the eleventh column added.
        ''' </summary>
        Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(10)
            End Get
        End Property

        Public Shared ReadOnly Property PortariaEscolaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(11)
            End Get
        End Property

        Public Shared ReadOnly Property DataPortariaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(12)
            End Get
        End Property

        Public Shared ReadOnly Property ObsPortariaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(13)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_DistritoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(14)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_ConcelhoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(15)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_FreguesiaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(16)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_OrgaoGestaoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(17)
            End Get
        End Property

        Public Shared ReadOnly Property NomeOrgaoGestaoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(18)
            End Get
        End Property

        Public Shared ReadOnly Property SexoOrgaoGestaoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(19)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_ServicosAdmColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(20)
            End Get
        End Property

        Public Shared ReadOnly Property NomeServicosAdmColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(21)
            End Get
        End Property

        Public Shared ReadOnly Property SexoServicosAdmColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(22)
            End Get
        End Property

        ''' <summary>
        ''' Index 23 is NIF, added after SexoServicosAdm.
        ''' </summary>
        Public Shared ReadOnly Property NifColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(23)
            End Get
        End Property

        Public Shared ReadOnly Property NibColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(24)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_NaturezaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(25)
            End Get
        End Property

        Public Shared ReadOnly Property NumAlvaraColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(26)
            End Get
        End Property

        Public Shared ReadOnly Property InicioActividadeColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(27)
            End Get
        End Property

        Public Shared ReadOnly Property NomeImpressaoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(28)
            End Get
        End Property

        ''' <summary>
        ''' Indexes 29 to 32 are CreatedOn, CreatedBy, ModifiedOn and ModifiedBy, in that order.
        ''' </summary>
        Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(29)
            End Get
        End Property

        Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(30)
            End Get
        End Property

        Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(31)
            End Get
        End Property

        Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(32)
            End Get
        End Property

        Public Shared ReadOnly Property EscolaPrivadaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(33)
            End Get
        End Property

        Public Shared ReadOnly Property NissColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(34)
            End Get
        End Property

        Public Shared ReadOnly Property NumCGAColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(35)
            End Get
        End Property

        Public Shared ReadOnly Property CodigoEscolaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(36)
            End Get
        End Property

        ''' <summary>
        ''' Index 37 is the last column added; a column appended later in GetTableSchema would take
        ''' index 38.
        ''' </summary>
        Public Shared ReadOnly Property ImprimeFreguesiaNosMapasColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(37)
            End Get
        End Property

#End Region

#Region "Columns Struct"
        ''' <summary>
        ''' Holds the database column names as shared strings. Every property accessor and the
        ''' DistribuicaoCurricular filter key on these, and they mirror the ColumnName values in
        ''' GetTableSchema exactly, including case differences from the property names.
        ''' </summary>
        Public Structure Columns

            ''' <summary>
            ''' A VB Structure must declare at least one instance member, and x fills that role; all
            ''' the column names are Shared.
            ''' </summary>
            Dim x As Integer

            Public Shared Pk_Escola As String = "PK_Escola"
            Public Shared Fk_EscolaMISI As String = "FK_EscolaMISI"
            Public Shared CodCliente As String = "CodCliente"
            ''' <summary>
            ''' Fk_Dre maps to FK_DRE and Fk_Cae to FK_CAE, both fully upper-case in the database.
            ''' </summary>
            Public Shared Fk_Dre As String = "FK_DRE"
            Public Shared Fk_Cae As String = "FK_CAE"
            Public Shared Morada As String = "Morada"
            Public Shared Fk_CodigoPostal As String = "FK_CodigoPostal"
            Public Shared Telefone As String = "Telefone"
            Public Shared Telemovel As String = "Telemovel"
            Public Shared Fax As String = "Fax"
            Public Shared Email As String = "Email"
            Public Shared PortariaEscola As String = "PortariaEscola"
            Public Shared DataPortaria As String = "DataPortaria"
            Public Shared ObsPortaria As String = "ObsPortaria"
            Public Shared Fk_Distrito As String = "FK_Distrito"
            Public Shared Fk_Concelho As String = "FK_Concelho"
            Public Shared Fk_Freguesia As String = "FK_Freguesia"
            Public Shared Fk_OrgaoGestao As String = "FK_OrgaoGestao"
            Public Shared NomeOrgaoGestao As String = "NomeOrgaoGestao"
            Public Shared SexoOrgaoGestao As String = "SexoOrgaoGestao"
            Public Shared Fk_ServicosAdm As String = "FK_ServicosAdm"
            Public Shared NomeServicosAdm As String = "NomeServicosAdm"
            Public Shared SexoServicosAdm As String = "SexoServicosAdm"
            ''' <summary>
            ''' Property Nif maps to database column NIF; likewise Nib maps to NIB and Niss to NISS.
            ''' </summary>
            Public Shared Nif As String = "NIF"
            Public Shared Nib As String = "NIB"
            Public Shared Fk_Natureza As String = "FK_Natureza"
            Public Shared NumAlvara As String = "NumAlvara"
            Public Shared InicioActividade As String = "InicioActividade"
            Public Shared NomeImpressao As String = "NomeImpressao"
            Public Shared CreatedOn As String = "CreatedOn"
            Public Shared CreatedBy As String = "CreatedBy"
            Public Shared ModifiedOn As String = "ModifiedOn"
            Public Shared ModifiedBy As String = "ModifiedBy"
            Public Shared EscolaPrivada As String = "EscolaPrivada"
            Public Shared Niss As String = "NISS"
            Public Shared NumCGA As String = "NumCGA"
            Public Shared CodigoEscola As String = "CodigoEscola"
            Public Shared ImprimeFreguesiaNosMapas As String = "ImprimeFreguesiaNosMapas"
        End Structure

#End Region

#Region "Update PK Collections"

        Public Sub SetPKValues()

        End Sub

#End Region

#Region "Deep Save"

        ''' <summary>
        ''' Saves only this record through the parameterless Save. Related DistribuicaoCurricular
        ''' rows are neither loaded nor saved here, and no user name is passed, unlike in Insert and
        ''' Update.
        ''' </summary>
        Public Sub DeepSave()
            Save()

        End Sub

#End Region

    End Class

End Namespace
