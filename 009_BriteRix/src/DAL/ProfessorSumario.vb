Imports System
Imports SubSonic
Imports System.ComponentModel
Imports SubSonic.Utilities
Imports System.Xml.Serialization
Imports System.Web

Namespace DAL
#Region "Table Struct"
''' <summary>
''' Table: P_ProfessorSumario
''' Primary Key: PK_ProfessorSumario
''' </summary>
<Serializable()> _
Public Class ProfessorSumario
    Inherits ActiveRecord(Of ProfessorSumario)
#Region ".ctors and Default Settings"

    ''' <summary>
    ''' SetSQLProps must run first so the schema exists before SetDefaults applies column defaults.
    ''' MarkNew makes the next Save an insert.
    ''' </summary>
    Public Sub New()
        SetSQLProps()
        ' Defaults are applied before MarkNew, so a record made here starts from the schema's
        ' default values rather than empty columns. The key and column-value constructors run the
        ' same InitSetDefaults step before they load.
        InitSetDefaults()
        ' Update creates its detached record with this constructor and then sets IsNew to False.
        ' Anything added after MarkNew here therefore also runs for records that Update saves.
        MarkNew()
    End Sub


    ''' <summary>
    ''' With useDatabaseDefaults False no defaults are applied at all, unlike the parameterless
    ''' constructor. With True, ForceDefaults is used in place of SetDefaults.
    ''' </summary>
    Public Sub New(ByVal useDatabaseDefaults As Boolean)
        SetSQLProps()
        ' The branch picks ForceDefaults or nothing. InitSetDefaults is never called on this path,
        ' so SetDefaults and ForceDefaults never both run on one record.
        If useDatabaseDefaults Then
            ForceDefaults()
        End If
        MarkNew()
    End Sub

    ''' <summary>
    ''' The parameterless, key and column-value constructors all call this. Changing it changes
    ''' their defaults together, but not those of the Boolean constructor, which calls ForceDefaults
    ''' or nothing.
    ''' </summary>
    Private Sub InitSetDefaults()
        SetDefaults()
    End Sub

    ''' <summary>
    ''' Defaults are set first and then replaced by the values of the row whose primary key equals
    ''' keyID.
    ''' </summary>
    Public Sub New(ByVal keyID As Object)
        SetSQLProps()
        InitSetDefaults()
        ' The defaults applied just above remain only in columns that LoadByKey does not replace.
        ' Unlike the parameterless and Boolean constructors, this one does not call MarkNew.
        LoadByKey(keyID)
    End Sub

    ''' <summary>
    ''' Loads by the value of a single column. columnName should be one of the names in Columns.
    ''' </summary>
    Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
        SetSQLProps()
        InitSetDefaults()
        ' Like the key constructor, this one loads after defaults and does not call MarkNew. For
        ' example, New ProfessorSumario(Columns.NumeroSumario, 3) matches 3 against the database
        ' column "NumeroSumario".
        LoadByParam(columnName, columnValue)
    End Sub

    ''' <summary>
    ''' Every constructor calls this first. The schema is built only on the first call.
    ''' </summary>
    Protected Shared Sub SetSQLProps()
        ' Because this is Shared, it fills BaseSchema for the whole type rather than for one
        ' object. That is what lets the Schema property and CreateQuery call it without an
        ' instance.
        GetTableSchema()
    End Sub

#End Region

#Region "Schema and Query Accessor"
    ''' <summary>
    ''' Built on demand, so shared members such as CreateQuery and the column accessors work before
    ''' any instance has been created.
    ''' </summary>
    Public Shared ReadOnly Property Schema() As TableSchema.Table
        Get
            ' Nothing here means GetTableSchema has not yet assigned BaseSchema. Once it has,
            ' every later read skips the call.
            If BaseSchema Is Nothing Then
                SetSQLProps()
            End If
            ' Every column accessor and CreateQuery reads the schema through this property, so
            ' they all see the same Table object.
            Return BaseSchema
        End Get
    End Property

    ''' <summary>
    ''' The setup runs only while IsSchemaInitialized is False, so the columns are added and
    ''' registered once instead of on every construction.
    ''' </summary>
    Private Shared Sub GetTableSchema()
        If Not IsSchemaInitialized Then
            'Schema declaration
            Dim schema As TableSchema.Table = New TableSchema.Table("P_ProfessorSumario", TableType.Table, DataService.GetInstance("SubSonicProvider"))
            schema.Columns = New TableSchema.TableColumnCollection
            ' Sets the database schema that owns P_ProfessorSumario. The table name in the
            ' constructor above is given without it.
            schema.SchemaName = "dbo"
            'columns

            Dim colvarPk_ProfessorSumario As New TableSchema.TableColumn(schema)
            colvarPk_ProfessorSumario.ColumnName = "PK_ProfessorSumario"
            colvarPk_ProfessorSumario.DataType = DbType.Int32
            ' MaxLength is 0 for every Int32, DateTime and Boolean column in this schema. Only the
            ' AnsiString columns carry a length.
            colvarPk_ProfessorSumario.MaxLength = 0
            ' The database generates the key, which is why Insert never assigns
            ' Pk_ProfessorSumario.
            colvarPk_ProfessorSumario.AutoIncrement = True
            colvarPk_ProfessorSumario.IsNullable = False
            ' PK_ProfessorSumario is the only column with IsPrimaryKey True. Both the keyed
            ' constructor's LoadByKey and Update's assignment of Pk_ProfessorSumario refer to the
            ' row through this column.
            colvarPk_ProfessorSumario.IsPrimaryKey = True
            colvarPk_ProfessorSumario.IsForeignKey = False
            colvarPk_ProfessorSumario.IsReadOnly = False
            ' Added first, so it sits at index 0, the index Pk_ProfessorSumarioColumn reads.
            schema.Columns.Add(colvarPk_ProfessorSumario)

            Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
            colvarFk_Professor.ColumnName = "FK_Professor"
            colvarFk_Professor.DataType = DbType.Int32
            colvarFk_Professor.MaxLength = 0
            colvarFk_Professor.AutoIncrement = False
            ' The FK_ columns are nullable and declared with IsForeignKey False, so this schema
            ' defines no relations to other tables.
            colvarFk_Professor.IsNullable = True
            colvarFk_Professor.IsPrimaryKey = False
            colvarFk_Professor.IsForeignKey = False
            colvarFk_Professor.IsReadOnly = False
            schema.Columns.Add(colvarFk_Professor)

            Dim colvarDataSumario As New TableSchema.TableColumn(schema)
            colvarDataSumario.ColumnName = "DataSumario"
            colvarDataSumario.DataType = DbType.DateTime
            colvarDataSumario.MaxLength = 0
            colvarDataSumario.AutoIncrement = False
            ' From here on every column is nullable. For the Integer, DateTime and Boolean
            ' columns, this is why each property below turns NULL into a placeholder and has a
            ' HasValue partner. The string properties pass values through without either.
            colvarDataSumario.IsNullable = True
            colvarDataSumario.IsPrimaryKey = False
            colvarDataSumario.IsForeignKey = False
            colvarDataSumario.IsReadOnly = False
            schema.Columns.Add(colvarDataSumario)

            Dim colvarFk_TempoLectivo As New TableSchema.TableColumn(schema)
            colvarFk_TempoLectivo.ColumnName = "FK_TempoLectivo"
            colvarFk_TempoLectivo.DataType = DbType.Int32
            colvarFk_TempoLectivo.MaxLength = 0
            colvarFk_TempoLectivo.AutoIncrement = False
            colvarFk_TempoLectivo.IsNullable = True
            colvarFk_TempoLectivo.IsPrimaryKey = False
            colvarFk_TempoLectivo.IsForeignKey = False
            colvarFk_TempoLectivo.IsReadOnly = False
            schema.Columns.Add(colvarFk_TempoLectivo)

            Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
            colvarFk_Turma.ColumnName = "FK_Turma"
            colvarFk_Turma.DataType = DbType.Int32
            colvarFk_Turma.MaxLength = 0
            colvarFk_Turma.AutoIncrement = False
            colvarFk_Turma.IsNullable = True
            colvarFk_Turma.IsPrimaryKey = False
            colvarFk_Turma.IsForeignKey = False
            colvarFk_Turma.IsReadOnly = False
            schema.Columns.Add(colvarFk_Turma)

            Dim colvarFk_OfertaTurno As New TableSchema.TableColumn(schema)
            colvarFk_OfertaTurno.ColumnName = "FK_OfertaTurno"
            colvarFk_OfertaTurno.DataType = DbType.Int32
            colvarFk_OfertaTurno.MaxLength = 0
            colvarFk_OfertaTurno.AutoIncrement = False
            colvarFk_OfertaTurno.IsNullable = True
            colvarFk_OfertaTurno.IsPrimaryKey = False
            colvarFk_OfertaTurno.IsForeignKey = False
            colvarFk_OfertaTurno.IsReadOnly = False
            schema.Columns.Add(colvarFk_OfertaTurno)

            Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
            colvarFk_Disciplina.ColumnName = "FK_Disciplina"
            colvarFk_Disciplina.DataType = DbType.Int32
            colvarFk_Disciplina.MaxLength = 0
            colvarFk_Disciplina.AutoIncrement = False
            colvarFk_Disciplina.IsNullable = True
            colvarFk_Disciplina.IsPrimaryKey = False
            colvarFk_Disciplina.IsForeignKey = False
            colvarFk_Disciplina.IsReadOnly = False
            schema.Columns.Add(colvarFk_Disciplina)

            Dim colvarNumeroSumario As New TableSchema.TableColumn(schema)
            colvarNumeroSumario.ColumnName = "NumeroSumario"
            colvarNumeroSumario.DataType = DbType.Int32
            colvarNumeroSumario.MaxLength = 0
            colvarNumeroSumario.AutoIncrement = False
            colvarNumeroSumario.IsNullable = True
            colvarNumeroSumario.IsPrimaryKey = False
            colvarNumeroSumario.IsForeignKey = False
            colvarNumeroSumario.IsReadOnly = False
            schema.Columns.Add(colvarNumeroSumario)

            Dim colvarDescricaoSumario As New TableSchema.TableColumn(schema)
            colvarDescricaoSumario.ColumnName = "DescricaoSumario"
            ' AnsiString maps to non-Unicode text. The Integer.MaxValue length marks the summary
            ' text as unlimited in length.
            colvarDescricaoSumario.DataType = DbType.AnsiString
            colvarDescricaoSumario.MaxLength = Integer.MaxValue
            colvarDescricaoSumario.AutoIncrement = False
            colvarDescricaoSumario.IsNullable = True
            colvarDescricaoSumario.IsPrimaryKey = False
            colvarDescricaoSumario.IsForeignKey = False
            colvarDescricaoSumario.IsReadOnly = False
            schema.Columns.Add(colvarDescricaoSumario)

            Dim colvarDataGravacao As New TableSchema.TableColumn(schema)
            colvarDataGravacao.ColumnName = "DataGravacao"
            colvarDataGravacao.DataType = DbType.DateTime
            colvarDataGravacao.MaxLength = 0
            colvarDataGravacao.AutoIncrement = False
            colvarDataGravacao.IsNullable = True
            colvarDataGravacao.IsPrimaryKey = False
            colvarDataGravacao.IsForeignKey = False
            colvarDataGravacao.IsReadOnly = False
            schema.Columns.Add(colvarDataGravacao)

            ' CreatedOn, CreatedBy, ModifiedOn and ModifiedBy are added together and take indexes
            ' 10 to 13. Insert and Update receive values for all four as arguments, and each also
            ' passes a user name to Save.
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

            Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
            colvarCreatedBy.ColumnName = "CreatedBy"
            colvarCreatedBy.DataType = DbType.AnsiString
            ' CreatedBy and ModifiedBy hold up to 50 characters.
            colvarCreatedBy.MaxLength = 50
            colvarCreatedBy.AutoIncrement = False
            colvarCreatedBy.IsNullable = True
            colvarCreatedBy.IsPrimaryKey = False
            colvarCreatedBy.IsForeignKey = False
            colvarCreatedBy.IsReadOnly = False
            schema.Columns.Add(colvarCreatedBy)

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

            Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
            colvarModifiedBy.ColumnName = "ModifiedBy"
            colvarModifiedBy.DataType = DbType.AnsiString
            colvarModifiedBy.MaxLength = 50
            colvarModifiedBy.AutoIncrement = False
            colvarModifiedBy.IsNullable = True
            colvarModifiedBy.IsPrimaryKey = False
            colvarModifiedBy.IsForeignKey = False
            colvarModifiedBy.IsReadOnly = False
            schema.Columns.Add(colvarModifiedBy)

            ' Although named like the other FK_ columns, FK_DistribuicaoModulo comes after the
            ' audit columns. Its index is therefore 14, between ModifiedBy at 13 and HoraInicio at
            ' 15.
            Dim colvarFk_DistribuicaoModulo As New TableSchema.TableColumn(schema)
            colvarFk_DistribuicaoModulo.ColumnName = "FK_DistribuicaoModulo"
            colvarFk_DistribuicaoModulo.DataType = DbType.Int32
            colvarFk_DistribuicaoModulo.MaxLength = 0
            colvarFk_DistribuicaoModulo.AutoIncrement = False
            colvarFk_DistribuicaoModulo.IsNullable = True
            colvarFk_DistribuicaoModulo.IsPrimaryKey = False
            colvarFk_DistribuicaoModulo.IsForeignKey = False
            colvarFk_DistribuicaoModulo.IsReadOnly = False
            schema.Columns.Add(colvarFk_DistribuicaoModulo)

            Dim colvarHoraInicio As New TableSchema.TableColumn(schema)
            colvarHoraInicio.ColumnName = "HoraInicio"
            ' HoraInicio and HoraFim are stored as strings of up to 50 characters, not as
            ' DateTime, so this class enforces no time format on them.
            colvarHoraInicio.DataType = DbType.AnsiString
            colvarHoraInicio.MaxLength = 50
            colvarHoraInicio.AutoIncrement = False
            colvarHoraInicio.IsNullable = True
            colvarHoraInicio.IsPrimaryKey = False
            colvarHoraInicio.IsForeignKey = False
            colvarHoraInicio.IsReadOnly = False
            schema.Columns.Add(colvarHoraInicio)

            Dim colvarHoraFim As New TableSchema.TableColumn(schema)
            colvarHoraFim.ColumnName = "HoraFim"
            colvarHoraFim.DataType = DbType.AnsiString
            colvarHoraFim.MaxLength = 50
            colvarHoraFim.AutoIncrement = False
            colvarHoraFim.IsNullable = True
            colvarHoraFim.IsPrimaryKey = False
            colvarHoraFim.IsForeignKey = False
            colvarHoraFim.IsReadOnly = False
            schema.Columns.Add(colvarHoraFim)

            Dim colvarSumarioAulasConjuntas As New TableSchema.TableColumn(schema)
            colvarSumarioAulasConjuntas.ColumnName = "SumarioAulasConjuntas"
            ' SumarioAulasConjuntas is a string of up to 50 characters, not a number or a flag.
            colvarSumarioAulasConjuntas.DataType = DbType.AnsiString
            colvarSumarioAulasConjuntas.MaxLength = 50
            colvarSumarioAulasConjuntas.AutoIncrement = False
            colvarSumarioAulasConjuntas.IsNullable = True
            colvarSumarioAulasConjuntas.IsPrimaryKey = False
            colvarSumarioAulasConjuntas.IsForeignKey = False
            colvarSumarioAulasConjuntas.IsReadOnly = False
            schema.Columns.Add(colvarSumarioAulasConjuntas)

            Dim colvarTipoSumario As New TableSchema.TableColumn(schema)
            colvarTipoSumario.ColumnName = "TipoSumario"
            ' TipoSumario ends up at index 18. It is the last column that Insert and Update take
            ' an argument for.
            colvarTipoSumario.DataType = DbType.Int32
            colvarTipoSumario.MaxLength = 0
            colvarTipoSumario.AutoIncrement = False
            colvarTipoSumario.IsNullable = True
            colvarTipoSumario.IsPrimaryKey = False
            colvarTipoSumario.IsForeignKey = False
            colvarTipoSumario.IsReadOnly = False
            schema.Columns.Add(colvarTipoSumario)

            Dim colvarSumarioNaoNumerado As New TableSchema.TableColumn(schema)
            colvarSumarioNaoNumerado.ColumnName = "SumarioNaoNumerado"
            ' SumarioNaoNumerado and AulaComParteAssincrona are the only Boolean columns and are
            ' added last, at indexes 19 and 20. Their properties are written in a slightly
            ' different pattern from the Integer and DateTime ones but keep the same NULL rules.
            colvarSumarioNaoNumerado.DataType = DbType.Boolean
            colvarSumarioNaoNumerado.MaxLength = 0
            colvarSumarioNaoNumerado.AutoIncrement = False
            colvarSumarioNaoNumerado.IsNullable = True
            colvarSumarioNaoNumerado.IsPrimaryKey = False
            colvarSumarioNaoNumerado.IsForeignKey = False
            colvarSumarioNaoNumerado.IsReadOnly = False
            schema.Columns.Add(colvarSumarioNaoNumerado)

            Dim colvarAulaComParteAssincrona As New TableSchema.TableColumn(schema)
            colvarAulaComParteAssincrona.ColumnName = "AulaComParteAssincrona"
            colvarAulaComParteAssincrona.DataType = DbType.Boolean
            colvarAulaComParteAssincrona.MaxLength = 0
            colvarAulaComParteAssincrona.AutoIncrement = False
            colvarAulaComParteAssincrona.IsNullable = True
            colvarAulaComParteAssincrona.IsPrimaryKey = False
            colvarAulaComParteAssincrona.IsForeignKey = False
            colvarAulaComParteAssincrona.IsReadOnly = False
            ' After this Add the collection holds 21 columns, indexes 0 to 20. These match the
            ' accessors from Pk_ProfessorSumarioColumn to AulaComParteAssincronaColumn.
            schema.Columns.Add(colvarAulaComParteAssincrona)

            ' The schema is stored in BaseSchema and then registered under "P_ProfessorSumario".
            ' The registration key must equal the table name given to the Table constructor so
            ' that provider-level queries find the table by that name.
            BaseSchema = schema
            'add this schema to the provider
            'so we can query it later
            DataService.Providers("SubSonicProvider").AddSchema("P_ProfessorSumario", schema)
        End If
    End Sub

    ''' <summary>
    ''' The Query is bound to this table's schema, so column names used with it should come from
    ''' Columns.
    ''' </summary>
    Public Shared Function CreateQuery() As Query
        ' A new Query is created on every call, so conditions added to one Query do not appear in
        ' another.
        Return New Query(Schema)
    End Function

#End Region

#Region "Props"

    ''' <summary>
    ''' Read as a plain Integer rather than Nullable because the key column is declared not
    ''' nullable.
    ''' </summary>
    <XmlAttribute("Pk_ProfessorSumario")> _
    Public Property Pk_ProfessorSumario() As Integer
        Get
            Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorSumario)
        End Get
        Set(ByVal value As Integer)
            ' Update assigns the key through this setter on a record built with the parameterless
            ' constructor. Together with IsNew False, that tells Save which existing row to write.
            SetColumnValue(Columns.Pk_ProfessorSumario, value)
        End Set
    End Property

    <XmlAttribute("Fk_Professor")> _
    Public Property Fk_Professor() As Integer
        Get
            ' Returns 0 when the column is NULL, so a stored 0 and a missing value look the same
            ' here. Fk_ProfessorHasValue tells them apart.
            Dim varValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
            If Not varValue.HasValue Then
                Return 0
            Else
                Return varValue.Value
            End If
        End Get
        Set(ByVal value As Integer)
            ' The setter always writes a value: assigning 0 stores 0, never NULL. The only way
            ' back to NULL is setting Fk_ProfessorHasValue to False. The same holds for each
            ' Integer and DateTime setter below.
            SetColumnValue(Columns.Fk_Professor, value)
        End Set
    End Property

    ''' <summary>
    ''' Excluded from XML, so a serialized record carries the 0 placeholder from Fk_Professor in
    ''' place of NULL, and deserializing it gives a real 0.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fk_ProfessorHasValue() As Boolean
        Get
            ' Reads the nullable value directly rather than going through Fk_Professor. That
            ' getter has already turned NULL into 0 and could not tell the two apart.
            If (GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor).HasValue) Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Setting False writes NULL. Setting True writes 0 only when the column is NULL, so an
            ' existing value is kept.
            Dim varValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
            If Not value Then
                SetColumnValue(Columns.Fk_Professor, Nothing)
            ElseIf value And Not varValue.HasValue Then
                SetColumnValue(Columns.Fk_Professor, CType(0, Integer))
            End If
        End Set
    End Property

    <XmlAttribute("DataSumario")> _
    Public Property DataSumario() As DateTime
        Get
            ' Returns 1 January 1900 when the column is NULL. Check DataSumarioHasValue before
            ' treating the date as real.
            Dim varValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
            If Not varValue.HasValue Then
                Return New DateTime(1900, 1, 1)
            Else
                Return varValue.Value
            End If
        End Get
        Set(ByVal value As DateTime)
            ' Assigning New DateTime(1900, 1, 1) stores that date as a value. The getter then
            ' returns the same date it shows for NULL, but DataSumarioHasValue becomes True.
            SetColumnValue(Columns.DataSumario, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property DataSumarioHasValue() As Boolean
        Get
            ' Example: a row loaded with DataSumario NULL reads as 1 January 1900, and this getter
            ' returns False. After DataSumario is given any date, this getter returns True.
            If (GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario).HasValue) Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Setting True on a NULL date stores 1 January 1900 as an actual value, after which
            ' DataSumarioHasValue stays True until it is set False.
            Dim varValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
            If Not value Then
                SetColumnValue(Columns.DataSumario, Nothing)
            ElseIf value And Not varValue.HasValue Then
                SetColumnValue(Columns.DataSumario, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    <XmlAttribute("Fk_TempoLectivo")> _
    Public Property Fk_TempoLectivo() As Integer
        Get
            ' Same rule as Fk_Professor: NULL reads as 0.
            Dim varValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivo)
            If Not varValue.HasValue Then
                Return 0
            Else
                Return varValue.Value
            End If
        End Get
        Set(ByVal value As Integer)
            ' As with Fk_Professor, assigning 0 stores 0. To clear the column, set
            ' Fk_TempoLectivoHasValue to False.
            SetColumnValue(Columns.Fk_TempoLectivo, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property Fk_TempoLectivoHasValue() As Boolean
        Get
            ' Checks the raw nullable value, since the Fk_TempoLectivo getter already maps NULL to
            ' 0.
            If (GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivo).HasValue) Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' False writes NULL; True writes 0 only if the column is NULL.
            Dim varValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivo)
            If Not value Then
                SetColumnValue(Columns.Fk_TempoLectivo, Nothing)
            ElseIf value And Not varValue.HasValue Then
                SetColumnValue(Columns.Fk_TempoLectivo, CType(0, Integer))
            End If
        End Set
    End Property

    <XmlAttribute("Fk_Turma")> _
    Public Property Fk_Turma() As Integer
        Get
            ' NULL reads as 0; use Fk_TurmaHasValue to tell it from a stored 0.
            Dim varValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
            If Not varValue.HasValue Then
                Return 0
            Else
                Return varValue.Value
            End If
        End Get
        Set(ByVal value As Integer)
            ' Insert and Update pass their varFk_Turma argument through this setter, so a 0
            ' argument stores 0, not NULL.
            SetColumnValue(Columns.Fk_Turma, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property Fk_TurmaHasValue() As Boolean
        Get
            ' True for any stored number, including 0. False only when FK_Turma is NULL.
            If (GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma).HasValue) Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' The current value is read first so that setting True keeps what is already there. A
            ' stored 7 stays 7, while NULL becomes 0.
            Dim varValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
            If Not value Then
                SetColumnValue(Columns.Fk_Turma, Nothing)
            ElseIf value And Not varValue.HasValue Then
                SetColumnValue(Columns.Fk_Turma, CType(0, Integer))
            End If
        End Set
    End Property

    <XmlAttribute("Fk_OfertaTurno")> _
    Public Property Fk_OfertaTurno() As Integer
        Get
            ' NULL reads as 0; use Fk_OfertaTurnoHasValue to tell it from a stored 0.
            Dim varValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno)
            If Not varValue.HasValue Then
                Return 0
            Else
                Return varValue.Value
            End If
        End Get
        Set(ByVal value As Integer)
            ' A 0 assigned here is stored as a value. Clearing the column requires setting
            ' Fk_OfertaTurnoHasValue to False.
            SetColumnValue(Columns.Fk_OfertaTurno, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property Fk_OfertaTurnoHasValue() As Boolean
        Get
            ' Returns False only for NULL. This separates a stored 0 from a missing
            ' FK_OfertaTurno, which the getter above shows as 0.
            If (GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno).HasValue) Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            Dim varValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno)
            If Not value Then
                SetColumnValue(Columns.Fk_OfertaTurno, Nothing)
            ElseIf value And Not varValue.HasValue Then
                SetColumnValue(Columns.Fk_OfertaTurno, CType(0, Integer))
            End If
        End Set
    End Property

    <XmlAttribute("Fk_Disciplina")> _
    Public Property Fk_Disciplina() As Integer
        Get
            ' NULL reads as 0; use Fk_DisciplinaHasValue to tell it from a stored 0.
            Dim varValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
            If Not varValue.HasValue Then
                Return 0
            Else
                Return varValue.Value
            End If
        End Get
        Set(ByVal value As Integer)
            ' Writes the given number, 0 included. Insert and Update reach the column through this
            ' setter.
            SetColumnValue(Columns.Fk_Disciplina, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property Fk_DisciplinaHasValue() As Boolean
        Get
            If (GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina).HasValue) Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' In the ElseIf branch value is already True, so only the NULL test decides whether 0
            ' is written. Setting True a second time changes nothing.
            Dim varValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
            If Not value Then
                SetColumnValue(Columns.Fk_Disciplina, Nothing)
            ElseIf value And Not varValue.HasValue Then
                SetColumnValue(Columns.Fk_Disciplina, CType(0, Integer))
            End If
        End Set
    End Property

    <XmlAttribute("NumeroSumario")> _
    Public Property NumeroSumario() As Integer
        Get
            ' NULL reads as 0, which cannot be told from a stored summary number 0 without
            ' NumeroSumarioHasValue.
            Dim varValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario)
            If Not varValue.HasValue Then
                Return 0
            Else
                Return varValue.Value
            End If
        End Get
        Set(ByVal value As Integer)
            ' Writes the number even when it is 0, so calling Insert with varNumeroSumario 0
            ' leaves NumeroSumarioHasValue True.
            SetColumnValue(Columns.NumeroSumario, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property NumeroSumarioHasValue() As Boolean
        Get
            ' A stored summary number 0 gives True here and NULL gives False, while NumeroSumario
            ' returns 0 for both.
            If (GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario).HasValue) Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            Dim varValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario)
            If Not value Then
                SetColumnValue(Columns.NumeroSumario, Nothing)
            ElseIf value And Not varValue.HasValue Then
                SetColumnValue(Columns.NumeroSumario, CType(0, Integer))
            End If
        End Set
    End Property

    <XmlAttribute("DescricaoSumario")> _
    Public Property DescricaoSumario() As String
        Get
            ' Unlike the Integer and DateTime properties, the string columns have no placeholder
            ' and no HasValue partner. The getter returns whatever GetColumnValue yields for the
            ' column.
            Return GetColumnValue(Of String)(Columns.DescricaoSumario)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.DescricaoSumario, value)
        End Set
    End Property

    <XmlAttribute("DataGravacao")> _
    Public Property DataGravacao() As DateTime
        Get
            ' NULL reads as 1 January 1900, as with DataSumario.
            Dim varValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao)
            If Not varValue.HasValue Then
                Return New DateTime(1900, 1, 1)
            Else
                Return varValue.Value
            End If
        End Get
        Set(ByVal value As DateTime)
            ' Any DateTime given here is stored, 1 January 1900 included. Only setting
            ' DataGravacaoHasValue to False makes the column NULL.
            SetColumnValue(Columns.DataGravacao, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property DataGravacaoHasValue() As Boolean
        Get
            ' Reads the raw nullable date, since DataGravacao shows NULL as 1 January 1900.
            If (GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao).HasValue) Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Setting True on a NULL column writes 1 January 1900, the same date the getter
            ' already showed. Only DataGravacaoHasValue changes visibly.
            Dim varValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao)
            If Not value Then
                SetColumnValue(Columns.DataGravacao, Nothing)
            ElseIf value And Not varValue.HasValue Then
                SetColumnValue(Columns.DataGravacao, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    <XmlAttribute("CreatedOn")> _
    Public Property CreatedOn() As DateTime
        Get
            ' NULL reads as 1 January 1900. Insert and Update always write the passed value, so a
            ' record saved through them is never NULL here.
            Dim varValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
            If Not varValue.HasValue Then
                Return New DateTime(1900, 1, 1)
            Else
                Return varValue.Value
            End If
        End Get
        Set(ByVal value As DateTime)
            ' Insert and Update both set this from their varCreatedOn argument before calling
            ' Save.
            SetColumnValue(Columns.CreatedOn, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property CreatedOnHasValue() As Boolean
        Get
            If (GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn).HasValue) Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Follows the same rule as the other HasValue setters: False clears CreatedOn to NULL,
            ' and True fills in 1 January 1900 only when the column is NULL.
            Dim varValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
            If Not value Then
                SetColumnValue(Columns.CreatedOn, Nothing)
            ElseIf value And Not varValue.HasValue Then
                SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    <XmlAttribute("CreatedBy")> _
    Public Property CreatedBy() As String
        Get
            ' Returns the stored text as it is. This property neither checks nor trims the value
            ' against the 50-character column length.
            Return GetColumnValue(Of String)(Columns.CreatedBy)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.CreatedBy, value)
        End Set
    End Property

    <XmlAttribute("ModifiedOn")> _
    Public Property ModifiedOn() As DateTime
        Get
            ' NULL reads as 1 January 1900, as with CreatedOn.
            Dim varValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
            If Not varValue.HasValue Then
                Return New DateTime(1900, 1, 1)
            Else
                Return varValue.Value
            End If
        End Get
        Set(ByVal value As DateTime)
            ' Insert and Update set this from their varModifiedOn argument before calling Save.
            SetColumnValue(Columns.ModifiedOn, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property ModifiedOnHasValue() As Boolean
        Get
            If (GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn).HasValue) Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' False clears ModifiedOn. True writes 1 January 1900 only if the column is NULL, so
            ' an existing date is kept.
            Dim varValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
            If Not value Then
                SetColumnValue(Columns.ModifiedOn, Nothing)
            ElseIf value And Not varValue.HasValue Then
                SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property

    <XmlAttribute("ModifiedBy")> _
    Public Property ModifiedBy() As String
        Get
            ' A plain pass-through like CreatedBy, with no placeholder for NULL and no HasValue
            ' partner.
            Return GetColumnValue(Of String)(Columns.ModifiedBy)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.ModifiedBy, value)
        End Set
    End Property

    <XmlAttribute("Fk_DistribuicaoModulo")> _
    Public Property Fk_DistribuicaoModulo() As Integer
        Get
            ' NULL reads as 0; use Fk_DistribuicaoModuloHasValue to tell it from a stored 0.
            Dim varValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DistribuicaoModulo)
            If Not varValue.HasValue Then
                Return 0
            Else
                Return varValue.Value
            End If
        End Get
        Set(ByVal value As Integer)
            ' A 0 assigned here is stored. Setting Fk_DistribuicaoModuloHasValue to False is
            ' needed for NULL.
            SetColumnValue(Columns.Fk_DistribuicaoModulo, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property Fk_DistribuicaoModuloHasValue() As Boolean
        Get
            If (GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DistribuicaoModulo).HasValue) Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Setting True on a stored value such as 12 keeps 12. On NULL it writes 0.
            Dim varValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DistribuicaoModulo)
            If Not value Then
                SetColumnValue(Columns.Fk_DistribuicaoModulo, Nothing)
            ElseIf value And Not varValue.HasValue Then
                SetColumnValue(Columns.Fk_DistribuicaoModulo, CType(0, Integer))
            End If
        End Set
    End Property

    <XmlAttribute("HoraInicio")> _
    Public Property HoraInicio() As String
        Get
            ' No parsing happens here. Any conversion to a time is up to the code that reads the
            ' value.
            Return GetColumnValue(Of String)(Columns.HoraInicio)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.HoraInicio, value)
        End Set
    End Property

    <XmlAttribute("HoraFim")> _
    Public Property HoraFim() As String
        Get
            Return GetColumnValue(Of String)(Columns.HoraFim)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.HoraFim, value)
        End Set
    End Property

    <XmlAttribute("SumarioAulasConjuntas")> _
    Public Property SumarioAulasConjuntas() As String
        Get
            Return GetColumnValue(Of String)(Columns.SumarioAulasConjuntas)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.SumarioAulasConjuntas, value)
        End Set
    End Property

    <XmlAttribute("TipoSumario")> _
    Public Property TipoSumario() As Integer
        Get
            ' NULL reads as 0, so a NULL type and type 0 look the same unless TipoSumarioHasValue
            ' is checked.
            Dim varValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoSumario)
            If Not varValue.HasValue Then
                Return 0
            Else
                Return varValue.Value
            End If
        End Get
        Set(ByVal value As Integer)
            ' Any Integer is accepted and stored, 0 included. No range of types is checked here.
            SetColumnValue(Columns.TipoSumario, value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property TipoSumarioHasValue() As Boolean
        Get
            If (GetColumnValue(Of Nullable(Of Integer))(Columns.TipoSumario).HasValue) Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' False writes NULL. True writes 0 only when the column is NULL.
            Dim varValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoSumario)
            If Not value Then
                SetColumnValue(Columns.TipoSumario, Nothing)
            ElseIf value And Not varValue.HasValue Then
                SetColumnValue(Columns.TipoSumario, CType(0, Integer))
            End If
        End Set
    End Property

        <XmlAttribute("SumarioNaoNumerado")> _
        Public Property SumarioNaoNumerado() As Boolean
            Get
                ' NULL reads as False, so a False result can mean either a stored False or NULL.
                ' SumarioNaoNumeradoHasValue separates the two.
                Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SumarioNaoNumerado)
                ' Is Nothing on a Nullable(Of Boolean) is True when it holds no value. This
                ' matches the HasValue tests used by the Integer and DateTime properties.
                If columnValue Is Nothing Then
                    Return False
                Else
                    Return columnValue.Value
                End If
            End Get
            Set(ByVal value As Boolean)
                ' Always stores True or False. NULL comes only from setting
                ' SumarioNaoNumeradoHasValue to False, and Insert and Update do not assign this
                ' property.
                SetColumnValue(Columns.SumarioNaoNumerado, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property SumarioNaoNumeradoHasValue() As Boolean
            Get
                ' A single expression, but it gives the same answers as the If/Return form in the
                ' Integer and DateTime HasValue getters.
                Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SumarioNaoNumerado) IsNot Nothing
            End Get
            Set(ByVal value As Boolean)
                Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SumarioNaoNumerado)
                If Not value Then
                    SetColumnValue(Columns.SumarioNaoNumerado, Nothing)
                ElseIf columnValue Is Nothing Then
                    ' False is the placeholder written when HasValue is set True on a NULL column.
                    ' It matches what the getter already returned for NULL, so only
                    ' SumarioNaoNumeradoHasValue changes visibly.
                    SetColumnValue(Columns.SumarioNaoNumerado, False)
                End If
            End Set
        End Property

        <XmlAttribute("AulaComParteAssincrona")> _
        Public Property AulaComParteAssincrona() As Boolean
            Get
                Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AulaComParteAssincrona)
                If columnValue Is Nothing Then
                    Return False
                Else
                    Return columnValue.Value
                End If
            End Get
            Set(ByVal value As Boolean)
                ' Insert and Update take no argument for this column. Setting it here on a record
                ' and then calling Save is how this class writes it.
                SetColumnValue(Columns.AulaComParteAssincrona, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property AulaComParteAssincronaHasValue() As Boolean
            Get
                Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AulaComParteAssincrona) IsNot Nothing
            End Get
            Set(ByVal value As Boolean)
                Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AulaComParteAssincrona)
                If Not value Then
                    SetColumnValue(Columns.AulaComParteAssincrona, Nothing)
                ElseIf columnValue Is Nothing Then
                    ' A stored True or False is left unchanged. Only a NULL column is set to
                    ' False.
                    SetColumnValue(Columns.AulaComParteAssincrona, False)
                End If
            End Set
        End Property

