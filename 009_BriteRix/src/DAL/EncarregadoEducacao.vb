Imports System
Imports SubSonic
Imports SubSonic.Utilities
Imports System.Data
Imports System.Web
Imports System.Xml.Serialization

Namespace DAL
    ''' <summary>
    ''' ActiveRecord class which wraps the D_EncarregadoEducacao table.
    ''' </summary>
    <Serializable()>
    Public Class EncarregadoEducacao
        Inherits ActiveRecord(Of EncarregadoEducacao)

#Region ".ctors and Default Settings"

        ''' <summary>
        ''' Builds an empty record ready to insert. It registers the schema, applies the values from
        ''' SetDefaults and marks the record new, so a later Save inserts a row.
        ''' </summary>
        Public Sub New()

            ' SetSQLProps runs first in every constructor, so the table schema is built and
            ' registered before defaults are set or a row is loaded.
            SetSQLProps()
            ' Defaults are applied only after SetSQLProps has built and registered the column
            ' list. The record then holds those defaults before MarkNew flags it and before any
            ' caller assigns a property.
            InitSetDefaults()
            ' MarkNew makes the next Save insert a row. Insert relies on this. Update reverses it
            ' by setting IsNew to False before saving.
            MarkNew()

        End Sub


        ''' <summary>
        ''' With useDatabaseDefaults True, ForceDefaults runs instead of SetDefaults. With False,
        ''' neither runs and the columns start unset. Either way the record is marked new.
        ''' </summary>
        Public Sub New(ByVal useDatabaseDefaults As Boolean)

            ' Runs first for the same reason as in every constructor. The schema is shared, so
            ' after the first build this call only checks the initialized flag and returns.
            SetSQLProps()
            ' Only True takes this branch. With False the record gets neither ForceDefaults nor
            ' SetDefaults, so no column has been given a value before the caller assigns one.
            If (useDatabaseDefaults) Then

                ' ForceDefaults is the base-class routine called in place of SetDefaults when the
                ' caller passes True.
                ForceDefaults()
            End If

            ' Reached on both branches, so a record built with True or with False is treated as
            ' new, and Save inserts it.
            MarkNew()

        End Sub

        ''' <summary>
        ''' Thin wrapper called by the parameterless, key and column constructors. The Boolean
        ''' constructor never calls it, so that constructor never runs SetDefaults.
        ''' </summary>
        Private Sub InitSetDefaults()

            ' SetDefaults comes from the ActiveRecord base class and works over the columns
            ' registered in GetTableSchema. Each caller therefore runs SetSQLProps first.
            SetDefaults()

        End Sub

        ''' <summary>
        ''' Loads the row whose primary key is keyID. The record is not marked new here, unlike the
        ''' other constructors.
        ''' </summary>
        Public Sub New(ByVal keyID As Object)

            ' The schema must exist before LoadByKey can query D_EncarregadoEducacao through the
            ' registered table.
            SetSQLProps()
            ' Defaults are applied before the load. Each column that LoadByKey reads from the row
            ' then replaces its default value.
            InitSetDefaults()
            ' keyID is matched against PK_EncarregadoEducacao. For example, New
            ' EncarregadoEducacao(42) reads the row whose key is 42. Because MarkNew is not
            ' called, a later Save goes down the update path rather than inserting.
            LoadByKey(keyID)

        End Sub

        ''' <summary>
        ''' Loads by one column and value. columnName is a database column name such as those in the
        ''' Columns structure, for example "NIF" and not "Nif".
        ''' </summary>
        Public Sub New(ByVal columnName As String, ByVal columnValue As Object)

            ' Same schema step as the other constructors, needed before LoadByParam can resolve
            ' columnName against the registered columns.
            SetSQLProps()
            ' As in the key constructor, defaults come first and loaded values overwrite them.
            InitSetDefaults()
            ' Passing a field of the Columns structure avoids spelling mistakes. For example, New
            ' EncarregadoEducacao(EncarregadoEducacao.Columns.Nif, 123456789) searches the column
            ' named NIF for that number.
            LoadByParam(columnName, columnValue)

        End Sub

        ''' <summary>
        ''' Every constructor and the Schema property come through here. The work inside
        ''' GetTableSchema runs only while the schema is not yet initialized.
        ''' </summary>
        Protected Shared Sub SetSQLProps()

            ' Every path that needs the schema funnels through this single call. The initialized
            ' check inside GetTableSchema keeps it cheap after the first time.
            GetTableSchema()

        End Sub

#End Region

#Region "Schema and Query Accessor"

        ''' <summary>
        ''' Builds the schema on first access. Shared members such as CreateQuery and the typed
        ''' column properties therefore work before any instance exists.
        ''' </summary>
        Public Shared ReadOnly Property Schema() As TableSchema.Table
            Get

                ' BaseSchema stays Nothing until GetTableSchema assigns it, so only the first read
                ' pays for the build.
                If (BaseSchema Is Nothing) Then

                    ' Reached only on the first read from a shared member, before any constructor
                    ' has run SetSQLProps.
                    SetSQLProps()

                End If

                ' From then on every read returns the same BaseSchema object. Queries, typed
                ' column properties and instances all share one column list.
                Return BaseSchema

            End Get
        End Property

        ''' <summary>
        ''' Builds the column list for D_EncarregadoEducacao by hand, one TableColumn per database
        ''' column, appended in a fixed order. It then stores the table as BaseSchema and registers
        ''' it with the SubSonicProvider. Each column block sets the same nine attributes. Only
        ''' ColumnName, DataType, MaxLength and the key flags of the first column vary.
        ''' </summary>
        Private Shared Sub GetTableSchema()

            ' Once the schema is initialized the block is skipped. The columns are then not added
            ' again and the table is not registered with the provider a second time.
            If (Not IsSchemaInitialized) Then
                'Schema declaration
                Dim schemaTable As TableSchema.Table = New TableSchema.Table("D_EncarregadoEducacao", TableType.Table, DataService.GetInstance("SubSonicProvider"))

                ' Starts from an empty collection. Each column below is appended to it in turn,
                ' and the append position becomes that column's index.
                schemaTable.Columns = New TableSchema.TableColumnCollection()
                ' Places the table under the dbo schema name for queries built from this
                ' definition.
                schemaTable.SchemaName = "dbo"

                ' The local variable name never reaches SQL. Only ColumnName and the position in
                ' Columns matter, so renaming locals here is harmless.
                Dim Pk_EncarregadoEducacao As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' ColumnName is the name used in SQL. It must equal the matching string in the
                ' Columns structure, because the typed properties read and write values through
                ' those strings.
                Pk_EncarregadoEducacao.ColumnName = "PK_EncarregadoEducacao"
                ' The key is a 32-bit integer, which is why the Pk_EncarregadoEducacao property
                ' and the Update parameter are typed Integer.
                Pk_EncarregadoEducacao.DataType = DbType.Int32
                ' MaxLength is 0 on every Int32, DateTime and Boolean column in this table, where
                ' a length does not apply.
                Pk_EncarregadoEducacao.MaxLength = 0
                ' The database fills the key on insert. That is why Insert takes no key argument,
                ' while Update needs one to find the row.
                Pk_EncarregadoEducacao.AutoIncrement = True
                ' The key is the one column declared not nullable. Every other column below sets
                ' IsNullable True.
                Pk_EncarregadoEducacao.IsNullable = False
                ' The only column flagged as primary key. LoadByKey and the update path of Save
                ' identify the row through it.
                Pk_EncarregadoEducacao.IsPrimaryKey = True
                ' Even the key sets IsForeignKey False, consistent with every column in this
                ' table.
                Pk_EncarregadoEducacao.IsForeignKey = False
                ' IsReadOnly is False on all 29 columns, the auto-increment key included. The
                ' generated setter on Pk_EncarregadoEducacao is what Update uses to target a row.
                Pk_EncarregadoEducacao.IsReadOnly = False
                ' The order of these Columns.Add calls fixes the indexes used by the typed column
                ' properties. Inserting, removing or reordering a column here shifts every later
                ' index.
                schemaTable.Columns.Add(Pk_EncarregadoEducacao)


                ' Tipo is the first nullable Int32. Its property maps NULL to 0, and TipoHasValue
                ' exposes the null state.
                Dim Tipo As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                Tipo.ColumnName = "Tipo"
                Tipo.DataType = DbType.Int32
                Tipo.MaxLength = 0
                Tipo.AutoIncrement = False
                ' Nullable, which is why Tipo gets a HasValue companion property. The non-nullable
                ' key does not get one.
                Tipo.IsNullable = True
                Tipo.IsPrimaryKey = False
                Tipo.IsForeignKey = False
                Tipo.IsReadOnly = False
                schemaTable.Columns.Add(Tipo)


                ' Nome opens the group of AnsiString text columns that ends with Email.
                Dim Nome As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                Nome.ColumnName = "Nome"
                ' AnsiString is a non-Unicode string type. MaxLength 255 is the length declared
                ' for Nome.
                Nome.DataType = DbType.AnsiString
                Nome.MaxLength = 255
                Nome.AutoIncrement = False
                ' All text columns here are nullable. A saved row may have no Nome, and nothing in
                ' this class requires one.
                Nome.IsNullable = True
                Nome.IsPrimaryKey = False
                Nome.IsForeignKey = False
                Nome.IsReadOnly = False
                schemaTable.Columns.Add(Nome)


                ' Same shape as Nome: non-Unicode text of declared length 255, nullable.
                Dim Residencia As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                Residencia.ColumnName = "Residencia"
                Residencia.DataType = DbType.AnsiString
                Residencia.MaxLength = 255
                Residencia.AutoIncrement = False
                Residencia.IsNullable = True
                Residencia.IsPrimaryKey = False
                Residencia.IsForeignKey = False
                Residencia.IsReadOnly = False
                schemaTable.Columns.Add(Residencia)


                ' Like every FK_ column here, this one has IsForeignKey False, so the schema
                ' records no relation to another table.
                Dim Fk_CodigoPostal As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' The database name uses the FK_ prefix, while the local, the property and the
                ' Columns field all use Fk_. Queries must go through the Columns string, which
                ' carries the FK_ spelling.
                Fk_CodigoPostal.ColumnName = "FK_CodigoPostal"
                Fk_CodigoPostal.DataType = DbType.Int32
                Fk_CodigoPostal.MaxLength = 0
                Fk_CodigoPostal.AutoIncrement = False
                Fk_CodigoPostal.IsNullable = True
                Fk_CodigoPostal.IsPrimaryKey = False
                ' Because no relation is declared, the Fk_CodigoPostal property is only a number.
                ' Nothing in this class loads or checks the row it might refer to.
                Fk_CodigoPostal.IsForeignKey = False
                Fk_CodigoPostal.IsReadOnly = False
                schemaTable.Columns.Add(Fk_CodigoPostal)


                ' Phone numbers are stored as text. Leading zeros and characters such as + or
                ' spaces are kept, unlike the integer NIF column.
                Dim Telefone As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                Telefone.ColumnName = "Telefone"
                ' AnsiString like Nome. Telefone, Telemovel, Fax and Email all share this data
                ' type.
                Telefone.DataType = DbType.AnsiString
                ' The phone, mobile and fax columns are declared with a length of 50, the e-mail
                ' column with 255.
                Telefone.MaxLength = 50
                Telefone.AutoIncrement = False
                Telefone.IsNullable = True
                Telefone.IsPrimaryKey = False
                Telefone.IsForeignKey = False
                Telefone.IsReadOnly = False
                schemaTable.Columns.Add(Telefone)


                ' Mobile number, stored the same way as Telefone.
                Dim Telemovel As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                Telemovel.ColumnName = "Telemovel"
                Telemovel.DataType = DbType.AnsiString
                Telemovel.MaxLength = 50
                Telemovel.AutoIncrement = False
                Telemovel.IsNullable = True
                Telemovel.IsPrimaryKey = False
                Telemovel.IsForeignKey = False
                Telemovel.IsReadOnly = False
                schemaTable.Columns.Add(Telemovel)


                ' Fax number, again text with the same declared length as Telefone.
                Dim Fax As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                Fax.ColumnName = "Fax"
                Fax.DataType = DbType.AnsiString
                Fax.MaxLength = 50
                Fax.AutoIncrement = False
                Fax.IsNullable = True
                Fax.IsPrimaryKey = False
                Fax.IsForeignKey = False
                Fax.IsReadOnly = False
                schemaTable.Columns.Add(Fax)


                ' Last of the AnsiString columns. It sits at index 8, just before NIF.
                Dim Email As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                Email.ColumnName = "Email"
                Email.DataType = DbType.AnsiString
                Email.MaxLength = 255
                Email.AutoIncrement = False
                Email.IsNullable = True
                Email.IsPrimaryKey = False
                Email.IsForeignKey = False
                Email.IsReadOnly = False
                schemaTable.Columns.Add(Email)


                ' NIF takes index 9, the position NifColumn reads.
                Dim Nif As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                ' The tax number is a 32-bit integer. Values up to 2,147,483,647 fit, so a
                ' nine-digit number such as 999,999,999 is stored, but leading zeros are not kept.
                ' The column name is "NIF" in upper case, while the property is Nif.
                Nif.ColumnName = "NIF"
                ' Int32 storage means the setter, Insert and Update all take the tax number as an
                ' Integer parameter.
                Nif.DataType = DbType.Int32
                Nif.MaxLength = 0
                Nif.AutoIncrement = False
                Nif.IsNullable = True
                Nif.IsPrimaryKey = False
                Nif.IsForeignKey = False
                Nif.IsReadOnly = False
                schemaTable.Columns.Add(Nif)


                ' From here to FK_SituacaoEmprego every column is a nullable Int32 with identical
                ' settings. Each has an integer property mapping NULL to 0 and a matching HasValue
                ' property.
                Dim Fk_Nacionalidade As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                Fk_Nacionalidade.ColumnName = "FK_Nacionalidade"
                Fk_Nacionalidade.DataType = DbType.Int32
                Fk_Nacionalidade.MaxLength = 0
                Fk_Nacionalidade.AutoIncrement = False
                Fk_Nacionalidade.IsNullable = True
                Fk_Nacionalidade.IsPrimaryKey = False
                Fk_Nacionalidade.IsForeignKey = False
                Fk_Nacionalidade.IsReadOnly = False
                schemaTable.Columns.Add(Fk_Nacionalidade)


                ' Index 11, after FK_Nacionalidade at 10.
                Dim Fk_Naturalidade As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                Fk_Naturalidade.ColumnName = "FK_Naturalidade"
                Fk_Naturalidade.DataType = DbType.Int32
                Fk_Naturalidade.MaxLength = 0
                Fk_Naturalidade.AutoIncrement = False
                Fk_Naturalidade.IsNullable = True
                Fk_Naturalidade.IsPrimaryKey = False
                Fk_Naturalidade.IsForeignKey = False
                Fk_Naturalidade.IsReadOnly = False
                schemaTable.Columns.Add(Fk_Naturalidade)


                ' Index 12. The Insert summary uses this column as its example of 0 being stored
                ' instead of NULL.
                Dim Fk_Distrito As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                Fk_Distrito.ColumnName = "FK_Distrito"
                Fk_Distrito.DataType = DbType.Int32
                Fk_Distrito.MaxLength = 0
                Fk_Distrito.AutoIncrement = False
                Fk_Distrito.IsNullable = True
                Fk_Distrito.IsPrimaryKey = False
                Fk_Distrito.IsForeignKey = False
                Fk_Distrito.IsReadOnly = False
                schemaTable.Columns.Add(Fk_Distrito)


                ' Index 13.
                Dim Fk_Concelho As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                Fk_Concelho.ColumnName = "FK_Concelho"
                Fk_Concelho.DataType = DbType.Int32
                Fk_Concelho.MaxLength = 0
                Fk_Concelho.AutoIncrement = False
                Fk_Concelho.IsNullable = True
                Fk_Concelho.IsPrimaryKey = False
                Fk_Concelho.IsForeignKey = False
                Fk_Concelho.IsReadOnly = False
                schemaTable.Columns.Add(Fk_Concelho)


                ' Index 14.
                Dim Fk_Freguesia As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                Fk_Freguesia.ColumnName = "FK_Freguesia"
                Fk_Freguesia.DataType = DbType.Int32
                Fk_Freguesia.MaxLength = 0
                Fk_Freguesia.AutoIncrement = False
                Fk_Freguesia.IsNullable = True
                Fk_Freguesia.IsPrimaryKey = False
                Fk_Freguesia.IsForeignKey = False
                Fk_Freguesia.IsReadOnly = False
                schemaTable.Columns.Add(Fk_Freguesia)


                ' Index 15.
                Dim Fk_FormacaoProfissional As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                Fk_FormacaoProfissional.ColumnName = "FK_FormacaoProfissional"
                Fk_FormacaoProfissional.DataType = DbType.Int32
                Fk_FormacaoProfissional.MaxLength = 0
                Fk_FormacaoProfissional.AutoIncrement = False
                Fk_FormacaoProfissional.IsNullable = True
                Fk_FormacaoProfissional.IsPrimaryKey = False
                Fk_FormacaoProfissional.IsForeignKey = False
                Fk_FormacaoProfissional.IsReadOnly = False
                schemaTable.Columns.Add(Fk_FormacaoProfissional)


                ' Index 16.
                Dim Fk_Profissao As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                Fk_Profissao.ColumnName = "FK_Profissao"
                Fk_Profissao.DataType = DbType.Int32
                Fk_Profissao.MaxLength = 0
                Fk_Profissao.AutoIncrement = False
                Fk_Profissao.IsNullable = True
                Fk_Profissao.IsPrimaryKey = False
                Fk_Profissao.IsForeignKey = False
                Fk_Profissao.IsReadOnly = False
                schemaTable.Columns.Add(Fk_Profissao)


                ' Index 17, the last column that Insert and Update assign.
                Dim Fk_SituacaoEmprego As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
                Fk_SituacaoEmprego.ColumnName = "FK_SituacaoEmprego"
                Fk_SituacaoEmprego.DataType = DbType.Int32
                Fk_SituacaoEmprego.MaxLength = 0
                Fk_SituacaoEmprego.AutoIncrement = False
                Fk_SituacaoEmprego.IsNullable = True
                Fk_SituacaoEmprego.IsPrimaryKey = False
                Fk_SituacaoEmprego.IsForeignKey = False
                Fk_SituacaoEmprego.IsReadOnly = False
                schemaTable.Columns.Add(Fk_SituacaoEmprego)

                ' The remaining columns use colvar-prefixed locals and the As New form but follow
                ' the same pattern. DocIdent lands at index 18.
                Dim colvarDocIdent As New TableSchema.TableColumn(schemaTable)
                colvarDocIdent.ColumnName = "DocIdent"
                ' DbType.String is the Unicode string type. That differs from the AnsiString text
                ' columns above, so DocIdent can hold characters those columns may not.
                colvarDocIdent.DataType = DbType.String
                ' Unlike the AnsiString columns, this Unicode column is declared with MaxLength 0.
                ' The same holds for Sexo, EmailInstitucional, Niss, Sns, CodigoEnquadramento and
                ' PlataformaConsentimento.
                colvarDocIdent.MaxLength = 0
                colvarDocIdent.AutoIncrement = False
                colvarDocIdent.IsNullable = True
                colvarDocIdent.IsPrimaryKey = False
                colvarDocIdent.IsForeignKey = False
                colvarDocIdent.IsReadOnly = False
                schemaTable.Columns.Add(colvarDocIdent)

                Dim colvarTipoDocumentoIdentificacao As New TableSchema.TableColumn(schemaTable)
                colvarTipoDocumentoIdentificacao.ColumnName = "TipoDocumentoIdentificacao"
                ' The kind of identity document is kept as a nullable Int32 code at index 19.
                colvarTipoDocumentoIdentificacao.DataType = DbType.Int32
                colvarTipoDocumentoIdentificacao.MaxLength = 0
                colvarTipoDocumentoIdentificacao.AutoIncrement = False
                colvarTipoDocumentoIdentificacao.IsNullable = True
                colvarTipoDocumentoIdentificacao.IsPrimaryKey = False
                colvarTipoDocumentoIdentificacao.IsForeignKey = False
                colvarTipoDocumentoIdentificacao.IsReadOnly = False
                schemaTable.Columns.Add(colvarTipoDocumentoIdentificacao)

                Dim colvarFk_PaisEmissorDoc As New TableSchema.TableColumn(schemaTable)
                ' Another FK_ name with IsForeignKey False, at index 20. Its property reads NULL
                ' as 0.
                colvarFk_PaisEmissorDoc.ColumnName = "FK_PaisEmissorDoc"
                colvarFk_PaisEmissorDoc.DataType = DbType.Int32
                colvarFk_PaisEmissorDoc.MaxLength = 0
                colvarFk_PaisEmissorDoc.AutoIncrement = False
                colvarFk_PaisEmissorDoc.IsNullable = True
                colvarFk_PaisEmissorDoc.IsPrimaryKey = False
                colvarFk_PaisEmissorDoc.IsForeignKey = False
                colvarFk_PaisEmissorDoc.IsReadOnly = False
                schemaTable.Columns.Add(colvarFk_PaisEmissorDoc)

                Dim colvarDataNascimento As New TableSchema.TableColumn(schemaTable)
                colvarDataNascimento.ColumnName = "DataNascimento"
                ' DataNascimento is the only DateTime column. Its property substitutes a fixed
                ' DateTime when the column is NULL.
                colvarDataNascimento.DataType = DbType.DateTime
                colvarDataNascimento.MaxLength = 0
                colvarDataNascimento.AutoIncrement = False
                colvarDataNascimento.IsNullable = True
                colvarDataNascimento.IsPrimaryKey = False
                colvarDataNascimento.IsForeignKey = False
                colvarDataNascimento.IsReadOnly = False
                schemaTable.Columns.Add(colvarDataNascimento)

                Dim colvarSexo As New TableSchema.TableColumn(schemaTable)
                colvarSexo.ColumnName = "Sexo"
                ' Sexo is Unicode text at index 22. The code defines no set of allowed values for
                ' it.
                colvarSexo.DataType = DbType.String
                colvarSexo.MaxLength = 0
                colvarSexo.AutoIncrement = False
                colvarSexo.IsNullable = True
                colvarSexo.IsPrimaryKey = False
                colvarSexo.IsForeignKey = False
                colvarSexo.IsReadOnly = False
                schemaTable.Columns.Add(colvarSexo)

                Dim colvarEmailInstitucional As New TableSchema.TableColumn(schemaTable)
                colvarEmailInstitucional.ColumnName = "EmailInstitucional"
                ' A second e-mail column, at index 23. Unlike Email it is Unicode with MaxLength
                ' 0.
                colvarEmailInstitucional.DataType = DbType.String
                colvarEmailInstitucional.MaxLength = 0
                colvarEmailInstitucional.AutoIncrement = False
                colvarEmailInstitucional.IsNullable = True
                colvarEmailInstitucional.IsPrimaryKey = False
                colvarEmailInstitucional.IsForeignKey = False
                colvarEmailInstitucional.IsReadOnly = False
                schemaTable.Columns.Add(colvarEmailInstitucional)

                Dim colvarNiss As New TableSchema.TableColumn(schemaTable)
                colvarNiss.ColumnName = "Niss"
                ' Stored as text, so a number with leading zeros keeps them, unlike NIF.
                colvarNiss.DataType = DbType.String
                colvarNiss.MaxLength = 0
                colvarNiss.AutoIncrement = False
                colvarNiss.IsNullable = True
                colvarNiss.IsPrimaryKey = False
                colvarNiss.IsForeignKey = False
                colvarNiss.IsReadOnly = False
                schemaTable.Columns.Add(colvarNiss)

                Dim colvarSns As New TableSchema.TableColumn(schemaTable)
                colvarSns.ColumnName = "Sns"
                ' Also text, at index 25, with the same settings as Niss.
                colvarSns.DataType = DbType.String
                colvarSns.MaxLength = 0
                colvarSns.AutoIncrement = False
                colvarSns.IsNullable = True
                colvarSns.IsPrimaryKey = False
                colvarSns.IsForeignKey = False
                colvarSns.IsReadOnly = False
                schemaTable.Columns.Add(colvarSns)

                Dim colvarIgnoraSincronizacao As New TableSchema.TableColumn(schemaTable)
                colvarIgnoraSincronizacao.ColumnName = "IgnoraSincronizacao"
                ' The only Boolean column. It is nullable, and its property reads NULL as False.
                colvarIgnoraSincronizacao.DataType = DbType.Boolean
                colvarIgnoraSincronizacao.MaxLength = 0
                colvarIgnoraSincronizacao.AutoIncrement = False
                colvarIgnoraSincronizacao.IsNullable = True
                colvarIgnoraSincronizacao.IsPrimaryKey = False
                colvarIgnoraSincronizacao.IsForeignKey = False
                colvarIgnoraSincronizacao.IsReadOnly = False
                schemaTable.Columns.Add(colvarIgnoraSincronizacao)

                Dim colvarCodigoEnquadramento As New TableSchema.TableColumn(schemaTable)
                colvarCodigoEnquadramento.ColumnName = "CodigoEnquadramento"
                ' Unicode text at index 27.
                colvarCodigoEnquadramento.DataType = DbType.String
                colvarCodigoEnquadramento.MaxLength = 0
                colvarCodigoEnquadramento.AutoIncrement = False
                colvarCodigoEnquadramento.IsNullable = True
                colvarCodigoEnquadramento.IsPrimaryKey = False
                colvarCodigoEnquadramento.IsForeignKey = False
                colvarCodigoEnquadramento.IsReadOnly = False
                schemaTable.Columns.Add(colvarCodigoEnquadramento)

                Dim colvarPlataformaConsentimento As New TableSchema.TableColumn(schemaTable)
                colvarPlataformaConsentimento.ColumnName = "PlataformaConsentimento"
                ' Last column, at index 28. A column appended after it would take index 29 and
                ' would need a matching typed column property and Columns field.
                colvarPlataformaConsentimento.DataType = DbType.String
                colvarPlataformaConsentimento.MaxLength = 0
                colvarPlataformaConsentimento.AutoIncrement = False
                colvarPlataformaConsentimento.IsNullable = True
                colvarPlataformaConsentimento.IsPrimaryKey = False
                colvarPlataformaConsentimento.IsForeignKey = False
                colvarPlataformaConsentimento.IsReadOnly = False
                schemaTable.Columns.Add(colvarPlataformaConsentimento)


                ' BaseSchema is assigned before the provider registration. From here on, Schema no
                ' longer calls SetSQLProps.
                BaseSchema = schemaTable
                ' add this schema to the provider.
                ' so we can query it later
                DataService.Providers("SubSonicProvider").AddSchema("D_EncarregadoEducacao", schemaTable)
            End If

        End Sub

        ''' <summary>
        ''' Returns a query over D_EncarregadoEducacao. Reading Schema builds the schema first if no
        ''' instance or shared member has done so yet.
        ''' </summary>
        Public Shared Function CreateQuery() As Query

            ' Each call returns a new Query object, while the schema it wraps is the one shared
            ' BaseSchema.
            Return New Query(Schema)

        End Function

#End Region

#Region "Props"

        ''' <summary>
        ''' The key is assigned by the database, so a new record has no meaningful value here until
        ''' it has been inserted.
        ''' </summary>
        <XmlAttribute("Pk_EncarregadoEducacao")>
        Public Property Pk_EncarregadoEducacao() As Integer
            Get
                ' The key is read as a plain Integer with no NULL mapping, matching its
                ' declaration as the one non-nullable column.
                Return GetColumnValue(Of Integer)(Columns.Pk_EncarregadoEducacao)
            End Get
            Set(ByVal value As Integer)
                ' Assigning the key is how Update points a fresh instance at an existing row.
                SetColumnValue(Columns.Pk_EncarregadoEducacao, value)
            End Set
        End Property

        ''' <summary>
        ''' Tipo is written as an XML attribute. A NULL Tipo serializes as 0, because the getter
        ''' maps NULL to 0.
        ''' </summary>
        <XmlAttribute("Tipo")>
        Public Property Tipo() As Integer
            Get
                ' A NULL in the database comes back as 0, so this property cannot tell NULL from a
                ' stored 0; TipoHasValue can. Every nullable Integer property below follows the
                ' same rule.
                Dim returnValue As Integer? = GetColumnValue(Of Integer?)(Columns.Tipo)
                ' Example: a row with Tipo NULL gives returnValue without a value, so the getter
                ' returns 0. A row with Tipo 3 returns 3.
                If Not returnValue.HasValue Then
                    Return 0
                Else
                    Return returnValue.Value
                End If
            End Get
            Set(ByVal value As Integer)
                ' The setter always stores a number. Assigning 0 makes TipoHasValue True, and
                ' there is no way to store NULL through this property.
                SetColumnValue(Columns.Tipo, value)
            End Set
        End Property

        ''' <summary>
        ''' Exposes the null state that Tipo hides. It is excluded from XML, so after a
        ''' serialization round trip a NULL Tipo arrives as 0 with TipoHasValue True.
        ''' </summary>
        <XmlIgnore()>
        Public Property TipoHasValue() As Boolean
            Get
                ' Reads the same column as Tipo but keeps the Integer? form, so a NULL shows up as
                ' False.
                Return GetColumnValue(Of Integer?)(Columns.Tipo).HasValue
            End Get
            Set(ByVal value As Boolean)
                ' The current value is read only to decide whether a True assignment has to create
                ' a value.
                Dim currentValue As Integer? = GetColumnValue(Of Integer?)(Columns.Tipo)
                ' False always stores NULL, whatever the current value.
                If Not value Then
                    ' Clearing to NULL this way is the only route to a NULL Tipo, since the
                    ' Integer setter cannot express one.
                    SetColumnValue(Columns.Tipo, Nothing)
                ElseIf value And Not currentValue.HasValue Then
                    ' Example: Tipo NULL with TipoHasValue set to True stores 0. Tipo 7 with
                    ' TipoHasValue set to True leaves 7 unchanged.
                    SetColumnValue(Columns.Tipo, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' String properties hand the column value straight through, with no NULL mapping and no
        ''' HasValue companion.
        ''' </summary>
        <XmlAttribute("Nome")>
        Public Property Nome() As String
            Get
                Return GetColumnValue(Of String)(Columns.Nome)
            End Get
            Set(ByVal value As String)
                ' Whatever string is passed is written as given. These accessors do no trimming or
                ' format checks.
                SetColumnValue(Columns.Nome, value)
            End Set
        End Property

        <XmlAttribute("Residencia")>
        Public Property Residencia() As String
            Get
                Return GetColumnValue(Of String)(Columns.Residencia)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Residencia, value)
            End Set
        End Property

        <XmlAttribute("Fk_CodigoPostal")>
        Public Property Fk_CodigoPostal() As Integer
            Get
                Dim returnValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_CodigoPostal)
                ' Same NULL-to-0 rule as Tipo. A postal code reference of 0 and a missing one look
                ' identical through this property.
                If Not returnValue.HasValue Then
                    Return 0
                Else
                    Return returnValue.Value
                End If
            End Get
            Set(ByVal value As Integer)
                ' Insert and Update both call this setter, so through them FK_CodigoPostal always
                ' receives a number, never NULL.
                SetColumnValue(Columns.Fk_CodigoPostal, value)
            End Set
        End Property

        <XmlIgnore()>
        Public Property Fk_CodigoPostalHasValue() As Boolean
            Get
                ' The one place that tells a stored 0 from a NULL postal code reference.
                Return GetColumnValue(Of Integer?)(Columns.Fk_CodigoPostal).HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim currentValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_CodigoPostal)
                If Not value Then
                    ' False clears the postal code reference to NULL before the next Save.
                    SetColumnValue(Columns.Fk_CodigoPostal, Nothing)
                ElseIf value And Not currentValue.HasValue Then
                    ' Only a NULL reference becomes 0. An existing postal code number is left as
                    ' it is.
                    SetColumnValue(Columns.Fk_CodigoPostal, 0)
                End If
            End Set
        End Property

        <XmlAttribute("Telefone")>
        Public Property Telefone() As String
            Get
                ' Telefone, Telemovel, Fax and Email are plain strings here. Nothing in these
                ' accessors checks their format.
                Return GetColumnValue(Of String)(Columns.Telefone)
            End Get
            Set(ByVal value As String)
                ' Nothing here compares the value against the length of 50 declared for this
                ' column.
                SetColumnValue(Columns.Telefone, value)
            End Set
        End Property

        <XmlAttribute("Telemovel")>
        Public Property Telemovel() As String
            Get
                ' Passed through as stored, like Telefone.
                Return GetColumnValue(Of String)(Columns.Telemovel)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Telemovel, value)
            End Set
        End Property

        <XmlAttribute("Fax")>
        Public Property Fax() As String
            Get
                Return GetColumnValue(Of String)(Columns.Fax)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Fax, value)
            End Set
        End Property

        <XmlAttribute("Email")>
        Public Property Email() As String
            Get
                ' The value is returned exactly as stored, with no check that it looks like an
                ' address.
                Return GetColumnValue(Of String)(Columns.Email)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Email, value)
            End Set
        End Property

        <XmlAttribute("Nif")>
        Public Property Nif() As Integer
            Get
                ' A missing tax number reads as 0. NifHasValue separates a missing number from a
                ' stored 0.
                Dim returnValue As Integer? = GetColumnValue(Of Integer?)(Columns.Nif)
                If Not returnValue.HasValue Then
                    ' Example: a guardian with no NIF in the row reads 0 here, while NifHasValue
                    ' reads False.
                    Return 0
                Else
                    Return returnValue.Value
                End If
            End Get
            Set(ByVal value As Integer)
                ' The value goes into the Int32 NIF column unchanged. The setter adds no range or
                ' digit-count check.
                SetColumnValue(Columns.Nif, value)
            End Set
        End Property

        <XmlIgnore()>
        Public Property NifHasValue() As Boolean
            Get
                ' True for any stored number, including a stored 0.
                Return GetColumnValue(Of Integer?)(Columns.Nif).HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim currentValue As Integer? = GetColumnValue(Of Integer?)(Columns.Nif)
                If Not value Then
                    ' False stores NULL, so a record can drop its tax number before saving.
                    SetColumnValue(Columns.Nif, Nothing)
                ElseIf value And Not currentValue.HasValue Then
                    ' A record whose NIF was NULL now holds 0. NifHasValue reads True even though
                    ' no real number was given.
                    SetColumnValue(Columns.Nif, 0)
                End If
            End Set
        End Property

        <XmlAttribute("Fk_Nacionalidade")>
        Public Property Fk_Nacionalidade() As Integer
            Get
                Dim returnValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Nacionalidade)
                ' Example: a NULL nationality reference reads 0 here, with
                ' Fk_NacionalidadeHasValue False.
                If Not returnValue.HasValue Then
                    Return 0
                Else
                    Return returnValue.Value
                End If
            End Get
            Set(ByVal value As Integer)
                ' Through this setter the column always receives an integer, so 0 is saved as 0.
                SetColumnValue(Columns.Fk_Nacionalidade, value)
            End Set
        End Property

        <XmlIgnore()>
        Public Property Fk_NacionalidadeHasValue() As Boolean
            Get
                Return GetColumnValue(Of Integer?)(Columns.Fk_Nacionalidade).HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim currentValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Nacionalidade)
                If Not value Then
                    ' Clearing the nationality reference happens here, not through
                    ' Fk_Nacionalidade.
                    SetColumnValue(Columns.Fk_Nacionalidade, Nothing)
                ElseIf value And Not currentValue.HasValue Then
                    SetColumnValue(Columns.Fk_Nacionalidade, 0)
                End If
            End Set
        End Property

        <XmlAttribute("Fk_Naturalidade")>
        Public Property Fk_Naturalidade() As Integer
            Get
                Dim returnValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Naturalidade)
                If Not returnValue.HasValue Then
                    ' Same mapping as the other FK_ getters: NULL becomes 0.
                    Return 0
                Else
                    Return returnValue.Value
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_Naturalidade, value)
            End Set
        End Property

        <XmlIgnore()>
        Public Property Fk_NaturalidadeHasValue() As Boolean
            Get
                Return GetColumnValue(Of Integer?)(Columns.Fk_Naturalidade).HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim currentValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Naturalidade)
                If Not value Then
                    SetColumnValue(Columns.Fk_Naturalidade, Nothing)
                ElseIf value And Not currentValue.HasValue Then
                    SetColumnValue(Columns.Fk_Naturalidade, 0)
                End If
            End Set
        End Property

        <XmlAttribute("Fk_Distrito")>
        Public Property Fk_Distrito() As Integer
            Get
                Dim returnValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Distrito)
                If Not returnValue.HasValue Then
                    ' Code that treats 0 from this property as having no district also treats a
                    ' stored 0 that way.
                    Return 0
                Else
                    Return returnValue.Value
                End If
            End Get
            Set(ByVal value As Integer)
                ' Insert and Update reach this setter with their varFk_Distrito argument, so 0
                ' there is written as 0.
                SetColumnValue(Columns.Fk_Distrito, value)
            End Set
        End Property

        <XmlIgnore()>
        Public Property Fk_DistritoHasValue() As Boolean
            Get
                Return GetColumnValue(Of Integer?)(Columns.Fk_Distrito).HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim currentValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Distrito)
                If Not value Then
                    SetColumnValue(Columns.Fk_Distrito, Nothing)
                ElseIf value And Not currentValue.HasValue Then
                    ' Set to 0 only when the column was NULL. An existing district number is kept.
                    SetColumnValue(Columns.Fk_Distrito, 0)
                End If
            End Set
        End Property

        <XmlAttribute("Fk_Concelho")>
        Public Property Fk_Concelho() As Integer
            Get
                Dim returnValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Concelho)
                If Not returnValue.HasValue Then
                    ' A missing concelho reference and a stored 0 both return 0 here.
                    Return 0
                Else
                    Return returnValue.Value
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_Concelho, value)
            End Set
        End Property

        <XmlIgnore()>
        Public Property Fk_ConcelhoHasValue() As Boolean
            Get
                Return GetColumnValue(Of Integer?)(Columns.Fk_Concelho).HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim currentValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Concelho)
                If Not value Then
                    ' Clearing the concelho reference must go through this property, because the
                    ' Fk_Concelho setter cannot store NULL.
                    SetColumnValue(Columns.Fk_Concelho, Nothing)
                ElseIf value And Not currentValue.HasValue Then
                    SetColumnValue(Columns.Fk_Concelho, 0)
                End If
            End Set
        End Property

        <XmlAttribute("Fk_Freguesia")>
        Public Property Fk_Freguesia() As Integer
            Get
                Dim returnValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Freguesia)
                If Not returnValue.HasValue Then
                    ' NULL reads as 0, like the other reference columns.
                    Return 0
                Else
                    Return returnValue.Value
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_Freguesia, value)
            End Set
        End Property

        <XmlIgnore()>
        Public Property Fk_FreguesiaHasValue() As Boolean
            Get
                Return GetColumnValue(Of Integer?)(Columns.Fk_Freguesia).HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim currentValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Freguesia)
                If Not value Then
                    SetColumnValue(Columns.Fk_Freguesia, Nothing)
                ElseIf value And Not currentValue.HasValue Then
                    ' Creates a 0 only where the column was NULL.
                    SetColumnValue(Columns.Fk_Freguesia, 0)
                End If
            End Set
        End Property

        <XmlAttribute("Fk_FormacaoProfissional")>
        Public Property Fk_FormacaoProfissional() As Integer
            Get
                Dim returnValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_FormacaoProfissional)
                If Not returnValue.HasValue Then
                    ' The result is only a number. No related row is loaded or checked here.
                    Return 0
                Else
                    Return returnValue.Value
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_FormacaoProfissional, value)
            End Set
        End Property

        <XmlIgnore()>
        Public Property Fk_FormacaoProfissionalHasValue() As Boolean
            Get
                Return GetColumnValue(Of Integer?)(Columns.Fk_FormacaoProfissional).HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim currentValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_FormacaoProfissional)
                If Not value Then
                    SetColumnValue(Columns.Fk_FormacaoProfissional, Nothing)
                ElseIf value And Not currentValue.HasValue Then
                    SetColumnValue(Columns.Fk_FormacaoProfissional, 0)
                End If
            End Set
        End Property

        <XmlAttribute("Fk_Profissao")>
        Public Property Fk_Profissao() As Integer
            Get
                ' As with every FK_ property in this class, the integer is not checked against any
                ' other table.
                Dim returnValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Profissao)
                If Not returnValue.HasValue Then
                    Return 0
                Else
                    Return returnValue.Value
                End If
            End Get
            Set(ByVal value As Integer)
                ' The value is stored as given and is saved when the record is next saved.
                SetColumnValue(Columns.Fk_Profissao, value)
            End Set
        End Property

        <XmlIgnore()>
        Public Property Fk_ProfissaoHasValue() As Boolean
            Get
                Return GetColumnValue(Of Integer?)(Columns.Fk_Profissao).HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim currentValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Profissao)
                If Not value Then
                    SetColumnValue(Columns.Fk_Profissao, Nothing)
                ElseIf value And Not currentValue.HasValue Then
                    SetColumnValue(Columns.Fk_Profissao, 0)
                End If
            End Set
        End Property

        <XmlAttribute("Fk_SituacaoEmprego")>
        Public Property Fk_SituacaoEmprego() As Integer
            Get
                Dim returnValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_SituacaoEmprego)
                If Not returnValue.HasValue Then
                    ' Last of the FK_ getters that Insert and Update feed.
                    Return 0
                Else
                    Return returnValue.Value
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_SituacaoEmprego, value)
            End Set
        End Property

        <XmlIgnore()>
        Public Property Fk_SituacaoEmpregoHasValue() As Boolean
            Get
                Return GetColumnValue(Of Integer?)(Columns.Fk_SituacaoEmprego).HasValue
            End Get
            Set(ByVal value As Boolean)
                Dim currentValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_SituacaoEmprego)
                If Not value Then
                    ' Clears the employment-situation reference to NULL.
                    SetColumnValue(Columns.Fk_SituacaoEmprego, Nothing)
                ElseIf value And Not currentValue.HasValue Then
                    SetColumnValue(Columns.Fk_SituacaoEmprego, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Text property with no NULL mapping. Insert and Update take no DocIdent argument, so this
        ''' accessor is the way to set it.
        ''' </summary>
        <XmlAttribute("DocIdent")> _
        Public Property DocIdent() As String
            Get
                Return GetColumnValue(Of String)(Columns.DocIdent)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.DocIdent, value)
            End Set
        End Property

        <XmlAttribute("TipoDocumentoIdentificacao")> _
        Public Property TipoDocumentoIdentificacao() As Integer
            Get
                ' For a Nullable, Is Nothing is True exactly when it has no value. This matches
                ' the HasValue checks used by the earlier properties.
                Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoDocumentoIdentificacao)
                If columnValue Is Nothing Then
                    Return 0
                Else
                    Return columnValue.Value
                End If
            End Get
            Set(ByVal value As Integer)
                ' Always stores a number, as with the earlier integer setters.
                SetColumnValue(Columns.TipoDocumentoIdentificacao, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property TipoDocumentoIdentificacaoHasValue() As Boolean
            Get
                ' IsNot Nothing on a Nullable is the same test as HasValue.
                Return GetColumnValue(Of Nullable(Of Integer))(Columns.TipoDocumentoIdentificacao) IsNot Nothing
            End Get
            Set(ByVal value As Boolean)
                Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoDocumentoIdentificacao)
                If Not value Then
                    ' False clears the document type to NULL.
                    SetColumnValue(Columns.TipoDocumentoIdentificacao, Nothing)
                ElseIf columnValue Is Nothing Then
                    ' Reached only when value is True, so this branch needs no second test of
                    ' value. A NULL column becomes 0 and a present value is left alone.
                    SetColumnValue(Columns.TipoDocumentoIdentificacao, 0)
                End If
            End Set
        End Property

        <XmlAttribute("Fk_PaisEmissorDoc")> _
        Public Property Fk_PaisEmissorDoc() As Integer
            Get
                ' Example: a NULL FK_PaisEmissorDoc reads 0. 0 is also what setting
                ' Fk_PaisEmissorDocHasValue to True writes into a NULL column.
                Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PaisEmissorDoc)
                If columnValue Is Nothing Then
                    Return 0
                Else
                    Return columnValue.Value
                End If
            End Get
            Set(ByVal value As Integer)
                ' No check against any other table, consistent with IsForeignKey False.
                SetColumnValue(Columns.Fk_PaisEmissorDoc, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Fk_PaisEmissorDocHasValue() As Boolean
            Get
                Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PaisEmissorDoc) IsNot Nothing
            End Get
            Set(ByVal value As Boolean)
                Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PaisEmissorDoc)
                If Not value Then
                    SetColumnValue(Columns.Fk_PaisEmissorDoc, Nothing)
                ElseIf columnValue Is Nothing Then
                    SetColumnValue(Columns.Fk_PaisEmissorDoc, 0)
                End If
            End Set
        End Property

        <XmlAttribute("DataNascimento")> _
        Public Property DataNascimento() As DateTime
            Get
                Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento)
                If columnValue Is Nothing Then
                    ' A NULL birth date reads as this fixed DateTime rather than
                    ' DateTime.MinValue. Callers comparing against the fallback must construct the
                    ' same value.
                    Return New DateTime(1900, 1, 1)
                Else
                    Return columnValue.Value
                End If
            End Get
            Set(ByVal value As DateTime)
                ' Any DateTime is stored, including the fallback itself. A stored fallback then
                ' reads the same as NULL here, and only DataNascimentoHasValue tells them apart.
                SetColumnValue(Columns.DataNascimento, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property DataNascimentoHasValue() As Boolean
            Get
                ' The only reliable test for a missing birth date, since the getter never returns
                ' Nothing.
                Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento) IsNot Nothing
            End Get
            Set(ByVal value As Boolean)
                Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento)
                If Not value Then
                    SetColumnValue(Columns.DataNascimento, Nothing)
                ElseIf columnValue Is Nothing Then
                    ' True on a NULL birth date stores the same fallback the getter returns.
                    ' DataNascimento reads the same before and after, but the column is no longer
                    ' NULL.
                    SetColumnValue(Columns.DataNascimento, New DateTime(1900, 1, 1))
                End If
            End Set
        End Property

        <XmlAttribute("Sexo")> _
        Public Property Sexo() As String
            Get
                ' Passed through as stored. No set of allowed values is enforced here.
                Return GetColumnValue(Of String)(Columns.Sexo)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Sexo, value)
            End Set
        End Property

        <XmlAttribute("EmailInstitucional")> _
        Public Property EmailInstitucional() As String
            Get
                ' Stored as Unicode text with no format check, independent of the Email column.
                Return GetColumnValue(Of String)(Columns.EmailInstitucional)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.EmailInstitucional, value)
            End Set
        End Property

        <XmlAttribute("Niss")> _
        Public Property Niss() As String
            Get
                ' Kept as a string, so leading zeros survive a load and save.
                Return GetColumnValue(Of String)(Columns.Niss)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Niss, value)
            End Set
        End Property

        <XmlAttribute("Sns")> _
        Public Property Sns() As String
            Get
                ' Same text handling as Niss.
                Return GetColumnValue(Of String)(Columns.Sns)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Sns, value)
            End Set
        End Property

        <XmlAttribute("IgnoraSincronizacao")> _
        Public Property IgnoraSincronizacao() As Boolean
            Get
                Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.IgnoraSincronizacao)
                If columnValue Is Nothing Then
                    ' A NULL flag reads False, the same as a stored False.
                    ' IgnoraSincronizacaoHasValue tells them apart.
                    Return False
                Else
                    Return columnValue.Value
                End If
            End Get
            Set(ByVal value As Boolean)
                ' Assigning False stores False, not NULL.
                SetColumnValue(Columns.IgnoraSincronizacao, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property IgnoraSincronizacaoHasValue() As Boolean
            Get
                ' True whenever the flag holds either True or False.
                Return GetColumnValue(Of Nullable(Of Boolean))(Columns.IgnoraSincronizacao) IsNot Nothing
            End Get
            Set(ByVal value As Boolean)
                Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.IgnoraSincronizacao)
                If Not value Then
                    SetColumnValue(Columns.IgnoraSincronizacao, Nothing)
                ElseIf columnValue Is Nothing Then
                    ' True on a NULL flag stores False, so IgnoraSincronizacao returns the same
                    ' value as before while the column stops being NULL.
                    SetColumnValue(Columns.IgnoraSincronizacao, False)
                End If
            End Set
        End Property

        <XmlAttribute("CodigoEnquadramento")> _
        Public Property CodigoEnquadramento() As String
            Get
                ' Plain string pass-through, with no NULL mapping.
                Return GetColumnValue(Of String)(Columns.CodigoEnquadramento)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.CodigoEnquadramento, value)
            End Set
        End Property

        <XmlAttribute("PlataformaConsentimento")> _
        Public Property PlataformaConsentimento() As String
            Get
                ' Last property, for the column at index 28.
                Return GetColumnValue(Of String)(Columns.PlataformaConsentimento)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.PlataformaConsentimento, value)
            End Set
        End Property

#End Region

#Region "Typed Columns"

        Public Shared ReadOnly Property Pk_EncarregadoEducacaoColumn() As TableSchema.TableColumn
            Get
                ' Columns are looked up by position, so each index here must match the order of
                ' Columns.Add in GetTableSchema. PK_EncarregadoEducacao is 0, Tipo 1, and so on up
                ' to FK_SituacaoEmprego at 17. Reordering the columns makes these properties
                ' return the wrong column.
                Return Schema.Columns(0)
            End Get
        End Property

        Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
            Get
                ' Reading Schema builds it first if needed, so these shared properties work
                ' without any instance.
                Return Schema.Columns(1)
            End Get
        End Property

        Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(2)
            End Get
        End Property

        Public Shared ReadOnly Property ResidenciaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(3)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_CodigoPostalColumn() As TableSchema.TableColumn
            Get
                ' Index 4, FK_CodigoPostal.
                Return Schema.Columns(4)
            End Get
        End Property

        Public Shared ReadOnly Property TelefoneColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(5)
            End Get
        End Property

        Public Shared ReadOnly Property TelemovelColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(6)
            End Get
        End Property

        Public Shared ReadOnly Property FaxColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(7)
            End Get
        End Property

        Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(8)
            End Get
        End Property

        Public Shared ReadOnly Property NifColumn() As TableSchema.TableColumn
            Get
                ' Index 9 is the NIF column, whose database name is upper case.
                Return Schema.Columns(9)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_NacionalidadeColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(10)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_NaturalidadeColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(11)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_DistritoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(12)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_ConcelhoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(13)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_FreguesiaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(14)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_FormacaoProfissionalColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(15)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_ProfissaoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(16)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_SituacaoEmpregoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(17)
            End Get
        End Property

        Public Shared ReadOnly Property DocIdentColumn() As TableSchema.TableColumn
            Get
                ' Indexes continue past 17. DocIdent is 18, and each later column adds one up to
                ' PlataformaConsentimento at 28, matching the Columns.Add order.
                Return Schema.Columns(18)
            End Get
        End Property

        Public Shared ReadOnly Property TipoDocumentoIdentificacaoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(19)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_PaisEmissorDocColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(20)
            End Get
        End Property

        Public Shared ReadOnly Property DataNascimentoColumn() As TableSchema.TableColumn
            Get
                ' Index 21 holds the DateTime column DataNascimento.
                Return Schema.Columns(21)
            End Get
        End Property

        Public Shared ReadOnly Property SexoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(22)
            End Get
        End Property

        Public Shared ReadOnly Property EmailInstitucionalColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(23)
            End Get
        End Property

        Public Shared ReadOnly Property NissColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(24)
            End Get
        End Property

        Public Shared ReadOnly Property SnsColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(25)
            End Get
        End Property

        Public Shared ReadOnly Property IgnoraSincronizacaoColumn() As TableSchema.TableColumn
            Get
                ' Index 26, the Boolean column.
                Return Schema.Columns(26)
            End Get
        End Property

        Public Shared ReadOnly Property CodigoEnquadramentoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(27)
            End Get
        End Property

        Public Shared ReadOnly Property PlataformaConsentimentoColumn() As TableSchema.TableColumn
            Get
                ' The highest index. The collection holds 29 columns, 0 through 28.
                Return Schema.Columns(28)
            End Get
        End Property

#End Region

#Region "Columns Struct"

        ''' <summary>
        ''' Holds the database column names as shared strings for GetColumnValue, SetColumnValue and
        ''' queries. Each string must stay equal to the ColumnName given in GetTableSchema.
        ''' </summary>
        Public Structure Columns

            ''' <summary>
            ''' A Visual Basic structure must declare at least one instance member, so this field is
            ''' present even though the names are shared.
            ''' </summary>
            Dim x As Integer
            ''' <summary>
            ''' Upper-case PK_ here, while the property is Pk_EncarregadoEducacao. GetColumnValue
            ''' and SetColumnValue receive this string, so it must equal the ColumnName exactly.
            ''' </summary>
            Public Shared Pk_EncarregadoEducacao As String = "PK_EncarregadoEducacao"
            Public Shared Tipo As String = "Tipo"
            Public Shared Nome As String = "Nome"
            Public Shared Residencia As String = "Residencia"
            ''' <summary>
            ''' FK_ prefix in the value, Fk_ in the field name. The same split holds for every FK_
            ''' field below.
            ''' </summary>
            Public Shared Fk_CodigoPostal As String = "FK_CodigoPostal"
            Public Shared Telefone As String = "Telefone"
            Public Shared Telemovel As String = "Telemovel"
            Public Shared Fax As String = "Fax"
            ''' <summary>
            ''' Fields up to Email keep the database spelling in both name and value.
            ''' </summary>
            Public Shared Email As String = "Email"
            ''' <summary>
            ''' Upper case, unlike the property name Nif. A query by name uses this exact string.
            ''' </summary>
            Public Shared Nif As String = "NIF"
            ''' <summary>
            ''' These FK_ strings must match the ColumnName of each corresponding block in
            ''' GetTableSchema.
            ''' </summary>
            Public Shared Fk_Nacionalidade As String = "FK_Nacionalidade"
            Public Shared Fk_Naturalidade As String = "FK_Naturalidade"
            Public Shared Fk_Distrito As String = "FK_Distrito"
            Public Shared Fk_Concelho As String = "FK_Concelho"
            Public Shared Fk_Freguesia As String = "FK_Freguesia"
            Public Shared Fk_FormacaoProfissional As String = "FK_FormacaoProfissional"
            Public Shared Fk_Profissao As String = "FK_Profissao"
            Public Shared Fk_SituacaoEmprego As String = "FK_SituacaoEmprego"
            ''' <summary>
            ''' Fields from DocIdent onward correspond to the columns at indexes 18 to 28.
            ''' </summary>
            Public Shared DocIdent As String = "DocIdent"
            Public Shared TipoDocumentoIdentificacao As String = "TipoDocumentoIdentificacao"
            Public Shared Fk_PaisEmissorDoc As String = "FK_PaisEmissorDoc"
            ''' <summary>
            ''' Used by both DataNascimento and DataNascimentoHasValue to read the same column.
            ''' </summary>
            Public Shared DataNascimento As String = "DataNascimento"
            Public Shared Sexo As String = "Sexo"
            Public Shared EmailInstitucional As String = "EmailInstitucional"
            Public Shared Niss As String = "Niss"
            Public Shared Sns As String = "Sns"
            Public Shared IgnoraSincronizacao As String = "IgnoraSincronizacao"
            Public Shared CodigoEnquadramento As String = "CodigoEnquadramento"
            ''' <summary>
            ''' The last field. A new column needs its name added here as well as in GetTableSchema.
            ''' </summary>
            Public Shared PlataformaConsentimento As String = "PlataformaConsentimento"
        End Structure

