Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
''' <summary>
''' Active record for table D_MatriculasRecuperadasLinhaMatricLOG, which has an auto-increment key
''' and 23 nullable columns. Each row holds the old and new enrolment line, status, date,
''' classification and module grade of a subject, plus audit fields.
''' </summary>
<Serializable()> _
Public Class MatriculasRecuperadasLinhaMatricLOG
    Inherits ActiveRecord(Of MatriculasRecuperadasLinhaMatricLOG)
#Region "Default Settings"
    ''' <summary>
    ''' Gathers the defaults step for three of the four constructors: the parameterless, key and
    ''' column-value constructors call it, while the Boolean constructor calls ForceDefaults or
    ''' nothing instead. A change to how those three start their column values belongs here, and the
    ''' inherited SetDefaults does the actual work.
    ''' </summary>
    Private Sub InitSetDefaults()
        SetDefaults()
    End Sub
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Insert and Update both start from this constructor and then assign the columns one by one.
    ''' Any defaults applied here are therefore replaced for every column those methods set, and in
    ''' Insert the key is the one column left untouched.
    ''' </summary>
    Public Sub New()
        ' The schema is set up before defaults are applied or a row is loaded, because both steps
        ' work from the table's column list. MarkNew then flags the record so that Save inserts
        ' it.
        SetSQLProps()
        InitSetDefaults()
        ' Update later sets IsNew back to False on an object built here. Without that reset, the
        ' mark made by this call would send its Save down the insert path.
        MarkNew()
    End Sub
    ''' <summary>
    ''' When useDatabaseDefaults is False, neither SetDefaults nor ForceDefaults runs. The record is
    ''' still marked new.
    ''' </summary>
    Public Sub New(ByVal useDatabaseDefaults As Boolean)
        ' As in the other constructors, the schema comes first, so ForceDefaults in the branch
        ' below runs against a table whose columns are already declared.
        SetSQLProps()
        If useDatabaseDefaults Then
            ' ForceDefaults is called here instead of the SetDefaults used by the other
            ' constructors.
            ForceDefaults()
        End If
        ' MarkNew sits outside the If, so both values of useDatabaseDefaults end with a record
        ' that Save inserts.
        MarkNew()
    End Sub

    ''' <summary>
    ''' keyID is matched against PK_MatriculaRecuperadaLinhaMatricLOG. Unlike the parameterless
    ''' constructor, this one does not call MarkNew.
    ''' </summary>
    Public Sub New(ByVal keyID As Object)
        ' Builds the schema before LoadByKey needs to know which column is the primary key.
        SetSQLProps()
        InitSetDefaults()
        ' Runs after InitSetDefaults, so the load is the last step in construction to set column
        ' values, and no MarkNew follows it. Example: New(5) asks for the row whose
        ' PK_MatriculaRecuperadaLinhaMatricLOG is 5.
        LoadByKey(keyID)
    End Sub

    ''' <summary>
    ''' columnName should be one of the names in the Columns structure, such as Columns.Disciplina.
    ''' Those names are the database column names, not the property names.
    ''' </summary>
    Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
        ' Example: New(Columns.NomeModulo, someName) loads by the NomeModulo column. The steps run
        ' in the same order as in the key constructor (schema, then defaults, then the load), and
        ' this constructor also leaves MarkNew uncalled.
        SetSQLProps()
        InitSetDefaults()
        LoadByParam(columnName, columnValue)
    End Sub

#End Region