#End Region

#Region "Shared Methods"

    ''' <summary>
    ''' Inserts one row with every column given. PK_ProfessorSumario is not set because the column
    ''' is auto-increment. No nullable column is left NULL: an argument of 0 or a DateTime is stored
    ''' as that value.
    ''' </summary>
    Public Shared Sub Insert(ByVal varFk_Professor As Integer, ByVal varDataSumario As DateTime, ByVal varFk_TempoLectivo As Integer, ByVal varFk_Turma As Integer, ByVal varFk_OfertaTurno As Integer, ByVal varFk_Disciplina As Integer, ByVal varNumeroSumario As Integer, ByVal varDescricaoSumario As String, ByVal varDataGravacao As DateTime, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String, ByVal varFk_DistribuicaoModulo As Integer, ByVal varHoraInicio As String, ByVal varHoraFim As String, ByVal varSumarioAulasConjuntas As String, ByVal varTipoSumario As Integer)
        ' The parameterless constructor applies defaults and marks the record new, so the Save
        ' below inserts. SumarioNaoNumerado and AulaComParteAssincrona have no arguments, so they
        ' keep whatever SetDefaults put on the record.
        Dim item As New ProfessorSumario()

        item.Fk_Professor = varFk_Professor

        item.DataSumario = varDataSumario

        item.Fk_TempoLectivo = varFk_TempoLectivo

        item.Fk_Turma = varFk_Turma

        item.Fk_OfertaTurno = varFk_OfertaTurno

        item.Fk_Disciplina = varFk_Disciplina

        item.NumeroSumario = varNumeroSumario

        ' String arguments go to their setters unchanged. Passing Nothing for DescricaoSumario or
        ' any other string argument hands Nothing to SetColumnValue.
        item.DescricaoSumario = varDescricaoSumario

        item.DataGravacao = varDataGravacao

        ' Passing New DateTime(1900, 1, 1) stores that date on item. CreatedOn then reads the same
        ' as a NULL column would, but CreatedOnHasValue is True.
        item.CreatedOn = varCreatedOn

        item.CreatedBy = varCreatedBy

        item.ModifiedOn = varModifiedOn

        item.ModifiedBy = varModifiedBy

        item.Fk_DistribuicaoModulo = varFk_DistribuicaoModulo

        item.HoraInicio = varHoraInicio

        item.HoraFim = varHoraFim

        item.SumarioAulasConjuntas = varSumarioAulasConjuntas

        item.TipoSumario = varTipoSumario

        ' Outside an HTTP request, for example on a background thread, HttpContext.Current is
        ' Nothing, so the name comes from the thread's principal instead. The name is what Save
        ' receives as the user making the change.
        If (HttpContext.Current IsNot Nothing) Then
            ' Insert is a Sub and item stays local, so this method gives the caller no handle on
            ' the saved record or its generated key.
            item.Save(HttpContext.Current.User.Identity.Name)
        Else
            item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
        End If

    End Sub

    ''' <summary>
    ''' Builds a detached record instead of loading the stored row, so every column is overwritten
    ''' with the supplied values, including CreatedOn and CreatedBy. Callers must pass the stored
    ''' audit values to keep them. No nullable column can be set to NULL here, since each Integer
    ''' and DateTime argument is written as a value.
    ''' </summary>
    Public Shared Sub Update(ByVal varPk_ProfessorSumario As Integer, ByVal varFk_Professor As Integer, ByVal varDataSumario As DateTime, ByVal varFk_TempoLectivo As Integer, ByVal varFk_Turma As Integer, ByVal varFk_OfertaTurno As Integer, ByVal varFk_Disciplina As Integer, ByVal varNumeroSumario As Integer, ByVal varDescricaoSumario As String, ByVal varDataGravacao As DateTime, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String, ByVal varFk_DistribuicaoModulo As Integer, ByVal varHoraInicio As String, ByVal varHoraFim As String, ByVal varSumarioAulasConjuntas As String, ByVal varTipoSumario As Integer)
        ' Built with the parameterless constructor, so SetDefaults runs first. The two columns not
        ' assigned below, SumarioNaoNumerado and AulaComParteAssincrona, hold those defaults on
        ' the record passed to Save.
        Dim item As New ProfessorSumario()

        ' The key picks the row to write. This method does not check that a row with this key
        ' exists.
        item.Pk_ProfessorSumario = varPk_ProfessorSumario

        item.Fk_Professor = varFk_Professor

        item.DataSumario = varDataSumario

        item.Fk_TempoLectivo = varFk_TempoLectivo

        item.Fk_Turma = varFk_Turma

        item.Fk_OfertaTurno = varFk_OfertaTurno

        item.Fk_Disciplina = varFk_Disciplina

        item.NumeroSumario = varNumeroSumario

        item.DescricaoSumario = varDescricaoSumario

        item.DataGravacao = varDataGravacao

        item.CreatedOn = varCreatedOn

        item.CreatedBy = varCreatedBy

        item.ModifiedOn = varModifiedOn

        item.ModifiedBy = varModifiedBy

        item.Fk_DistribuicaoModulo = varFk_DistribuicaoModulo

        item.HoraInicio = varHoraInicio

        item.HoraFim = varHoraFim

        item.SumarioAulasConjuntas = varSumarioAulasConjuntas

        item.TipoSumario = varTipoSumario

        ' The parameterless constructor marked the record new. Without this line Save would insert
        ' a second row instead of updating the row keyed by varPk_ProfessorSumario, so it must
        ' stay before Save.
        item.IsNew = False

        ' Same choice of user name as in Insert.
        If (HttpContext.Current IsNot Nothing) Then
            ' Both branches pass a name as Save's user argument. They differ only in where the
            ' name is read from.
            item.Save(HttpContext.Current.User.Identity.Name)
        Else
            item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
        End If
    End Sub

#End Region

#Region "Columns Struct"
    ''' <summary>
    ''' The index passed to Schema.Columns in each of these accessors is the position at which
    ''' GetTableSchema adds that column: PK_ProfessorSumario is 0 and TipoSumario is 18. Inserting,
    ''' removing or reordering a column there shifts every later index, and these properties then
    ''' return the wrong column without any error.
    ''' </summary>
    Public Shared ReadOnly Property Pk_ProfessorSumarioColumn() As TableSchema.TableColumn
        Get
            ' Schema is read on every call rather than cached, so each accessor triggers the
            ' one-time schema build if nothing else has yet.
            Return Schema.Columns(0)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(1)
        End Get
    End Property

    Public Shared ReadOnly Property DataSumarioColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(2)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_TempoLectivoColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(3)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(4)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_OfertaTurnoColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(5)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(6)
        End Get
    End Property

    Public Shared ReadOnly Property NumeroSumarioColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(7)
        End Get
    End Property

    Public Shared ReadOnly Property DescricaoSumarioColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(8)
        End Get
    End Property

    Public Shared ReadOnly Property DataGravacaoColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(9)
        End Get
    End Property

    Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
        Get
            ' Index 10 is CreatedOn, the first of the four audit columns at indexes 10 to 13.
            Return Schema.Columns(10)
        End Get
    End Property

    Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(11)
        End Get
    End Property

    Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(12)
        End Get
    End Property

    Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(13)
        End Get
    End Property

    Public Shared ReadOnly Property Fk_DistribuicaoModuloColumn() As TableSchema.TableColumn
        Get
            ' Index 14 is FK_DistribuicaoModulo. GetTableSchema adds it after the audit columns
            ' rather than beside the other FK_ columns.
            Return Schema.Columns(14)
        End Get
    End Property

    Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(15)
        End Get
    End Property

    Public Shared ReadOnly Property HoraFimColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(16)
        End Get
    End Property

    Public Shared ReadOnly Property SumarioAulasConjuntasColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(17)
        End Get
    End Property

    Public Shared ReadOnly Property TipoSumarioColumn() As TableSchema.TableColumn
        Get
            ' Index 18 is TipoSumario, the last column Insert and Update take as an argument.
            Return Schema.Columns(18)
        End Get
    End Property

    Public Shared ReadOnly Property SumarioNaoNumeradoColumn() As TableSchema.TableColumn
        Get
            ' Indexes 19 and 20 are the two Boolean columns added last. A new column appended
            ' after AulaComParteAssincrona would take index 21 and leave every existing index as
            ' it is.
            Return Schema.Columns(19)
        End Get
    End Property

    Public Shared ReadOnly Property AulaComParteAssincronaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(20)
        End Get
    End Property

    ''' <summary>
    ''' Each string here must equal the ColumnName given in GetTableSchema, because every property
    ''' accessor reads and writes values by these names. The casing differs from the property names,
    ''' for example "FK_Professor" against Fk_Professor, and must be kept as written.
    ''' </summary>
    Public Structure Columns
        ''' <summary>
        ''' A Visual Basic Structure must declare at least one non-shared member, so this field
        ''' keeps the structure valid even though only the shared names are read.
        ''' </summary>
        Public x As Integer
        ''' <summary>
        ''' These are Shared fields read by name. Columns.Pk_ProfessorSumario yields
        ''' "PK_ProfessorSumario", the name the schema column was given, and every property above
        ''' passes these names to GetColumnValue and SetColumnValue.
        ''' </summary>
        Public Shared Pk_ProfessorSumario As String = "PK_ProfessorSumario"
        Public Shared Fk_Professor As String = "FK_Professor"
        Public Shared DataSumario As String = "DataSumario"
        Public Shared Fk_TempoLectivo As String = "FK_TempoLectivo"
        Public Shared Fk_Turma As String = "FK_Turma"
        Public Shared Fk_OfertaTurno As String = "FK_OfertaTurno"
        Public Shared Fk_Disciplina As String = "FK_Disciplina"
        Public Shared NumeroSumario As String = "NumeroSumario"
        Public Shared DescricaoSumario As String = "DescricaoSumario"
        Public Shared DataGravacao As String = "DataGravacao"
        Public Shared CreatedOn As String = "CreatedOn"
        Public Shared CreatedBy As String = "CreatedBy"
        Public Shared ModifiedOn As String = "ModifiedOn"
        Public Shared ModifiedBy As String = "ModifiedBy"
        ''' <summary>
        ''' Uses the uppercase "FK_" prefix like the other foreign-key names, even though its column
        ''' sits after the audit columns.
        ''' </summary>
        Public Shared Fk_DistribuicaoModulo As String = "FK_DistribuicaoModulo"
        Public Shared HoraInicio As String = "HoraInicio"
        Public Shared HoraFim As String = "HoraFim"
        Public Shared SumarioAulasConjuntas As String = "SumarioAulasConjuntas"
        Public Shared TipoSumario As String = "TipoSumario"
            ''' <summary>
            ''' Names for the two Boolean columns at indexes 19 and 20. Neither is used by Insert or
            ''' Update.
            ''' </summary>
            Public Shared SumarioNaoNumerado As String = "SumarioNaoNumerado"
            Public Shared AulaComParteAssincrona As String = "AulaComParteAssincrona"
    End Structure

#End Region

End Class
#End Region
End Namespace