#End Region

#Region "Shared Query Methods"

        ''' <summary>
        ''' Creates and saves a new row in one call. An Integer parameter can never be Nothing, so
        ''' every nullable Integer column is written with the value given. Passing 0 for FK_Distrito
        ''' stores 0, not NULL. To store NULL, build an instance, set the matching HasValue property
        ''' to False, and save it.
        ''' </summary>
        Public Shared Sub Insert(ByVal varTipo As Integer, ByVal varNome As String, ByVal varResidencia As String, ByVal varFk_CodigoPostal As Integer, ByVal varTelefone As String, ByVal varTelemovel As String, ByVal varFax As String, ByVal varEmail As String, ByVal varNif As Integer, ByVal varFk_Nacionalidade As Integer, ByVal varFk_Naturalidade As Integer, ByVal varFk_Distrito As Integer, ByVal varFk_Concelho As Integer, ByVal varFk_Freguesia As Integer, ByVal varFk_FormacaoProfissional As Integer, ByVal varFk_Profissao As Integer, ByVal varFk_SituacaoEmprego As Integer)

            ' The parameterless constructor applies SetDefaults and marks the item new, so Save
            ' inserts and the database assigns PK_EncarregadoEducacao.
            Dim item As New EncarregadoEducacao()

            ' Each assignment goes through the typed property setter, which calls SetColumnValue
            ' with the matching Columns name.
            item.Tipo = varTipo

            item.Nome = varNome

            item.Residencia = varResidencia

            ' An Integer parameter, so a postal code reference of 0 is written as 0.
            item.Fk_CodigoPostal = varFk_CodigoPostal

            item.Telefone = varTelefone

            item.Telemovel = varTelemovel

            item.Fax = varFax

            item.Email = varEmail

            ' varNif must already be an Int32, the type of the NIF column. No digit-count check
            ' happens here.
            item.Nif = varNif

            item.Fk_Nacionalidade = varFk_Nacionalidade

            item.Fk_Naturalidade = varFk_Naturalidade

            ' The example from the summary: 0 here becomes a stored 0 in FK_Distrito.
            item.Fk_Distrito = varFk_Distrito

            item.Fk_Concelho = varFk_Concelho

            item.Fk_Freguesia = varFk_Freguesia

            item.Fk_FormacaoProfissional = varFk_FormacaoProfissional

            item.Fk_Profissao = varFk_Profissao

            ' Last assignment. Insert sets none of the eleven columns from DocIdent to
            ' PlataformaConsentimento, so they keep whatever the constructor left.
            item.Fk_SituacaoEmprego = varFk_SituacaoEmprego

            ' HttpContext.Current is Nothing outside an ASP.NET request, for example on a
            ' background thread. Reading User without this check would throw a
            ' NullReferenceException there, so the name comes from the thread's principal instead.
            If HttpContext.Current IsNot Nothing Then
                ' The identity name is handed to Save as the user making the change.
                item.Save(HttpContext.Current.User.Identity.Name)
            Else
                ' Outside a request the name comes from the principal attached to the current
                ' thread.
                item.Save(Threading.Thread.CurrentPrincipal.Identity.Name)
            End If
        End Sub

        ''' <summary>
        ''' Overwrites every column of the row whose key is varPk_EncarregadoEducacao with the given
        ''' values. The existing row is never read first, so a column meant to stay unchanged must
        ''' be passed its current value. As in Insert, 0 is stored rather than NULL for Integer
        ''' columns.
        ''' </summary>
        Public Shared Sub Update(ByVal varPk_EncarregadoEducacao As Integer, ByVal varTipo As Integer, ByVal varNome As String, ByVal varResidencia As String, ByVal varFk_CodigoPostal As Integer, ByVal varTelefone As String, ByVal varTelemovel As String, ByVal varFax As String, ByVal varEmail As String, ByVal varNif As Integer, ByVal varFk_Nacionalidade As Integer, ByVal varFk_Naturalidade As Integer, ByVal varFk_Distrito As Integer, ByVal varFk_Concelho As Integer, ByVal varFk_Freguesia As Integer, ByVal varFk_FormacaoProfissional As Integer, ByVal varFk_Profissao As Integer, ByVal varFk_SituacaoEmprego As Integer)

            ' A fresh instance rather than a loaded one, so no row is read before saving.
            Dim item As New EncarregadoEducacao()

            ' Save uses this key to pick the row to update. A key with no matching row changes
            ' nothing.
            item.Pk_EncarregadoEducacao = varPk_EncarregadoEducacao

            ' As in Insert, values go through the typed setters. None are compared with what the
            ' row currently holds.
            item.Tipo = varTipo

            ' Nome is written from varNome as passed, which may be Nothing.
            item.Nome = varNome

            item.Residencia = varResidencia

            item.Fk_CodigoPostal = varFk_CodigoPostal

            item.Telefone = varTelefone

            item.Telemovel = varTelemovel

            item.Fax = varFax

            item.Email = varEmail

            ' The tax number is replaced by varNif with no reference to the stored value.
            item.Nif = varNif

            item.Fk_Nacionalidade = varFk_Nacionalidade

            item.Fk_Naturalidade = varFk_Naturalidade

            item.Fk_Distrito = varFk_Distrito

            item.Fk_Concelho = varFk_Concelho

            item.Fk_Freguesia = varFk_Freguesia

            item.Fk_FormacaoProfissional = varFk_FormacaoProfissional

            item.Fk_Profissao = varFk_Profissao

            ' Last assignment. Update, like Insert, assigns none of the eleven columns from
            ' DocIdent to PlataformaConsentimento.
            item.Fk_SituacaoEmprego = varFk_SituacaoEmprego

            ' The parameterless constructor marked the item new. Clearing IsNew makes Save update
            ' the row with this key instead of inserting a new one, so this line must stay before
            ' the Save calls.
            item.IsNew = False
            ' Same identity choice as in Insert: the request user inside ASP.NET, otherwise the
            ' thread principal.
            If HttpContext.Current IsNot Nothing Then
                item.Save(HttpContext.Current.User.Identity.Name)
            Else
                ' Reached when HttpContext.Current is Nothing, as in Insert.
                item.Save(Threading.Thread.CurrentPrincipal.Identity.Name)
            End If
        End Sub

#End Region

    End Class

End Namespace