#Region "Schema and Query Accessor"
    ''' <summary>
    ''' Every constructor and the Schema getter reach GetTableSchema only through this Shared
    ''' method. The IsSchemaInitialized test there is therefore the single place that decides
    ''' whether the schema is built, and the built table is kept in the Shared BaseSchema rather
    ''' than per instance.
    ''' </summary>
    Protected Shared Sub SetSQLProps()
        GetTableSchema()
    End Sub

    ''' <summary>
    ''' Returns the BaseSchema table that GetTableSchema assigns, which is the same object it
    ''' registers with the provider under the table name. CreateQuery and every typed column
    ''' accessor read columns through this property.
    ''' </summary>
    Public Shared ReadOnly Property Schema() As TableSchema.Table
        Get
            ' Built on first use, so shared members such as CreateQuery and the typed column
            ' accessors work before any instance exists.
            If BaseSchema Is Nothing Then
                SetSQLProps()
            End If
            Return BaseSchema
        End Get
    End Property

#Region "Schema Construction"
    ''' <summary>
    ''' Declares the table once. It creates the Table object for the provider named
    ''' SubSonicProvider, appends 24 columns in a fixed order, stores the table as BaseSchema and
    ''' registers it. Each column follows the same pattern: construct it against schemaTable, set
    ''' its name, type, length and five flags, then Add it.
    ''' </summary>
    Private Shared Sub GetTableSchema()
        ' The schema is built and registered with the provider only while IsSchemaInitialized is
        ' False.
        If (Not IsSchemaInitialized) Then
            'Schema declaration
            Dim schemaTable As TableSchema.Table = New TableSchema.Table("D_MatriculasRecuperadasLinhaMatricLOG", TableType.Table, DataService.GetInstance("SubSonicProvider"))
            ' The collection starts empty, and the order of the Add calls below fixes each
            ' column's position. The typed column accessors near the end of the class depend on
            ' that order.
            schemaTable.Columns = New TableSchema.TableColumnCollection()
            ' The Table constructor above and the AddSchema call at the end use the same provider
            ' literal, SubSonicProvider. Renaming one without the other would register the table
            ' with a different provider from the one it was built for.
            schemaTable.SchemaName = "dbo"

            'Columns

            Dim local_Pk_MatriculaRecuperadaLinhaMatricLOG As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            ' This string must stay identical to Columns.Pk_MatriculaRecuperadaLinhaMatricLOG,
            ' because the properties find the value by that constant, not by this local variable.
            ' Note the upper-case PK_ here, against Pk_ in the local and property names.
            local_Pk_MatriculaRecuperadaLinhaMatricLOG.ColumnName = "PK_MatriculaRecuperadaLinhaMatricLOG"
            local_Pk_MatriculaRecuperadaLinhaMatricLOG.DataType = DbType.Int32
            ' MaxLength is 0 on every Int32, DateTime and Double column in this method. Only the
            ' AnsiString columns carry a real length, either 255 or 50.
            local_Pk_MatriculaRecuperadaLinhaMatricLOG.MaxLength = 0
            ' The database assigns this value when a row is inserted, which is why Insert takes no
            ' key argument and never sets this property.
            local_Pk_MatriculaRecuperadaLinhaMatricLOG.AutoIncrement = True
            ' Only the key column is declared not nullable. Every other column accepts NULL, which
            ' is why each non-string property has a HasValue partner.
            local_Pk_MatriculaRecuperadaLinhaMatricLOG.IsNullable = False
            ' This is the only column flagged as primary key, so the record's identity is this
            ' single Int32 value.
            local_Pk_MatriculaRecuperadaLinhaMatricLOG.IsPrimaryKey = True
            local_Pk_MatriculaRecuperadaLinhaMatricLOG.IsForeignKey = False
            ' IsReadOnly is False on every column, the auto-increment key included, so the schema
            ' does not stop a value being set on it. Update depends on that to put the key on a
            ' freshly built object.
            local_Pk_MatriculaRecuperadaLinhaMatricLOG.IsReadOnly = False
            schemaTable.Columns.Add(local_Pk_MatriculaRecuperadaLinhaMatricLOG)

            ' Index 1. From here on, every column has AutoIncrement False, IsNullable True and
            ' IsPrimaryKey False, and only ColumnName, DataType and MaxLength vary.
            Dim local_Fk_MatriculaRecuperadaLOG As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_Fk_MatriculaRecuperadaLOG.ColumnName = "FK_MatriculaRecuperadaLOG"
            ' The property for this column reads it as Integer?, so a change of DataType here has
            ' to be matched by the type argument in the getter and in the HasValue accessors.
            local_Fk_MatriculaRecuperadaLOG.DataType = DbType.Int32
            local_Fk_MatriculaRecuperadaLOG.MaxLength = 0
            local_Fk_MatriculaRecuperadaLOG.AutoIncrement = False
            local_Fk_MatriculaRecuperadaLOG.IsNullable = True
            local_Fk_MatriculaRecuperadaLOG.IsPrimaryKey = False
            ' IsForeignKey is False on every FK_ column here, so the schema declares no relation
            ' to other tables. Nothing in this class checks that these ids refer to existing rows.
            local_Fk_MatriculaRecuperadaLOG.IsForeignKey = False
            local_Fk_MatriculaRecuperadaLOG.IsReadOnly = False
            schemaTable.Columns.Add(local_Fk_MatriculaRecuperadaLOG)

            ' Index 2, read back through Fk_MatrizCurricularColumn.
            Dim local_Fk_MatrizCurricular As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_Fk_MatrizCurricular.ColumnName = "FK_MatrizCurricular"
            local_Fk_MatrizCurricular.DataType = DbType.Int32
            local_Fk_MatrizCurricular.MaxLength = 0
            local_Fk_MatrizCurricular.AutoIncrement = False
            local_Fk_MatrizCurricular.IsNullable = True
            local_Fk_MatrizCurricular.IsPrimaryKey = False
            local_Fk_MatrizCurricular.IsForeignKey = False
            local_Fk_MatrizCurricular.IsReadOnly = False
            schemaTable.Columns.Add(local_Fk_MatrizCurricular)

            ' Index 3 and the first of four string columns; the others are NomeModulo, CreatedBy
            ' and ModifiedBy. String properties apply no GetValueOrDefault, so whatever
            ' GetColumnValue yields for NULL reaches the caller unchanged, and none of them has a
            ' HasValue partner.
            Dim local_Disciplina As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_Disciplina.ColumnName = "Disciplina"
            ' AnsiString is a non-Unicode string type. Disciplina and NomeModulo are both declared
            ' with a 255-character limit.
            local_Disciplina.DataType = DbType.AnsiString
            ' The Disciplina setter passes its string through untouched, and nothing in this class
            ' compares a value's length with this MaxLength.
            local_Disciplina.MaxLength = 255
            local_Disciplina.AutoIncrement = False
            local_Disciplina.IsNullable = True
            local_Disciplina.IsPrimaryKey = False
            local_Disciplina.IsForeignKey = False
            local_Disciplina.IsReadOnly = False
            schemaTable.Columns.Add(local_Disciplina)

            ' Index 4. Indexes 4 to 7 form the Antiga group, and the Nova group at 8 to 11 mirrors
            ' it with the same types in the same order: Int32, Int32, DateTime, Double.
            Dim local_Fk_LinhaMatriculaAntiga As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_Fk_LinhaMatriculaAntiga.ColumnName = "FK_LinhaMatriculaAntiga"
            local_Fk_LinhaMatriculaAntiga.DataType = DbType.Int32
            local_Fk_LinhaMatriculaAntiga.MaxLength = 0
            local_Fk_LinhaMatriculaAntiga.AutoIncrement = False
            local_Fk_LinhaMatriculaAntiga.IsNullable = True
            local_Fk_LinhaMatriculaAntiga.IsPrimaryKey = False
            local_Fk_LinhaMatriculaAntiga.IsForeignKey = False
            local_Fk_LinhaMatriculaAntiga.IsReadOnly = False
            schemaTable.Columns.Add(local_Fk_LinhaMatriculaAntiga)

            ' Index 5.
            Dim local_Fk_SituacaoAntiga As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_Fk_SituacaoAntiga.ColumnName = "FK_SituacaoAntiga"
            local_Fk_SituacaoAntiga.DataType = DbType.Int32
            local_Fk_SituacaoAntiga.MaxLength = 0
            local_Fk_SituacaoAntiga.AutoIncrement = False
            local_Fk_SituacaoAntiga.IsNullable = True
            local_Fk_SituacaoAntiga.IsPrimaryKey = False
            local_Fk_SituacaoAntiga.IsForeignKey = False
            local_Fk_SituacaoAntiga.IsReadOnly = False
            schemaTable.Columns.Add(local_Fk_SituacaoAntiga)

            ' Index 6 and the first DateTime column. Its property maps NULL to the fallback date
            ' given to GetValueOrDefault, not to DateTime's own default value.
            Dim local_DataSituacaoAntiga As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_DataSituacaoAntiga.ColumnName = "DataSituacaoAntiga"
            local_DataSituacaoAntiga.DataType = DbType.DateTime
            local_DataSituacaoAntiga.MaxLength = 0
            local_DataSituacaoAntiga.AutoIncrement = False
            local_DataSituacaoAntiga.IsNullable = True
            local_DataSituacaoAntiga.IsPrimaryKey = False
            local_DataSituacaoAntiga.IsForeignKey = False
            local_DataSituacaoAntiga.IsReadOnly = False
            schemaTable.Columns.Add(local_DataSituacaoAntiga)

            Dim local_ClassificacaoAntiga As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_ClassificacaoAntiga.ColumnName = "ClassificacaoAntiga"
            ' Classifications and grades are binary floating-point Double values. A value such as
            ' 14.5 keeps its fraction, but values are not stored as exact decimals.
            local_ClassificacaoAntiga.DataType = DbType.Double
            local_ClassificacaoAntiga.MaxLength = 0
            local_ClassificacaoAntiga.AutoIncrement = False
            local_ClassificacaoAntiga.IsNullable = True
            local_ClassificacaoAntiga.IsPrimaryKey = False
            local_ClassificacaoAntiga.IsForeignKey = False
            local_ClassificacaoAntiga.IsReadOnly = False
            schemaTable.Columns.Add(local_ClassificacaoAntiga)

            ' Index 8, the first column of the Nova group.
            Dim local_Fk_LinhaMatriculaNova As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_Fk_LinhaMatriculaNova.ColumnName = "FK_LinhaMatriculaNova"
            local_Fk_LinhaMatriculaNova.DataType = DbType.Int32
            local_Fk_LinhaMatriculaNova.MaxLength = 0
            local_Fk_LinhaMatriculaNova.AutoIncrement = False
            local_Fk_LinhaMatriculaNova.IsNullable = True
            local_Fk_LinhaMatriculaNova.IsPrimaryKey = False
            local_Fk_LinhaMatriculaNova.IsForeignKey = False
            local_Fk_LinhaMatriculaNova.IsReadOnly = False
            schemaTable.Columns.Add(local_Fk_LinhaMatriculaNova)

            ' Index 9.
            Dim local_Fk_SituacaoNova As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_Fk_SituacaoNova.ColumnName = "FK_SituacaoNova"
            local_Fk_SituacaoNova.DataType = DbType.Int32
            local_Fk_SituacaoNova.MaxLength = 0
            local_Fk_SituacaoNova.AutoIncrement = False
            local_Fk_SituacaoNova.IsNullable = True
            local_Fk_SituacaoNova.IsPrimaryKey = False
            local_Fk_SituacaoNova.IsForeignKey = False
            local_Fk_SituacaoNova.IsReadOnly = False
            schemaTable.Columns.Add(local_Fk_SituacaoNova)

            ' Index 10. Every DateTime column uses the same fallback date in its getter and in its
            ' HasValue setter.
            Dim local_DataSituacaoNova As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_DataSituacaoNova.ColumnName = "DataSituacaoNova"
            local_DataSituacaoNova.DataType = DbType.DateTime
            local_DataSituacaoNova.MaxLength = 0
            local_DataSituacaoNova.AutoIncrement = False
            local_DataSituacaoNova.IsNullable = True
            local_DataSituacaoNova.IsPrimaryKey = False
            local_DataSituacaoNova.IsForeignKey = False
            local_DataSituacaoNova.IsReadOnly = False
            schemaTable.Columns.Add(local_DataSituacaoNova)

            ' Index 11, the last column of the Nova group.
            Dim local_ClassificacaoNova As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_ClassificacaoNova.ColumnName = "ClassificacaoNova"
            local_ClassificacaoNova.DataType = DbType.Double
            local_ClassificacaoNova.MaxLength = 0
            local_ClassificacaoNova.AutoIncrement = False
            local_ClassificacaoNova.IsNullable = True
            local_ClassificacaoNova.IsPrimaryKey = False
            local_ClassificacaoNova.IsForeignKey = False
            local_ClassificacaoNova.IsReadOnly = False
            schemaTable.Columns.Add(local_ClassificacaoNova)

            ' Index 12. Indexes 12 to 19 hold the module data: the module id and name at 12 and
            ' 13, an Antiga group of line id, grade and grade date at 14 to 16, and a Nova group
            ' with the same three types at 17 to 19.
            Dim local_Fk_ModuloCurricular As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_Fk_ModuloCurricular.ColumnName = "FK_ModuloCurricular"
            local_Fk_ModuloCurricular.DataType = DbType.Int32
            local_Fk_ModuloCurricular.MaxLength = 0
            local_Fk_ModuloCurricular.AutoIncrement = False
            local_Fk_ModuloCurricular.IsNullable = True
            local_Fk_ModuloCurricular.IsPrimaryKey = False
            local_Fk_ModuloCurricular.IsForeignKey = False
            local_Fk_ModuloCurricular.IsReadOnly = False
            schemaTable.Columns.Add(local_Fk_ModuloCurricular)

            ' Index 13, the second 255-character AnsiString, handled the same way as Disciplina.
            Dim local_NomeModulo As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_NomeModulo.ColumnName = "NomeModulo"
            local_NomeModulo.DataType = DbType.AnsiString
            local_NomeModulo.MaxLength = 255
            local_NomeModulo.AutoIncrement = False
            local_NomeModulo.IsNullable = True
            local_NomeModulo.IsPrimaryKey = False
            local_NomeModulo.IsForeignKey = False
            local_NomeModulo.IsReadOnly = False
            schemaTable.Columns.Add(local_NomeModulo)

            ' Index 14.
            Dim local_Fk_LinhaMatriculaModuloAntiga As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_Fk_LinhaMatriculaModuloAntiga.ColumnName = "FK_LinhaMatriculaModuloAntiga"
            local_Fk_LinhaMatriculaModuloAntiga.DataType = DbType.Int32
            local_Fk_LinhaMatriculaModuloAntiga.MaxLength = 0
            local_Fk_LinhaMatriculaModuloAntiga.AutoIncrement = False
            local_Fk_LinhaMatriculaModuloAntiga.IsNullable = True
            local_Fk_LinhaMatriculaModuloAntiga.IsPrimaryKey = False
            local_Fk_LinhaMatriculaModuloAntiga.IsForeignKey = False
            local_Fk_LinhaMatriculaModuloAntiga.IsReadOnly = False
            schemaTable.Columns.Add(local_Fk_LinhaMatriculaModuloAntiga)

            ' Index 15, a Double like the classification columns.
            Dim local_NotaAntiga As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_NotaAntiga.ColumnName = "NotaAntiga"
            local_NotaAntiga.DataType = DbType.Double
            local_NotaAntiga.MaxLength = 0
            local_NotaAntiga.AutoIncrement = False
            local_NotaAntiga.IsNullable = True
            local_NotaAntiga.IsPrimaryKey = False
            local_NotaAntiga.IsForeignKey = False
            local_NotaAntiga.IsReadOnly = False
            schemaTable.Columns.Add(local_NotaAntiga)

            ' Index 16.
            Dim local_DataNotaAntiga As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_DataNotaAntiga.ColumnName = "DataNotaAntiga"
            local_DataNotaAntiga.DataType = DbType.DateTime
            local_DataNotaAntiga.MaxLength = 0
            local_DataNotaAntiga.AutoIncrement = False
            local_DataNotaAntiga.IsNullable = True
            local_DataNotaAntiga.IsPrimaryKey = False
            local_DataNotaAntiga.IsForeignKey = False
            local_DataNotaAntiga.IsReadOnly = False
            schemaTable.Columns.Add(local_DataNotaAntiga)

            ' Index 17.
            Dim local_Fk_LinhaMatriculaModuloNova As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_Fk_LinhaMatriculaModuloNova.ColumnName = "FK_LinhaMatriculaModuloNova"
            local_Fk_LinhaMatriculaModuloNova.DataType = DbType.Int32
            local_Fk_LinhaMatriculaModuloNova.MaxLength = 0
            local_Fk_LinhaMatriculaModuloNova.AutoIncrement = False
            local_Fk_LinhaMatriculaModuloNova.IsNullable = True
            local_Fk_LinhaMatriculaModuloNova.IsPrimaryKey = False
            local_Fk_LinhaMatriculaModuloNova.IsForeignKey = False
            local_Fk_LinhaMatriculaModuloNova.IsReadOnly = False
            schemaTable.Columns.Add(local_Fk_LinhaMatriculaModuloNova)

            ' Index 18.
            Dim local_NotaNova As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_NotaNova.ColumnName = "NotaNova"
            local_NotaNova.DataType = DbType.Double
            local_NotaNova.MaxLength = 0
            local_NotaNova.AutoIncrement = False
            local_NotaNova.IsNullable = True
            local_NotaNova.IsPrimaryKey = False
            local_NotaNova.IsForeignKey = False
            local_NotaNova.IsReadOnly = False
            schemaTable.Columns.Add(local_NotaNova)

            ' Index 19, closing the module Nova group.
            Dim local_DataNotaNova As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_DataNotaNova.ColumnName = "DataNotaNova"
            local_DataNotaNova.DataType = DbType.DateTime
            local_DataNotaNova.MaxLength = 0
            local_DataNotaNova.AutoIncrement = False
            local_DataNotaNova.IsNullable = True
            local_DataNotaNova.IsPrimaryKey = False
            local_DataNotaNova.IsForeignKey = False
            local_DataNotaNova.IsReadOnly = False
            schemaTable.Columns.Add(local_DataNotaNova)

            ' Indexes 20 to 23 are the audit columns. In this schema they are ordinary nullable
            ' columns, and Insert and Update set them from caller arguments like any other column.
            Dim local_CreatedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_CreatedOn.ColumnName = "CreatedOn"
            local_CreatedOn.DataType = DbType.DateTime
            local_CreatedOn.MaxLength = 0
            local_CreatedOn.AutoIncrement = False
            local_CreatedOn.IsNullable = True
            local_CreatedOn.IsPrimaryKey = False
            local_CreatedOn.IsForeignKey = False
            local_CreatedOn.IsReadOnly = False
            schemaTable.Columns.Add(local_CreatedOn)

            ' Index 21.
            Dim local_CreatedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_CreatedBy.ColumnName = "CreatedBy"
            local_CreatedBy.DataType = DbType.AnsiString
            ' CreatedBy and ModifiedBy are declared with a 50-character limit, which bounds any
            ' user name stored in them.
            local_CreatedBy.MaxLength = 50
            local_CreatedBy.AutoIncrement = False
            local_CreatedBy.IsNullable = True
            local_CreatedBy.IsPrimaryKey = False
            local_CreatedBy.IsForeignKey = False
            local_CreatedBy.IsReadOnly = False
            schemaTable.Columns.Add(local_CreatedBy)

            ' Index 22.
            Dim local_ModifiedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_ModifiedOn.ColumnName = "ModifiedOn"
            local_ModifiedOn.DataType = DbType.DateTime
            local_ModifiedOn.MaxLength = 0
            local_ModifiedOn.AutoIncrement = False
            local_ModifiedOn.IsNullable = True
            local_ModifiedOn.IsPrimaryKey = False
            local_ModifiedOn.IsForeignKey = False
            local_ModifiedOn.IsReadOnly = False
            schemaTable.Columns.Add(local_ModifiedOn)

            Dim local_ModifiedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            local_ModifiedBy.ColumnName = "ModifiedBy"
            local_ModifiedBy.DataType = DbType.AnsiString
            ' Index 23 is the last Add. A column appended after it would become index 24 and would
            ' need its own Columns entry and typed accessor, and Insert and Update would need
            ' another argument to set it.
            local_ModifiedBy.MaxLength = 50
            local_ModifiedBy.AutoIncrement = False
            local_ModifiedBy.IsNullable = True
            local_ModifiedBy.IsPrimaryKey = False
            local_ModifiedBy.IsForeignKey = False
            local_ModifiedBy.IsReadOnly = False
            schemaTable.Columns.Add(local_ModifiedBy)

            ' Schema returns BaseSchema, so it is set here before the same table is registered
            ' with the provider.
            BaseSchema = schemaTable
            'add this schema to the provider
            DataService.Providers("SubSonicProvider").AddSchema("D_MatriculasRecuperadasLinhaMatricLOG", schemaTable)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Reading Schema here builds the table schema first if it does not exist yet.
    ''' </summary>
    Public Shared Function CreateQuery() As Query
        ' Each call constructs a new Query over the shared table, so conditions added by one
        ' caller stay on that Query object only. The column names for those conditions come from
        ' the Columns structure.
        Return New Query(Schema)
    End Function
#End Region

#Region "Props"
    ''' <summary>
    ''' The key is read as a plain Integer because its column is not nullable. It has no HasValue
    ''' partner.
    ''' </summary>
    <XmlAttribute("Pk_MatriculaRecuperadaLinhaMatricLOG")> _
    Public Property Pk_MatriculaRecuperadaLinhaMatricLOG() As Integer
        Get
            ' Unlike the other numeric getters, this one asks for Integer, not Integer?, and
            ' applies no default. On a record built by the parameterless constructor and not yet
            ' saved, the database has not assigned the key.
            Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaRecuperadaLinhaMatricLOG)
        End Get
        Set(ByVal value As Integer)
            ' Update is the caller shown here that writes the key. Insert leaves it alone.
            SetColumnValue(Columns.Pk_MatriculaRecuperadaLinhaMatricLOG, value)
        End Set
    End Property

    ''' <summary>
    ''' The XML attribute name follows the property spelling with Fk_, while the database column
    ''' uses FK_. XML names and column names therefore differ in case for every FK_ and PK_ column.
    ''' </summary>
    <XmlAttribute("Fk_MatriculaRecuperadaLOG")> _
    Public Property Fk_MatriculaRecuperadaLOG() As Integer
        Get
            ' A NULL column reads as 0, the same as a stored 0. Use
            ' Fk_MatriculaRecuperadaLOGHasValue to tell them apart. Every nullable Integer and
            ' Double property below behaves the same way.
            Return GetColumnValue(Of Integer?)(Columns.Fk_MatriculaRecuperadaLOG).GetValueOrDefault(0)
        End Get
        Set(ByVal value As Integer)
            ' The argument is a non-nullable Integer, so this setter can only ever store a number.
            ' Clearing the column to NULL needs the HasValue partner.
            SetColumnValue(Columns.Fk_MatriculaRecuperadaLOG, value)
        End Set
    End Property
    ''' <summary>
    ''' Marked XmlIgnore, so XML serialization carries only the plain value. A NULL column is
    ''' written as 0 and reads back as a stored 0, so the NULL does not survive a round trip.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fk_MatriculaRecuperadaLOGHasValue() As Boolean
        Get
            Return GetColumnValue(Of Integer?)(Columns.Fk_MatriculaRecuperadaLOG).HasValue
        End Get
        Set(ByVal value As Boolean)
            ' False always clears the column to NULL. True writes 0 only when the column is NULL
            ' and leaves an existing value alone, so setting True never overwrites data.
            Dim val = GetColumnValue(Of Integer?)(Columns.Fk_MatriculaRecuperadaLOG)
            If (Not value) Then
                SetColumnValue(Columns.Fk_MatriculaRecuperadaLOG, Nothing)
            ElseIf value And Not val.HasValue Then
                ' Example: with the column NULL, setting HasValue to True finds val.HasValue False
                ' and writes 0. The property still reads 0, but HasValue now reads True. Had the
                ' column held 7, the same assignment would write nothing and leave 7 in place.
                SetColumnValue(Columns.Fk_MatriculaRecuperadaLOG, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same shape as Fk_MatriculaRecuperadaLOG: a plain Integer over an Integer? read, with a
    ''' HasValue partner to reach NULL.
    ''' </summary>
    <XmlAttribute("Fk_MatrizCurricular")> _
    Public Property Fk_MatrizCurricular() As Integer
        Get
            Return GetColumnValue(Of Integer?)(Columns.Fk_MatrizCurricular).GetValueOrDefault(0)
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_MatrizCurricular, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property Fk_MatrizCurricularHasValue() As Boolean
        Get
            Return GetColumnValue(Of Integer?)(Columns.Fk_MatrizCurricular).HasValue
        End Get
        Set(ByVal value As Boolean)
            ' val is read before any write, so the ElseIf tests whether the column was NULL at the
            ' moment the setter ran.
            Dim val = GetColumnValue(Of Integer?)(Columns.Fk_MatrizCurricular)
            If (Not value) Then
                SetColumnValue(Columns.Fk_MatrizCurricular, Nothing)
            ElseIf value And Not val.HasValue Then
                SetColumnValue(Columns.Fk_MatrizCurricular, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' With no HasValue partner, the way to clear this column is to assign Nothing. That reaches
    ''' SetColumnValue as the same Nothing the HasValue setters use to clear a column.
    ''' </summary>
    <XmlAttribute("Disciplina")> _
    Public Property Disciplina() As String
        Get
            Return GetColumnValue(Of String)(Columns.Disciplina)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.Disciplina, value)
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes FK_LinhaMatriculaAntiga, index 4. Its HasValue partner below follows the
    ''' same three cases as the first one: False clears, True on NULL writes 0, and True on a value
    ''' leaves it.
    ''' </summary>
    <XmlAttribute("Fk_LinhaMatriculaAntiga")> _
    Public Property Fk_LinhaMatriculaAntiga() As Integer
        Get
            Return GetColumnValue(Of Integer?)(Columns.Fk_LinhaMatriculaAntiga).GetValueOrDefault(0)
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_LinhaMatriculaAntiga, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property Fk_LinhaMatriculaAntigaHasValue() As Boolean
        Get
            Return GetColumnValue(Of Integer?)(Columns.Fk_LinhaMatriculaAntiga).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim val = GetColumnValue(Of Integer?)(Columns.Fk_LinhaMatriculaAntiga)
            If (Not value) Then
                SetColumnValue(Columns.Fk_LinhaMatriculaAntiga, Nothing)
            ElseIf value And Not val.HasValue Then
                SetColumnValue(Columns.Fk_LinhaMatriculaAntiga, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads FK_SituacaoAntiga. A NULL status and a stored 0 both read as 0 here.
    ''' </summary>
    <XmlAttribute("Fk_SituacaoAntiga")> _
    Public Property Fk_SituacaoAntiga() As Integer
        Get
            Return GetColumnValue(Of Integer?)(Columns.Fk_SituacaoAntiga).GetValueOrDefault(0)
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_SituacaoAntiga, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property Fk_SituacaoAntigaHasValue() As Boolean
        Get
            Return GetColumnValue(Of Integer?)(Columns.Fk_SituacaoAntiga).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim val = GetColumnValue(Of Integer?)(Columns.Fk_SituacaoAntiga)
            If (Not value) Then
                SetColumnValue(Columns.Fk_SituacaoAntiga, Nothing)
            ElseIf value And Not val.HasValue Then
                SetColumnValue(Columns.Fk_SituacaoAntiga, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Example: a row whose DataSituacaoAntiga is NULL reads as the fallback date, and so does a
    ''' row that really stores that date. Only DataSituacaoAntigaHasValue tells the two apart.
    ''' </summary>
    <XmlAttribute("DataSituacaoAntiga")> _
    Public Property DataSituacaoAntiga() As DateTime
        Get
            Return GetColumnValue(Of DateTime?)(Columns.DataSituacaoAntiga).GetValueOrDefault(New DateTime(1900, 1, 1))
        End Get
        Set(ByVal value As DateTime)
            SetColumnValue(Columns.DataSituacaoAntiga, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property DataSituacaoAntigaHasValue() As Boolean
        Get
            Return GetColumnValue(Of DateTime?)(Columns.DataSituacaoAntiga).HasValue
        End Get
        Set(ByVal value As Boolean)
            ' This is the same test as in the numeric partners, except that setting True on a NULL
            ' date writes the fallback date instead of 0.
            Dim val = GetColumnValue(Of DateTime?)(Columns.DataSituacaoAntiga)
            If (Not value) Then
                SetColumnValue(Columns.DataSituacaoAntiga, Nothing)
            ElseIf value And Not val.HasValue Then
                ' Setting True on a NULL date stores 1 January 1900, the same value the getter
                ' returns for NULL. The date read before and after is therefore identical, and
                ' only HasValue changes.
                SetColumnValue(Columns.DataSituacaoAntiga, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ''' <summary>
    ''' NULL reads as 0.0, the same as a stored classification of 0, and ClassificacaoAntigaHasValue
    ''' separates the two.
    ''' </summary>
    <XmlAttribute("ClassificacaoAntiga")> _
    Public Property ClassificacaoAntiga() As Double
        Get
            Return GetColumnValue(Of Double?)(Columns.ClassificacaoAntiga).GetValueOrDefault(0)
        End Get
        Set(ByVal value As Double)
            SetColumnValue(Columns.ClassificacaoAntiga, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property ClassificacaoAntigaHasValue() As Boolean
        Get
            Return GetColumnValue(Of Double?)(Columns.ClassificacaoAntiga).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim val = GetColumnValue(Of Double?)(Columns.ClassificacaoAntiga)
            If (Not value) Then
                SetColumnValue(Columns.ClassificacaoAntiga, Nothing)
            ElseIf value And Not val.HasValue Then
                ' Example: after HasValue is set True on a NULL classification, the column holds
                ' 0.0, so ClassificacaoAntiga still reads 0 and HasValue now reads True.
                SetColumnValue(Columns.ClassificacaoAntiga, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nova counterpart of Fk_LinhaMatriculaAntiga, built the same way.
    ''' </summary>
    <XmlAttribute("Fk_LinhaMatriculaNova")> _
    Public Property Fk_LinhaMatriculaNova() As Integer
        Get
            Return GetColumnValue(Of Integer?)(Columns.Fk_LinhaMatriculaNova).GetValueOrDefault(0)
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_LinhaMatriculaNova, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property Fk_LinhaMatriculaNovaHasValue() As Boolean
        Get
            Return GetColumnValue(Of Integer?)(Columns.Fk_LinhaMatriculaNova).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim val = GetColumnValue(Of Integer?)(Columns.Fk_LinhaMatriculaNova)
            If (Not value) Then
                SetColumnValue(Columns.Fk_LinhaMatriculaNova, Nothing)
            ElseIf value And Not val.HasValue Then
                SetColumnValue(Columns.Fk_LinhaMatriculaNova, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nova counterpart of Fk_SituacaoAntiga, with the same NULL-to-0 reading.
    ''' </summary>
    <XmlAttribute("Fk_SituacaoNova")> _
    Public Property Fk_SituacaoNova() As Integer
        Get
            Return GetColumnValue(Of Integer?)(Columns.Fk_SituacaoNova).GetValueOrDefault(0)
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_SituacaoNova, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property Fk_SituacaoNovaHasValue() As Boolean
        Get
            Return GetColumnValue(Of Integer?)(Columns.Fk_SituacaoNova).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim val = GetColumnValue(Of Integer?)(Columns.Fk_SituacaoNova)
            If (Not value) Then
                SetColumnValue(Columns.Fk_SituacaoNova, Nothing)
            ElseIf value And Not val.HasValue Then
                SetColumnValue(Columns.Fk_SituacaoNova, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' As with DataSituacaoAntiga, NULL and a stored fallback date read the same here.
    ''' </summary>
    <XmlAttribute("DataSituacaoNova")> _
    Public Property DataSituacaoNova() As DateTime
        Get
            Return GetColumnValue(Of DateTime?)(Columns.DataSituacaoNova).GetValueOrDefault(New DateTime(1900, 1, 1))
        End Get
        Set(ByVal value As DateTime)
            SetColumnValue(Columns.DataSituacaoNova, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property DataSituacaoNovaHasValue() As Boolean
        Get
            Return GetColumnValue(Of DateTime?)(Columns.DataSituacaoNova).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim val = GetColumnValue(Of DateTime?)(Columns.DataSituacaoNova)
            If (Not value) Then
                SetColumnValue(Columns.DataSituacaoNova, Nothing)
            ElseIf value And Not val.HasValue Then
                SetColumnValue(Columns.DataSituacaoNova, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nova counterpart of ClassificacaoAntiga, read as Double? and defaulting to 0.
    ''' </summary>
    <XmlAttribute("ClassificacaoNova")> _
    Public Property ClassificacaoNova() As Double
        Get
            Return GetColumnValue(Of Double?)(Columns.ClassificacaoNova).GetValueOrDefault(0)
        End Get
        Set(ByVal value As Double)
            SetColumnValue(Columns.ClassificacaoNova, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property ClassificacaoNovaHasValue() As Boolean
        Get
            Return GetColumnValue(Of Double?)(Columns.ClassificacaoNova).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim val = GetColumnValue(Of Double?)(Columns.ClassificacaoNova)
            If (Not value) Then
                SetColumnValue(Columns.ClassificacaoNova, Nothing)
            ElseIf value And Not val.HasValue Then
                SetColumnValue(Columns.ClassificacaoNova, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' FK_ModuloCurricular, index 12, follows the Integer pattern.
    ''' </summary>
    <XmlAttribute("Fk_ModuloCurricular")> _
    Public Property Fk_ModuloCurricular() As Integer
        Get
            Return GetColumnValue(Of Integer?)(Columns.Fk_ModuloCurricular).GetValueOrDefault(0)
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_ModuloCurricular, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property Fk_ModuloCurricularHasValue() As Boolean
        Get
            Return GetColumnValue(Of Integer?)(Columns.Fk_ModuloCurricular).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim val = GetColumnValue(Of Integer?)(Columns.Fk_ModuloCurricular)
            If (Not value) Then
                SetColumnValue(Columns.Fk_ModuloCurricular, Nothing)
            ElseIf value And Not val.HasValue Then
                SetColumnValue(Columns.Fk_ModuloCurricular, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The second string property, with the same rules as Disciplina: no default and no HasValue
    ''' partner.
    ''' </summary>
    <XmlAttribute("NomeModulo")> _
    Public Property NomeModulo() As String
        Get
            Return GetColumnValue(Of String)(Columns.NomeModulo)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.NomeModulo, value)
        End Set
    End Property

    ''' <summary>
    ''' FK_LinhaMatriculaModuloAntiga, index 14, follows the Integer pattern.
    ''' </summary>
    <XmlAttribute("Fk_LinhaMatriculaModuloAntiga")> _
    Public Property Fk_LinhaMatriculaModuloAntiga() As Integer
        Get
            Return GetColumnValue(Of Integer?)(Columns.Fk_LinhaMatriculaModuloAntiga).GetValueOrDefault(0)
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_LinhaMatriculaModuloAntiga, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property Fk_LinhaMatriculaModuloAntigaHasValue() As Boolean
        Get
            Return GetColumnValue(Of Integer?)(Columns.Fk_LinhaMatriculaModuloAntiga).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim val = GetColumnValue(Of Integer?)(Columns.Fk_LinhaMatriculaModuloAntiga)
            If (Not value) Then
                SetColumnValue(Columns.Fk_LinhaMatriculaModuloAntiga, Nothing)
            ElseIf value And Not val.HasValue Then
                SetColumnValue(Columns.Fk_LinhaMatriculaModuloAntiga, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' A NULL NotaAntiga and a stored grade of 0 both read as 0, so check NotaAntigaHasValue before
    ''' treating 0 as a real grade.
    ''' </summary>
    <XmlAttribute("NotaAntiga")> _
    Public Property NotaAntiga() As Double
        Get
            Return GetColumnValue(Of Double?)(Columns.NotaAntiga).GetValueOrDefault(0)
        End Get
        Set(ByVal value As Double)
            SetColumnValue(Columns.NotaAntiga, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property NotaAntigaHasValue() As Boolean
        Get
            Return GetColumnValue(Of Double?)(Columns.NotaAntiga).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim val = GetColumnValue(Of Double?)(Columns.NotaAntiga)
            If (Not value) Then
                SetColumnValue(Columns.NotaAntiga, Nothing)
            ElseIf value And Not val.HasValue Then
                SetColumnValue(Columns.NotaAntiga, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' DataNotaAntiga uses the same fallback date as the other DateTime columns.
    ''' </summary>
    <XmlAttribute("DataNotaAntiga")> _
    Public Property DataNotaAntiga() As DateTime
        Get
            Return GetColumnValue(Of DateTime?)(Columns.DataNotaAntiga).GetValueOrDefault(New DateTime(1900, 1, 1))
        End Get
        Set(ByVal value As DateTime)
            SetColumnValue(Columns.DataNotaAntiga, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property DataNotaAntigaHasValue() As Boolean
        Get
            Return GetColumnValue(Of DateTime?)(Columns.DataNotaAntiga).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim val = GetColumnValue(Of DateTime?)(Columns.DataNotaAntiga)
            If (Not value) Then
                SetColumnValue(Columns.DataNotaAntiga, Nothing)
            ElseIf value And Not val.HasValue Then
                SetColumnValue(Columns.DataNotaAntiga, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ''' <summary>
    ''' FK_LinhaMatriculaModuloNova, index 17, follows the Integer pattern.
    ''' </summary>
    <XmlAttribute("Fk_LinhaMatriculaModuloNova")> _
    Public Property Fk_LinhaMatriculaModuloNova() As Integer
        Get
            Return GetColumnValue(Of Integer?)(Columns.Fk_LinhaMatriculaModuloNova).GetValueOrDefault(0)
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_LinhaMatriculaModuloNova, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property Fk_LinhaMatriculaModuloNovaHasValue() As Boolean
        Get
            Return GetColumnValue(Of Integer?)(Columns.Fk_LinhaMatriculaModuloNova).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim val = GetColumnValue(Of Integer?)(Columns.Fk_LinhaMatriculaModuloNova)
            If (Not value) Then
                SetColumnValue(Columns.Fk_LinhaMatriculaModuloNova, Nothing)
            ElseIf value And Not val.HasValue Then
                SetColumnValue(Columns.Fk_LinhaMatriculaModuloNova, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same NULL-to-0 rule as NotaAntiga.
    ''' </summary>
    <XmlAttribute("NotaNova")> _
    Public Property NotaNova() As Double
        Get
            Return GetColumnValue(Of Double?)(Columns.NotaNova).GetValueOrDefault(0)
        End Get
        Set(ByVal value As Double)
            SetColumnValue(Columns.NotaNova, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property NotaNovaHasValue() As Boolean
        Get
            Return GetColumnValue(Of Double?)(Columns.NotaNova).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim val = GetColumnValue(Of Double?)(Columns.NotaNova)
            If (Not value) Then
                SetColumnValue(Columns.NotaNova, Nothing)
            ElseIf value And Not val.HasValue Then
                SetColumnValue(Columns.NotaNova, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' DataNotaNova, index 19, follows the DateTime pattern.
    ''' </summary>
    <XmlAttribute("DataNotaNova")> _
    Public Property DataNotaNova() As DateTime
        Get
            Return GetColumnValue(Of DateTime?)(Columns.DataNotaNova).GetValueOrDefault(New DateTime(1900, 1, 1))
        End Get
        Set(ByVal value As DateTime)
            SetColumnValue(Columns.DataNotaNova, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property DataNotaNovaHasValue() As Boolean
        Get
            Return GetColumnValue(Of DateTime?)(Columns.DataNotaNova).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim val = GetColumnValue(Of DateTime?)(Columns.DataNotaNova)
            If (Not value) Then
                SetColumnValue(Columns.DataNotaNova, Nothing)
            ElseIf value And Not val.HasValue Then
                SetColumnValue(Columns.DataNotaNova, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ''' <summary>
    ''' CreatedOn follows the DateTime pattern, so an unset creation time reads as the fallback
    ''' date, because GetValueOrDefault returns a value instead of raising.
    ''' </summary>
    <XmlAttribute("CreatedOn")> _
    Public Property CreatedOn() As DateTime
        Get
            Return GetColumnValue(Of DateTime?)(Columns.CreatedOn).GetValueOrDefault(New DateTime(1900, 1, 1))
        End Get
        Set(ByVal value As DateTime)
            SetColumnValue(Columns.CreatedOn, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property CreatedOnHasValue() As Boolean
        Get
            Return GetColumnValue(Of DateTime?)(Columns.CreatedOn).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim val = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
            If (Not value) Then
                SetColumnValue(Columns.CreatedOn, Nothing)
            ElseIf value And Not val.HasValue Then
                SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ''' <summary>
    ''' CreatedBy is a plain string like Disciplina, and this setter does not check the 50-character
    ''' limit from the schema.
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
    ''' ModifiedOn, index 22, follows the DateTime pattern.
    ''' </summary>
    <XmlAttribute("ModifiedOn")> _
    Public Property ModifiedOn() As DateTime
        Get
            Return GetColumnValue(Of DateTime?)(Columns.ModifiedOn).GetValueOrDefault(New DateTime(1900, 1, 1))
        End Get
        Set(ByVal value As DateTime)
            SetColumnValue(Columns.ModifiedOn, value)
        End Set
    End Property
    <XmlIgnore()> _
    Public Property ModifiedOnHasValue() As Boolean
        Get
            Return GetColumnValue(Of DateTime?)(Columns.ModifiedOn).HasValue
        End Get
        Set(ByVal value As Boolean)
            Dim val = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
            If (Not value) Then
                SetColumnValue(Columns.ModifiedOn, Nothing)
            ElseIf value And Not val.HasValue Then
                SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    ''' <summary>
    ''' The last property, for index 23, where the string rules of Disciplina apply.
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


#Region "Update/Insert Methods"
    ''' <summary>
    ''' Builds a new record from the arguments, taken in column order, and saves it immediately
    ''' under the current user's name. The key is not a parameter because the database assigns it.
    ''' </summary>
    Public Shared Sub Insert(ByVal varFk_MatriculaRecuperadaLOG As Integer, ByVal varFk_MatrizCurricular As Integer, ByVal varDisciplina As String, ByVal varFk_LinhaMatriculaAntiga As Integer, ByVal varFk_SituacaoAntiga As Integer, ByVal varDataSituacaoAntiga As DateTime, ByVal varClassificacaoAntiga As Double, ByVal varFk_LinhaMatriculaNova As Integer, ByVal varFk_SituacaoNova As Integer, ByVal varDataSituacaoNova As DateTime, ByVal varClassificacaoNova As Double, ByVal varFk_ModuloCurricular As Integer, ByVal varNomeModulo As String, ByVal varFk_LinhaMatriculaModuloAntiga As Integer, ByVal varNotaAntiga As Double, ByVal varDataNotaAntiga As DateTime, ByVal varFk_LinhaMatriculaModuloNova As Integer, ByVal varNotaNova As Double, ByVal varDataNotaNova As DateTime, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String)
        ' This constructor marks the item new, so the Save at the end inserts a row.
        Dim item As New MatriculasRecuperadasLinhaMatricLOG()

        ' Each nullable column is set through its non-nullable property, so Insert never stores
        ' NULL. A caller with no value still writes 0, or whatever date it passes. To store NULL,
        ' build an instance, set the matching HasValue property to False, and save it.
        item.Fk_MatriculaRecuperadaLOG = varFk_MatriculaRecuperadaLOG
        ' A caller who passes Nothing for an Integer or Double argument gets 0, because Visual
        ' Basic converts Nothing to the type's default value before this method runs.
        item.Fk_MatrizCurricular = varFk_MatrizCurricular
        item.Disciplina = varDisciplina
        item.Fk_LinhaMatriculaAntiga = varFk_LinhaMatriculaAntiga
        item.Fk_SituacaoAntiga = varFk_SituacaoAntiga
        ' Nothing passed as a DateTime argument becomes DateTime's default value. That differs
        ' from the fallback date the getters return for NULL, so the two stay distinguishable when
        ' read back.
        item.DataSituacaoAntiga = varDataSituacaoAntiga
        item.ClassificacaoAntiga = varClassificacaoAntiga
        item.Fk_LinhaMatriculaNova = varFk_LinhaMatriculaNova
        item.Fk_SituacaoNova = varFk_SituacaoNova
        item.DataSituacaoNova = varDataSituacaoNova
        item.ClassificacaoNova = varClassificacaoNova
        item.Fk_ModuloCurricular = varFk_ModuloCurricular
        item.NomeModulo = varNomeModulo
        item.Fk_LinhaMatriculaModuloAntiga = varFk_LinhaMatriculaModuloAntiga
        item.NotaAntiga = varNotaAntiga
        item.DataNotaAntiga = varDataNotaAntiga
        item.Fk_LinhaMatriculaModuloNova = varFk_LinhaMatriculaModuloNova
        item.NotaNova = varNotaNova
        item.DataNotaNova = varDataNotaNova
        ' This method itself does not fill the audit columns from the clock or the current user.
        ' CreatedOn, CreatedBy, ModifiedOn and ModifiedBy are assigned from the arguments as
        ' given.
        item.CreatedOn = varCreatedOn
        item.CreatedBy = varCreatedBy
        item.ModifiedOn = varModifiedOn
        item.ModifiedBy = varModifiedBy

        ' HttpContext.Current is Nothing outside an ASP.NET request, for example on a background
        ' thread or in a console host. In that case the user name comes from the thread's
        ' principal instead.
        If System.Web.HttpContext.Current IsNot Nothing Then
            ' Both branches call the same Save overload, and only the source of the user name
            ' differs.
            item.Save(System.Web.HttpContext.Current.User.Identity.Name)
        Else
            item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
        End If
    End Sub

    ''' <summary>
    ''' Takes the key first, then the same 23 values in the same order as Insert, and overwrites the
    ''' row with that key.
    ''' </summary>
    Public Shared Sub Update(ByVal varPk_MatriculaRecuperadaLinhaMatricLOG As Integer, ByVal varFk_MatriculaRecuperadaLOG As Integer, ByVal varFk_MatrizCurricular As Integer, ByVal varDisciplina As String, ByVal varFk_LinhaMatriculaAntiga As Integer, ByVal varFk_SituacaoAntiga As Integer, ByVal varDataSituacaoAntiga As DateTime, ByVal varClassificacaoAntiga As Double, ByVal varFk_LinhaMatriculaNova As Integer, ByVal varFk_SituacaoNova As Integer, ByVal varDataSituacaoNova As DateTime, ByVal varClassificacaoNova As Double, ByVal varFk_ModuloCurricular As Integer, ByVal varNomeModulo As String, ByVal varFk_LinhaMatriculaModuloAntiga As Integer, ByVal varNotaAntiga As Double, ByVal varDataNotaAntiga As DateTime, ByVal varFk_LinhaMatriculaModuloNova As Integer, ByVal varNotaNova As Double, ByVal varDataNotaNova As DateTime, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String)
        ' The item is built fresh rather than loaded from the table, so every column is written
        ' from the arguments. No column keeps its stored value, including CreatedOn and CreatedBy,
        ' which the caller must pass again.
        Dim item As New MatriculasRecuperadasLinhaMatricLOG()

        ' This works because the schema leaves the key column writable, and the value chosen here
        ' decides which row the update changes.
        item.Pk_MatriculaRecuperadaLinhaMatricLOG = varPk_MatriculaRecuperadaLinhaMatricLOG
        item.Fk_MatriculaRecuperadaLOG = varFk_MatriculaRecuperadaLOG
        item.Fk_MatrizCurricular = varFk_MatrizCurricular
        item.Disciplina = varDisciplina
        item.Fk_LinhaMatriculaAntiga = varFk_LinhaMatriculaAntiga
        item.Fk_SituacaoAntiga = varFk_SituacaoAntiga
        item.DataSituacaoAntiga = varDataSituacaoAntiga
        item.ClassificacaoAntiga = varClassificacaoAntiga
        item.Fk_LinhaMatriculaNova = varFk_LinhaMatriculaNova
        item.Fk_SituacaoNova = varFk_SituacaoNova
        item.DataSituacaoNova = varDataSituacaoNova
        item.ClassificacaoNova = varClassificacaoNova
        item.Fk_ModuloCurricular = varFk_ModuloCurricular
        item.NomeModulo = varNomeModulo
        item.Fk_LinhaMatriculaModuloAntiga = varFk_LinhaMatriculaModuloAntiga
        item.NotaAntiga = varNotaAntiga
        item.DataNotaAntiga = varDataNotaAntiga
        item.Fk_LinhaMatriculaModuloNova = varFk_LinhaMatriculaModuloNova
        item.NotaNova = varNotaNova
        item.DataNotaNova = varDataNotaNova
        ' Example: passing the CreatedOn and CreatedBy from the original insert keeps them as they
        ' were, while passing DateTime's default value writes that default over the stored
        ' creation time.
        item.CreatedOn = varCreatedOn
        item.CreatedBy = varCreatedBy
        item.ModifiedOn = varModifiedOn
        item.ModifiedBy = varModifiedBy

        ' Marking the item as not new makes Save run an update for the row with this primary key
        ' instead of an insert. Without it, the values would be inserted as a new row.
        item.IsNew = False

        ' Uses the same choice of user name as Insert, so an update made outside a request is
        ' saved under the thread principal's name.
        If System.Web.HttpContext.Current IsNot Nothing Then
            item.Save(System.Web.HttpContext.Current.User.Identity.Name)
        Else
            item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
        End If
    End Sub

#End Region

#Region "Typed Columns"
    Public Shared ReadOnly Property Pk_MatriculaRecuperadaLinhaMatricLOGColumn() As TableSchema.TableColumn
        Get
            ' Typed column accessors pick columns by position, so each index must equal the order
            ' of the Add calls in GetTableSchema. Moving, inserting or removing an Add shifts
            ' every later index with no compile error. Index 0 is the primary key because it is
            ' added first, and index 23 is ModifiedBy, the 24th and last column added.
            Return Schema.Columns(0)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_MatriculaRecuperadaLOGColumn() As TableSchema.TableColumn
        Get
            ' Index 1 is the second Add, FK_MatriculaRecuperadaLOG.
            Return Schema.Columns(1)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_MatrizCurricularColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(2)
        End Get
    End Property

    Public Shared ReadOnly Property DisciplinaColumn() As TableSchema.TableColumn
        Get
            ' Index 3 is Disciplina, the fourth Add.
            Return Schema.Columns(3)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_LinhaMatriculaAntigaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(4)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_SituacaoAntigaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(5)
        End Get
    End Property

    Public Shared ReadOnly Property DataSituacaoAntigaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(6)
        End Get
    End Property

    Public Shared ReadOnly Property ClassificacaoAntigaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(7)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_LinhaMatriculaNovaColumn() As TableSchema.TableColumn
        Get
            ' Index 8 opens the Nova group, mirroring the Antiga group that starts at index 4.
            Return Schema.Columns(8)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_SituacaoNovaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(9)
        End Get
    End Property

    Public Shared ReadOnly Property DataSituacaoNovaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(10)
        End Get
    End Property

    Public Shared ReadOnly Property ClassificacaoNovaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(11)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_ModuloCurricularColumn() As TableSchema.TableColumn
        Get
            ' Index 12, FK_ModuloCurricular, starts the module columns.
            Return Schema.Columns(12)
        End Get
    End Property

    Public Shared ReadOnly Property NomeModuloColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(13)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_LinhaMatriculaModuloAntigaColumn() As TableSchema.TableColumn
        Get
            ' Index 14 is FK_LinhaMatriculaModuloAntiga, the first column of the module Antiga
            ' group.
            Return Schema.Columns(14)
        End Get
    End Property

    Public Shared ReadOnly Property NotaAntigaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(15)
        End Get
    End Property

    Public Shared ReadOnly Property DataNotaAntigaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(16)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_LinhaMatriculaModuloNovaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(17)
        End Get
    End Property

    Public Shared ReadOnly Property NotaNovaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(18)
        End Get
    End Property

    Public Shared ReadOnly Property DataNotaNovaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(19)
        End Get
    End Property

    Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
        Get
            ' Index 20 is CreatedOn, the first of the four audit columns.
            Return Schema.Columns(20)
        End Get
    End Property

    Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(21)
        End Get
    End Property

    Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(22)
        End Get
    End Property

    Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
        Get
            ' ModifiedBy, the 24th Add, has the highest index, and any index past 23 lies outside
            ' the declared columns.
            Return Schema.Columns(23)
        End Get
    End Property
#End Region

#Region "Columns Struct"
    ''' <summary>
    ''' The names here are used by the properties above as well as by callers building queries or
    ''' loading by column.
    ''' </summary>
    Public Structure Columns
        ''' <summary>
        ''' This field meets the Visual Basic rule that a Structure declares at least one instance
        ''' member. Every column name below is Shared.
        ''' </summary>
        Dim x As Integer
        ''' <summary>
        ''' These strings are the column names passed to GetColumnValue, SetColumnValue and
        ''' LoadByParam. Each must match the ColumnName set in GetTableSchema, including the
        ''' upper-case PK_ and FK_ prefixes, which differ from the property names.
        ''' </summary>
        Public Shared Pk_MatriculaRecuperadaLinhaMatricLOG As String = "PK_MatriculaRecuperadaLinhaMatricLOG"
        ''' <summary>
        ''' These are Shared fields, not Const or ReadOnly, so the property getters and setters read
        ''' the field's current value on every call.
        ''' </summary>
        Public Shared Fk_MatriculaRecuperadaLOG As String = "FK_MatriculaRecuperadaLOG"
        Public Shared Fk_MatrizCurricular As String = "FK_MatrizCurricular"
        ''' <summary>
        ''' Disciplina has no prefix, so its constant equals its property name exactly, unlike the
        ''' FK_ entries around it.
        ''' </summary>
        Public Shared Disciplina As String = "Disciplina"
        Public Shared Fk_LinhaMatriculaAntiga As String = "FK_LinhaMatriculaAntiga"
        Public Shared Fk_SituacaoAntiga As String = "FK_SituacaoAntiga"
        Public Shared DataSituacaoAntiga As String = "DataSituacaoAntiga"
        Public Shared ClassificacaoAntiga As String = "ClassificacaoAntiga"
        Public Shared Fk_LinhaMatriculaNova As String = "FK_LinhaMatriculaNova"
        Public Shared Fk_SituacaoNova As String = "FK_SituacaoNova"
        Public Shared DataSituacaoNova As String = "DataSituacaoNova"
        Public Shared ClassificacaoNova As String = "ClassificacaoNova"
        ''' <summary>
        ''' Like every FK_ entry, this constant differs from its field name only in the case of the
        ''' prefix.
        ''' </summary>
        Public Shared Fk_ModuloCurricular As String = "FK_ModuloCurricular"
        Public Shared NomeModulo As String = "NomeModulo"
        Public Shared Fk_LinhaMatriculaModuloAntiga As String = "FK_LinhaMatriculaModuloAntiga"
        Public Shared NotaAntiga As String = "NotaAntiga"
        Public Shared DataNotaAntiga As String = "DataNotaAntiga"
        Public Shared Fk_LinhaMatriculaModuloNova As String = "FK_LinhaMatriculaModuloNova"
        Public Shared NotaNova As String = "NotaNova"
        Public Shared DataNotaNova As String = "DataNotaNova"
        ''' <summary>
        ''' The four audit names match their column names exactly, with no difference in case.
        ''' </summary>
        Public Shared CreatedOn As String = "CreatedOn"
        Public Shared CreatedBy As String = "CreatedBy"
        Public Shared ModifiedOn As String = "ModifiedOn"
        ''' <summary>
        ''' The last entry, matching index 23 and ModifiedByColumn.
        ''' </summary>
        Public Shared ModifiedBy As String = "ModifiedBy"
    End Structure
#End Region

End Class
End Namespace
